' Shows a mesh's bones in a modal dialog. For the chosen bone it lists texture names and draws its
' triangles as a black wireframe. OpenFor fills the combo box in Bones order and selects index 0
' before showing the dialog. Both handlers index myMesh.Bones by the combo's selected index.
Imports csgl.Math

Public Class CHMViewer
    Private myMesh As CHMMesh

    Friend Sub OpenFor(ByVal mesh As CHMMesh)
        myMesh = mesh

        cmbBone.BeginUpdate()
        cmbBone.Items.Clear()

        For Each bone As CHMBone In mesh.Bones
            cmbBone.Items.Add(bone.Name)
        Next

        cmbBone.EndUpdate()

        cmbBone.SelectedIndex = 0

        Me.ShowDialog()
    End Sub

    Private Sub cmbBone_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBone.SelectedIndexChanged
        Dim bone As CHMBone = myMesh.Bones(cmbBone.SelectedIndex)

        Dim str As String = "Textures:" & vbNewLine
        For Each texture As String In bone.Textures
            str &= """" & texture & """" & vbNewLine
        Next

        labTextures.Text = str
        ' Repaints so the wireframe follows the newly selected bone.
        Me.Refresh()
    End Sub

    Private Sub CHMViewer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim bone As CHMBone = myMesh.Bones(cmbBone.SelectedIndex)

        ' Moves the origin to the form's centre, so mesh coordinates are drawn around the middle.
        e.Graphics.TranslateTransform(Me.Width / 2, Me.Height / 2)
        ' With a width of 400, each unit becomes 4 pixels, so X=10 lands 40 pixels right of
        ' centre.
        Dim ZoomFactor As Single = Me.Width / 100

        For Each poly As CHMPoly In bone.Polys
            Dim VA As Vector = bone.Vertices(poly.iVert1).Position
            Dim VB As Vector = bone.Vertices(poly.iVert2).Position
            Dim VC As Vector = bone.Vertices(poly.iVert3).Position
            e.Graphics.DrawLine(Pens.Black, VA.X * ZoomFactor, VA.Y * ZoomFactor, VB.X * ZoomFactor, VB.Y * ZoomFactor)
            e.Graphics.DrawLine(Pens.Black, VB.X * ZoomFactor, VB.Y * ZoomFactor, VC.X * ZoomFactor, VC.Y * ZoomFactor)
            ' Closes the triangle by joining the third vertex back to the first.
            e.Graphics.DrawLine(Pens.Black, VC.X * ZoomFactor, VC.Y * ZoomFactor, VA.X * ZoomFactor, VA.Y * ZoomFactor)

        Next
    End Sub
End Class
