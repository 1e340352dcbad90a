''' <summary>
''' Shows a modal dialog that draws one animation frame as a small dot per bone. OpenFor stores the
''' animation and sets the frame range, then any change to the frame, pan or zoom control repaints
''' the form from the stored animation.
''' </summary>
Public Class CHSViewer
    Dim myChs As CHSAnimation

    Friend Sub OpenFor(ByVal chs As CHSAnimation)
        myChs = chs
        ' The frame range comes from the first bone alone, so ten frames give a maximum index of
        ' nine.
        trbFrame.Maximum = myChs.Bones(0).Frames.Count - 1
        ShowDialog()
    End Sub

    Private Sub trbFrame_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trbFrame.Scroll, nuXPan.ValueChanged, nuZoom.ValueChanged
        Me.Refresh()
    End Sub


    Private Sub CHSViewer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim xPan As Decimal = nuXPan.Value
        Dim zoom As Decimal = nuZoom.Value
        ' The origin moves to the form centre, shifted by the pan, and the Y axis is flipped so
        ' that positive Y points up.
        e.Graphics.TranslateTransform(Me.Width / 2.0 + xPan, Me.Height / 2.0)
        e.Graphics.ScaleTransform(1, -1)
        Dim fr As Integer = trbFrame.Value
        Try
            For Each b As CHSBone In myChs.Bones
                Dim frame As CHSFrame = b.Frames(fr)
                e.Graphics.FillEllipse(Brushes.Black, frame.Position.X * zoom, frame.Position.Y * zoom, 4, 4)
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
