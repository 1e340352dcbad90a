Imports System.IO

''' <summary>
''' Holds one archive entry and decodes its bytes. Each To... method first checks Type and throws
''' InvalidCastException on a mismatch, then parses Data through a new in-memory reader, so calls
''' are independent and can be repeated.
''' </summary>
Class PylAsset
    Public Name As String
    Public Size As Integer
    Public Offset As Integer
    Public Data() As Byte

    Enum AssetType
        Unknown
        Bitmap
        PICBitmap
        CHTTextureSet
        CHMMesh
        CHSAnimation
    End Enum

    Public ReadOnly Property Type() As AssetType
        Get
            ' The kind comes from the name's extension, compared upper-case. "A.SPR" and "A.12"
            ' (any extension whose text after the dot is numeric) give Bitmap, "a.pic" gives
            ' PICBitmap, and a name with no extension gives Unknown.
            Dim ext As String = IO.Path.GetExtension(Name).ToUpper(Globalization.CultureInfo.InvariantCulture)
            If ext = ".SPR" Or (ext.Length > 1 AndAlso IsNumeric(ext.Substring(1))) Then
                Return AssetType.Bitmap
            ElseIf ext = ".PIC" Then
                Return AssetType.PICBitmap
            ElseIf ext = ".CHT" Then
                Return AssetType.CHTTextureSet
            ElseIf ext = ".CHM" Then
                Return AssetType.CHMMesh
            ElseIf ext = ".CHS" Then
                Return AssetType.CHSAnimation
            Else
                Return AssetType.Unknown
            End If
        End Get
    End Property


#Region "Bitmap decoding"

    ''' <summary>
    ''' Each 4-bit field becomes the high nibble of an 8-bit channel, from the top nibble to alpha
    ''' down to the bottom nibble to blue. For &amp;H1234 this gives alpha &amp;H10, red &amp;H20,
    ''' green &amp;H30, blue &amp;H40, so a full nibble becomes 240, not 255.
    ''' </summary>
    Private Shared Function ColorFromRGBA4444(ByVal pixel As UInt16) As Color
        Return Color.FromArgb( _
            (pixel And &HF000US) >> 8, _
            (pixel And &HF00US) >> 4, _
            pixel And &HF0US, _
            (pixel And &HFUS) << 4)
    End Function

    Function ToBitmap() As Bitmap
        If Type <> AssetType.Bitmap Then Throw New InvalidCastException()

        ' Pixel format and row order come from the name, not from Data. For "17.SPR" the part
        ' before the first dot is numeric and 17 And &HF = 1, so RGBA4444 is used; "32.SPR" gives
        ' 0 and uses ColorFromRGB555. A prefix ending in 3DFX also selects RGBA4444.
        Dim alternativeBit As Boolean = False
        Dim imageNumeric As String = Name.Split("."c)(0)
        If IsNumeric(imageNumeric) AndAlso (CInt(imageNumeric) And &HF) <> 0 Then alternativeBit = True
        If imageNumeric.EndsWith("3DFX") Then alternativeBit = True
        ' For numeric names rows are filled from Height - 1 up to 0, so the first stored row
        ' becomes the bottom row.
        Dim dontFlip As Boolean = IsNumeric(imageNumeric)

        ' Data holds width and height as Int32, then width × height 16-bit pixels, row by row.
        Using f As New BinaryReader(New MemoryStream(Data))
            Dim Width As Integer = f.ReadInt32()
            Dim Height As Integer = f.ReadInt32()
            Dim pic As New Bitmap(Width, Height)
            Dim pixels As New FastPixel(pic)

            Dim firstY As Integer = 0, lastY As Integer = Height - 1, yStep As Integer = 1
            If dontFlip Then firstY = lastY : lastY = 0 : yStep = -1
            pixels.Lock()
            For y As Integer = firstY To lastY Step yStep
                For x As Integer = 0 To Width - 1
                    Dim w As UInt16 = f.ReadUInt16()
                    Dim c As Color
                    If alternativeBit Then
                        c = ColorFromRGBA4444(w)
                    Else
                        c = ColorFromRGB555(w)
                    End If
                    pixels.SetPixel(x, y, c)
                Next
            Next
            pixels.Unlock(True)

            Return pic
        End Using
    End Function


    Function ToPICBitmap() As Bitmap
        If Type <> AssetType.PICBitmap Then Throw New InvalidCastException()

        Using f As New BinaryReader(New MemoryStream(Data))
            ' Data starts with an Int32 that must be zero, then the row count.
            If f.ReadInt32() <> &H0& Then Throw New InvalidDataException()

            Dim Height As Integer = f.ReadInt32()
            Dim bodyStart As Long = f.BaseStream.Position
            Dim width As Integer = 0 ' We determine this bmp's width by exploring first
            ' Each row is a run count followed by runs of (length, start X, then length 16-bit
            ' pixels). Width is the furthest run end: a run of length 3 at X 5 needs width 8.
            ' Pixel bytes are skipped by advancing 2 per pixel.
            For y As Integer = 0 To Height - 1
                Dim runs As Integer = f.ReadInt32()
                For run As Integer = 0 To runs - 1
                    Dim runLength As Integer = f.ReadInt32()
                    Dim startX As Integer = f.ReadInt32()
                    ' Negative values would produce a wrong width or move the stream backwards.
                    If runLength < 0 OrElse startX < 0 Then Throw New InvalidDataException()
                    width = Math.Max(width, startX + runLength)
                    ' Skip through the data
                    f.BaseStream.Position += runLength * 2
                Next run
            Next y

            Dim pic As New Bitmap(width, Height)
            Dim pixels As New FastPixel(pic)
            pixels.Lock()
            ' The second pass rewinds to the first row and decodes the pixels; pixels not covered
            ' by any run are never set.
            f.BaseStream.Position = bodyStart

            For y As Integer = 0 To Height - 1
                Dim runs As Integer = f.ReadInt32()
                For run As Integer = 0 To runs - 1
                    Dim runLength As Integer = f.ReadInt32()
                    Dim startX As Integer = f.ReadInt32()
                    For x As Integer = startX To startX + runLength - 1
                        pixels.SetPixel(x, y, ColorFromRGB555(f.ReadUInt16()))
                    Next x
                Next run
            Next y
            pixels.Unlock(True)

            Return pic
        End Using
    End Function


#End Region

#Region "CHT decoding"
    Function ToCHTTextureSet() As List(Of CHTTexture)
        If Type <> AssetType.CHTTextureSet Then Throw New InvalidCastException()

        Dim retval As New List(Of CHTTexture)
        Using f As New BinaryReader(New MemoryStream(Data))
            ' Layout: texture count, then a table of names (field width 9) and offsets, then each
            ' texture's width, height and 16-bit pixels at its offset.
            Dim textureCount As Integer = f.ReadInt32()
            For i As Integer = 0 To textureCount - 1
                Dim t As New CHTTexture
                t.Name = ReadFixedZString(f, 9)
                t.Offset = f.ReadInt32()
                retval.Add(t)
            Next

            For Each t In retval
                ' Offsets are relative to the start of this asset's Data because the reader wraps
                ' Data alone. Results follow table order, not offset order.
                f.BaseStream.Position = t.Offset
                Dim width As Integer = f.ReadInt32
                Dim height As Integer = f.ReadInt32
                Dim pic As New Bitmap(width, height)
                Dim pixels As New FastPixel(pic)
                pixels.Lock()
                For y As Integer = 0 To height - 1
                    For x As Integer = 0 To width - 1
                        pixels.SetPixel(x, y, ColorFromRGB555(f.ReadUInt16()))
                    Next
                Next
                pixels.Unlock(True)
                t.Bitmap = pic
            Next

            Return retval
        End Using
    End Function
#End Region

#Region "CHM decoding"
    Function ToCHMMesh() As CHMMesh
        If Type <> AssetType.CHMMesh Then Throw New InvalidCastException()

        Dim retval As New CHMMesh
        Using f As New BinaryReader(New MemoryStream(Data))
            ' Layout: a bone table of names and offsets, then each bone's body.
            Dim boneCount As Integer = f.ReadInt32()
            For i As Integer = 0 To boneCount - 1
                Dim b As New CHMBone
                b.Name = ReadFixedZString(f, 9)
                b.Offset = f.ReadInt32()
                retval.Bones.Add(b)
            Next
            For Each b In retval.Bones
                ' Bodies must be contiguous and in table order, so each stored offset must equal
                ' the position where the previous body ended.
                If f.BaseStream.Position <> b.Offset Then Throw New InvalidDataException()
                Dim verts As Integer = f.ReadInt32()
                Dim textures As Integer = f.ReadInt32()
                Dim polys As Integer = f.ReadInt32()

                For ivert As Integer = 0 To verts - 1
                    Dim v As New CHMVertex
                    v.Position = ReadVector(f)
                    v.MaybeNormal = ReadVector(f)
                    b.Vertices.Add(v)
                Next
                ' Infodump our textures, add them to b.Textures
                For itexture As Integer = 0 To textures - 1
                    b.Textures.Add(ReadFixedZString(f, 9))
                    f.BaseStream.Position += 19  ' absolutely no idea what this is for
                Next

                ' Finally, the polygons
                For ipoly As Integer = 0 To polys - 1
                    Dim p As CHMPoly
                    p.iVert1 = f.ReadUInt16()
                    p.iVert2 = f.ReadUInt16()
                    p.iVert3 = f.ReadUInt16()
                    ' Vertex and texture indices are local to the current bone and are checked
                    ' against that bone's own counts. Reading them as UInt16 rules out negative
                    ' values.
                    If p.iVert1 >= verts Then Throw New InvalidDataException()
                    If p.iVert2 >= verts Then Throw New InvalidDataException()
                    If p.iVert3 >= verts Then Throw New InvalidDataException()
                    p.iTexture = f.ReadUInt16()
                    If p.iTexture >= textures Then Throw New InvalidDataException()
                    p.U1 = f.ReadSingle()
                    p.U2 = f.ReadSingle()
                    p.U3 = f.ReadSingle()
                    p.V1 = f.ReadSingle()
                    p.V2 = f.ReadSingle()
                    p.V3 = f.ReadSingle()
                    p.Normal = ReadVector(f)
                    b.Polys.Add(p)
                Next
            Next

            ' Trailing bytes mean the layout was misread, so the whole asset is rejected.
            If f.BaseStream.Position <> f.BaseStream.Length Then Throw New InvalidDataException()
            Return retval
        End Using
    End Function

#End Region

#Region "CHS decoding"
    Function ToCHSAnimation() As CHSAnimation
        If Type <> AssetType.CHSAnimation Then Throw New InvalidCastException()

        Dim retval As New CHSAnimation
        Using f As New BinaryReader(New MemoryStream(Data))
            Dim boneCount As Integer = f.ReadInt32()
            Dim frameCount As Integer = f.ReadInt32()
            ' Header: bone count, frames per bone, a count of 8-byte entries to skip, then a
            ' marker that must be -1.
            Dim unknownCount As Integer = f.ReadInt32()
            If f.ReadInt32() <> -1 Then Throw New InvalidDataException()

            ' Skip the unknown data
            For i As Integer = 0 To unknownCount - 1
                f.ReadInt32()
                f.ReadInt32()
            Next

            ' Do the brunt of the mesh
            For iBone As Integer = 0 To boneCount - 1
                ' Each bone holds a name and exactly frameCount frames, so every bone gets the
                ' same number of frames.
                Dim b As New CHSBone
                b.Name = ReadFixedZString(f, 9)
                For iFrame As Integer = 0 To frameCount - 1
                    Dim fr As CHSFrame
                    fr.Unknown = f.ReadByte()
                    fr.Position = ReadVector(f)
                    ' Entries are signed fixed point with 16384 as 1.0: 16384 gives 1.0 and -8192
                    ' gives -0.5, over a range from -2 to just under 2. They are grouped by source
                    ' axis: the outputs from X first, then from Y, then from Z.
                    fr.Matrix.XfromX = f.ReadInt16() / 16384.0F
                    fr.Matrix.YfromX = f.ReadInt16() / 16384.0F
                    fr.Matrix.ZfromX = f.ReadInt16() / 16384.0F
                    fr.Matrix.XfromY = f.ReadInt16() / 16384.0F
                    fr.Matrix.YfromY = f.ReadInt16() / 16384.0F
                    fr.Matrix.ZfromY = f.ReadInt16() / 16384.0F
                    fr.Matrix.XfromZ = f.ReadInt16() / 16384.0F
                    fr.Matrix.YfromZ = f.ReadInt16() / 16384.0F
                    fr.Matrix.ZfromZ = f.ReadInt16() / 16384.0F
                    b.Frames.Add(fr)
                Next
                retval.Bones.Add(b)
            Next

            If f.BaseStream.Position <> f.BaseStream.Length Then Throw New InvalidDataException()
            Return retval
        End Using
    End Function
#End Region

End Class
