''' <summary>
''' Builds an Entities object from the given file and fills the list view with one row per entity,
''' showing its type, tag, location, names and the counts of its two lists, then shows the window
''' modally. Selecting exactly one row writes that entity's extra fields, both ThreeInts lists and
''' its other properties into the details box. The field keeps the loaded entities so the selection
''' handler can fetch one by row index.
''' </summary>
Public Class EntitiesView
    Dim myEntities As Entities

    Public Sub OpenFor(ByVal file As String)
        myEntities = New Entities(file)
        ' Redraw is suspended while rows are added and resumes at EndUpdate.
        lvEntities.BeginUpdate()
        lvEntities.Items.Clear()
        For Each E As Entity In myEntities.Items
            Dim li As ListViewItem = lvEntities.Items.Add(E.TypeName)
            li.SubItems.Add(E.Type) : li.SubItems.Add(E.Tag)
            li.SubItems.Add(E.Location.ToString) : li.SubItems.Add(E.LongName)
            li.SubItems.Add(E.LongName2) : li.SubItems.Add(E.List1.Count)
            li.SubItems.Add(E.List2.Count)
        Next
        lvEntities.EndUpdate()
        Me.Text = file + " - Entities"
        ' ShowDialog blocks, so OpenFor returns only once the window is closed.
        Me.ShowDialog()
    End Sub

    Private Sub lvEntities_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvEntities.SelectedIndexChanged
        If lvEntities.SelectedItems.Count = 1 Then
            ' The selected index goes straight into Items, so list items must stay in its order.
            Dim ent As Entity = myEntities.Items(lvEntities.SelectedIndices(0))
            Dim txt As String = ent.Unknown2.ToString & vbNewLine & _
                ent.Unknown3 & " " & ent.Unknown4 & vbNewLine & _
                ent.Unknown5.ToString & vbNewLine & _
                ent.Unknown6 & vbNewLine & vbNewLine
            txt += "List1:" + vbNewLine
            For Each s As Entity.ThreeInts In ent.List1
                txt &= s.A & " " & s.B & " " & s.C & vbNewLine
            Next
            txt += vbNewLine + "List2 (assets?):" + vbNewLine
            For Each s As Entity.ThreeInts In ent.List2
                txt &= s.A & " " & s.B & " " & s.C & vbNewLine
            Next
            txt += vbNewLine + "Other:" + vbNewLine
            For Each s As String In ent.OtherProps
                txt += s + vbNewLine
            Next
            tbDetails.Text = txt
        Else
            ' No selection or several selected rows clear the details.
            tbDetails.Text = ""
        End If
    End Sub

    Private Sub EntitiesView_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Activate()
    End Sub
End Class
