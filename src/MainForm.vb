''' <summary>
''' Hides itself, takes a file from a single command-line argument or an open dialog, routes it to a
''' viewer and closes. A .ENT extension picks the entity viewer; otherwise a first uint32 of 77
''' marks a level.
''' </summary>
Public Class MainForm
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Hide()
        ' A single argument naming a missing file opens nothing.
        If My.Application.CommandLineArgs.Count = 1 Then
            If IO.File.Exists(My.Application.CommandLineArgs(0)) Then OpenFile(My.Application.CommandLineArgs(0))
        Else
            If OpenDlg.ShowDialog = Windows.Forms.DialogResult.OK Then OpenFile(OpenDlg.FileName)
        End If
        Me.Close()
    End Sub

    Public Sub OpenFile(ByVal file As String)
        ' Invariant-culture uppercasing makes ".ent" match in any locale.
        If IO.Path.GetExtension(file).ToUpper(System.Globalization.CultureInfo.InvariantCulture) = ".ENT" Then
            EntitiesView.OpenFor(file)
        Else
            Dim isLevel As Boolean = False
            Using reader As New IO.BinaryReader(New IO.FileStream(file, IO.FileMode.Open, IO.FileAccess.Read))
                If reader.ReadUInt32 = 77 Then isLevel = True
            End Using
            ' Holding Shift while a level opens picks the analyzer instead of the 3D view.
            If isLevel And Control.ModifierKeys = Keys.Shift Then
                MapAnalyzer.OpenFor(file)
            ElseIf isLevel Then
                MapView3D.OpenFor(file)
            Else
                CollReader.OpenFor(file)
            End If
        End If
    End Sub
End Class
