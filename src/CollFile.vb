Imports System.IO

''' <summary>
''' Loads the whole archive into memory at construction: a header, an index of named entries, then
''' each entry's bytes, copied into its Data field.
''' </summary>
Class CollFile
#Region "File structure"
    Public Path As String
    Public Assets As New List(Of PylAsset)

    Sub New(ByVal file As String)
        Path = file

        Using f As New BinaryReader(New FileStream(file, FileMode.Open, FileAccess.Read))
            If f.ReadInt32 <> &H4C4C4F43& Then
                Throw New InvalidDataException("Unsupported file format")
            End If

            Dim unknown As Integer = f.ReadInt32()
            Dim assetCount As Integer = f.ReadInt32()
            Dim toc As Integer = f.ReadInt32()

            For i As Integer = 0 To assetCount - 1
                Dim a As New PylAsset
                a.Name = ReadFixedZString(f, 14)
                a.Size = f.ReadInt32()
                a.Offset = f.ReadInt32()
                Assets.Add(a)
            Next

            ' The first entry's data must begin right where the index ends, which catches a wrong
            ' entry count or layout; an empty archive skips the check.
            If Assets.Count > 0 AndAlso f.BaseStream.Position <> Assets(0).Offset Then
                Throw New InvalidDataException
            End If

            For Each a In Assets
                ' Offsets are absolute file positions, so each entry is read by seeking rather
                ' than sequentially.
                f.BaseStream.Position = a.Offset
                a.Data = f.ReadBytes(a.Size)
            Next

        End Using
    End Sub
#End Region


End Class
