''' <summary>
''' Shows a modal dialog listing the per-frame numbers of one bone in a CHS animation. OpenFor
''' stores the animation, fills the combo box with bone names and selects the first one. That
''' selection raises SelectedIndexChanged, which calls RefreshNumbers to fill the list view before
''' ShowDialog opens the form.
''' </summary>
Public Class CHSNumbersView

    'Changeable animation
    Dim myAnim As CHSAnimation

    Friend Sub OpenFor(ByVal chs As CHSAnimation)

        ' This must be set before the selection changes, because that change runs RefreshNumbers,
        ' which reads myAnim.
        myAnim = chs

        'Initialize comboBox
        cmbBone.BeginUpdate()
        cmbBone.Items.Clear()
        For Each bone As CHSBone In myAnim.Bones
            cmbBone.Items.Add(bone.Name)
        Next
        cmbBone.EndUpdate()
        cmbBone.SelectedIndex = 0

        ' Open form
        ShowDialog()
    End Sub

    Private Sub cmbBone_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBone.SelectedIndexChanged
        ' An index of -1 means no bone is selected, so there is nothing to list.
        If cmbBone.SelectedIndex = -1 Then Exit Sub

        RefreshNumbers()
    End Sub

    Public Sub RefreshNumbers()
        lvNumbers.BeginUpdate()
        lvNumbers.Items.Clear()

        ' Each frame becomes one row of 13 columns: the Unknown value, position X, Y and Z, then
        ' the nine matrix entries from XfromX to ZfromZ.
        For Each frame As CHSFrame In myAnim.Bones(cmbBone.SelectedIndex).Frames
            Dim item As ListViewItem = lvNumbers.Items.Add(frame.Unknown)
            item.SubItems.Add(frame.Position.X)
            item.SubItems.Add(frame.Position.Y)
            item.SubItems.Add(frame.Position.Z)

            item.SubItems.Add(frame.Matrix.XfromX)
            item.SubItems.Add(frame.Matrix.YfromX)
            item.SubItems.Add(frame.Matrix.ZfromX)
            item.SubItems.Add(frame.Matrix.XfromY)
            item.SubItems.Add(frame.Matrix.YfromY)
            item.SubItems.Add(frame.Matrix.ZfromY)
            item.SubItems.Add(frame.Matrix.XfromZ)
            item.SubItems.Add(frame.Matrix.YfromZ)
            item.SubItems.Add(frame.Matrix.ZfromZ)
        Next

        lvNumbers.EndUpdate()
    End Sub
End Class
