' Loads a binary map file into public arrays of vertices, surfaces, polygons, vertex indices,
' planes and cells, and writes the same layout back out. The constructor reads a fixed header of
' counts and checks that they are non-negative and that enough bytes remain. It then reads each
' section in a fixed order and requires the stream to end exactly after the last one. Save takes
' the header counts from the current array lengths and writes the sections in the same order, so
' the arrays themselves define the file. After loading, each surface is also given the indices of
' the polygons that reference it.
Namespace Map
Class MapFile
    Public Verts() As Vertex
    Public Surfaces() As Surface
    Public ArrayC() As Byte
    Public Polygons() As Polygon
    Public VertIndices() As UInt16
    Public Planes() As Plane
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public ArrayK() As Vector
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public ArrayL() As Int32
    Public Cells() As Cell

    ''' <summary>
    ''' Grid dimensions are header values only; Save writes them back unchanged, and they do not
    ''' size Cells, which uses its own count.
    ''' </summary>
    Public NumCellsX, NumCellsY, NumCellsZ As Int32

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public UnknownZero1 As Int32
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public UnknownZero2 As Int32
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public UnknownZero3 As Int32
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public UnknownZero4 As Int32
    ''' <summary>
    ''' Sixteen opaque header bytes read after the grid dimensions; Save writes this array as is, so
    ''' it must stay exactly 16 bytes long for the constructor to read the file back.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public Unknown5 As Byte()

    ''' <summary>
    ''' Throws InvalidDataException on a wrong signature, a negative count, a truncated or over-long
    ''' file, or a polygon whose surface index is past the surface array; once opened, the reader is
    ''' disposed in every case by the Finally block.
    ''' </summary>
    Public Sub New(ByVal file As String)
        Dim r As New IO.BinaryReader(New IO.FileStream(file, IO.FileMode.Open, IO.FileAccess.Read))
        Dim numVerts, numSurfaces, numABytes, numPolys, numVertIndices As Int32
        Dim numPlanesa, numPlanesb, numCellIndices As Int32
        Dim NumCells As Int32

        Try
            ' The first Int32 must be 77; after it come 16 more Int32 values and 16 raw bytes, 84
            ' header bytes in all.
            If r.ReadInt32 <> 77 Then Throw New IO.InvalidDataException("Unsupported file format")

            numVerts = r.ReadInt32
            numSurfaces = r.ReadInt32
            numABytes = r.ReadInt32
            numPolys = r.ReadInt32
            numVertIndices = r.ReadInt32
            UnknownZero1 = r.ReadInt32
            UnknownZero2 = r.ReadInt32
            UnknownZero3 = r.ReadInt32
            UnknownZero4 = r.ReadInt32
            numPlanesa = r.ReadInt32
            numPlanesb = r.ReadInt32
            numCellIndices = r.ReadInt32
            NumCells = r.ReadInt32

            NumCellsX = r.ReadInt32
            NumCellsY = r.ReadInt32
            NumCellsZ = r.ReadInt32

            Unknown5 = r.ReadBytes(16)

            ' Negative counts are rejected before they reach the size calculation or ReDim, where
            ' they would give a misleading byte total or invalid bounds.
            If numVerts < 0 OrElse numSurfaces < 0 OrElse numABytes < 0 OrElse numPolys < 0 OrElse numVertIndices < 0 OrElse _
               numPlanesa < 0 OrElse numPlanesb < 0 OrElse numCellIndices < 0 OrElse NumCells < 0 Then
                Throw New IO.InvalidDataException()
            End If

            ' Each multiplier is the on-disk record size of its section; a surface, for example,
            ' is 7 bytes of small fields, 8 for two Singles, 12 for six Int16s, 6 for three
            ' UInt16s, 6 for the origin and 24 for two vectors, 63 in all. The Long literals keep
            ' large counts from overflowing Int32.
            Dim expectedBytes As Long = numVerts * 10L + numSurfaces * 63L + numABytes * 1L + numPolys * 6L + _
                numVertIndices * 2L + numPlanesa * 16L + numPlanesb * 6L + numCellIndices * 3L + NumCells * 11L
            ' Truncated files fail here, before any array is allocated, so huge bogus counts never
            ' lead to a large allocation.
            If expectedBytes > r.BaseStream.Length - r.BaseStream.Position Then Throw New IO.InvalidDataException()

            ' A count of zero gives an upper bound of -1, which yields an empty array rather than
            ' an error.
            ReDim Verts(numVerts - 1), Surfaces(numSurfaces - 1), ArrayC(numABytes - 1), Polygons(numPolys - 1)
            ReDim VertIndices(numVertIndices - 1), Planes(numPlanesa - 1), ArrayK(numPlanesb - 1), ArrayL(numCellIndices - 1)
            ReDim Cells(NumCells - 1)

            ' Each vertex is five Int16s; the position is widened on read and narrowed back with
            ' CShort in Save.
            For i As Integer = 0 To numVerts - 1
                Verts(i).Position.X = r.ReadInt16
                Verts(i).Position.Y = r.ReadInt16
                Verts(i).Position.Z = r.ReadInt16
                Verts(i).Unknown1 = r.ReadInt16
                Verts(i).Unknown2 = r.ReadInt16
            Next

            For i As Integer = 0 To numSurfaces - 1
                ' Surface is a class, so each element must be constructed before its fields are
                ' set; the other record arrays are filled in place.
                Surfaces(i) = New Surface()
                Surfaces(i).SpecialBehavior = r.ReadUInt16
                Surfaces(i).PanU = r.ReadSByte
                Surfaces(i).PanV = r.ReadSByte
                Surfaces(i).Unknown1 = r.ReadByte
                Surfaces(i).TextureWidth = r.ReadByte
                Surfaces(i).TextureHeight = r.ReadByte
                ' VClamp precedes UClamp, and TextureV precedes TextureU, on disk; Save keeps the
                ' same order.
                Surfaces(i).VClamp = r.ReadSingle
                Surfaces(i).UClamp = r.ReadSingle
                Surfaces(i).Texture = r.ReadInt16
                Surfaces(i).BrokenTexture = r.ReadInt16
                Surfaces(i).AlphaTexture = r.ReadInt16
                Surfaces(i).BrokenAlphaTexture = r.ReadInt16
                Surfaces(i).EmissiveTexture = r.ReadInt16
                Surfaces(i).AltEmissiveTexture = r.ReadInt16
                Surfaces(i).SpecialBehavior2 = r.ReadUInt16
                Surfaces(i).iC = r.ReadUInt16
                Surfaces(i).iSomeSurf = r.ReadUInt16
                Surfaces(i).Origin.X = r.ReadInt16
                Surfaces(i).Origin.Y = r.ReadInt16
                Surfaces(i).Origin.Z = r.ReadInt16
                Surfaces(i).TextureV = Utils.ReadVector(r)
                Surfaces(i).TextureU = Utils.ReadVector(r)
            Next

            ' ReadBytes replaces the array allocated above; the length check guarantees it gets
            ' all numABytes bytes.
            ArrayC = r.ReadBytes(numABytes)

            For i As Integer = 0 To numPolys - 1
                Polygons(i).NumVerts = r.ReadByte
                ' The vertex-index offset is a three-byte little-endian value, so it can exceed
                ' the UInt16 range; Save splits it back into three bytes.
                Polygons(i).iVertIndices = Utils.ReadUInt24(r)
                Polygons(i).iSurf = r.ReadUInt16
            Next

            For i As Integer = 0 To numVertIndices - 1
                VertIndices(i) = r.ReadUInt16
            Next

            For i As Integer = 0 To numPlanesa - 1
                Planes(i).Normal = Utils.ReadVector(r)
                Planes(i).Distance = r.ReadSingle
            Next

            For i As Integer = 0 To numPlanesb - 1
                ArrayK(i).X = r.ReadInt16
                ArrayK(i).Y = r.ReadInt16
                ArrayK(i).Z = r.ReadInt16
            Next

            For i As Integer = 0 To numCellIndices - 1
                ArrayL(i) = Utils.ReadUInt24(r)
            Next

            For i As Integer = 0 To NumCells - 1
                Cells(i).CellX = r.ReadByte
                Cells(i).CellY = r.ReadByte
                Cells(i).CellZ = r.ReadByte
                Cells(i).Unknown = r.ReadUInt16
                Cells(i).iFirstPoly = r.ReadUInt16
                Cells(i).NumPolys = r.ReadUInt16
                Cells(i).iLastPolyExcl = r.ReadUInt16
            Next

            ' Trailing bytes after the last cell are treated as a malformed file, so the header
            ' counts must account for every byte.
            If r.BaseStream.Position <> r.BaseStream.Length Then Throw New System.IO.InvalidDataException()

            ' Fill in polygons for surfaces.
            For i As Integer = 0 To Polygons.Length - 1
                ' Builds the reverse mapping from surface to polygons, adding indices in ascending
                ' polygon order. iSurf comes from a UInt16 read and cannot be negative, so only
                ' the upper bound is checked.
                Dim iSurf As Int32 = Polygons(i).iSurf
                If iSurf >= Surfaces.Length Then Throw New IO.InvalidDataException()

                Surfaces(iSurf).iPolygons.Add(i)
            Next
        Finally
            r.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Creates or overwrites the target file. Every array and Unknown5 must be non-null, and the
    ''' header counts come from array lengths, so resizing an array is enough to change the stored
    ''' count. Surface.iPolygons is not written.
    ''' </summary>
    Public Sub Save(ByVal file As String)
        Dim w As New IO.BinaryWriter(New IO.FileStream(file, IO.FileMode.Create, IO.FileAccess.Write))

        Try
            w.Write(77)                     ' Signature ('M')
            w.Write(Verts.Length)
            w.Write(Surfaces.Length)
            w.Write(ArrayC.Length)
            w.Write(Polygons.Length)
            w.Write(VertIndices.Length)
            w.Write(UnknownZero1)
            w.Write(UnknownZero2)
            w.Write(UnknownZero3)
            w.Write(UnknownZero4)
            w.Write(Planes.Length)
            w.Write(ArrayK.Length)
            w.Write(ArrayL.Length)
            w.Write(Cells.Length)
            w.Write(NumCellsX)
            w.Write(NumCellsY)
            w.Write(NumCellsZ)
            w.Write(Unknown5)

            For Each vtx As Vertex In Verts
                ' CShort rounds to the nearest integer and throws OverflowException outside
                ' -32768..32767, so coordinates must stay in that range to be saved.
                w.Write(CShort(vtx.Position.X))
                w.Write(CShort(vtx.Position.Y))
                w.Write(CShort(vtx.Position.Z))
                w.Write(vtx.Unknown1)
                w.Write(vtx.Unknown2)
            Next vtx

            For Each surf As Surface In Surfaces
                w.Write(surf.SpecialBehavior)
                w.Write(surf.PanU)
                w.Write(surf.PanV)
                w.Write(surf.Unknown1)
                w.Write(surf.TextureWidth)
                w.Write(surf.TextureHeight)
                w.Write(surf.VClamp)
                w.Write(surf.UClamp)
                w.Write(surf.Texture)
                w.Write(surf.BrokenTexture)
                w.Write(surf.AlphaTexture)
                w.Write(surf.BrokenAlphaTexture)
                w.Write(surf.EmissiveTexture)
                w.Write(surf.AltEmissiveTexture)
                w.Write(surf.SpecialBehavior2)
                w.Write(surf.iC)
                w.Write(surf.iSomeSurf)
                w.Write(CShort(surf.Origin.X))
                w.Write(CShort(surf.Origin.Y))
                w.Write(CShort(surf.Origin.Z))
                ' Vectors are written as three Singles in X, Y, Z order, the order ReadVector
                ' reads them.
                w.Write(surf.TextureV.X)
                w.Write(surf.TextureV.Y)
                w.Write(surf.TextureV.Z)
                w.Write(surf.TextureU.X)
                w.Write(surf.TextureU.Y)
                w.Write(surf.TextureU.Z)
            Next surf

            w.Write(ArrayC)

            For Each poly As Polygon In Polygons
                w.Write(poly.NumVerts)
                ' Three bytes, lowest first, mirroring ReadUInt24; any bits above the 24th are
                ' dropped.
                w.Write(CByte(poly.iVertIndices And &HFF))
                w.Write(CByte((poly.iVertIndices >> 8) And &HFF))
                w.Write(CByte((poly.iVertIndices >> 16) And &HFF))
                w.Write(poly.iSurf)
            Next poly

            For Each vertIndex As UInt16 In VertIndices
                w.Write(vertIndex)
            Next vertIndex

            For Each pl As Plane In Planes
                w.Write(pl.Normal.X)
                w.Write(pl.Normal.Y)
                w.Write(pl.Normal.Z)
                w.Write(pl.Distance)
            Next pl

            For Each vect As Vector In ArrayK
                w.Write(CShort(vect.X))
                w.Write(CShort(vect.Y))
                w.Write(CShort(vect.Z))
            Next vect

            For Each number As Int32 In ArrayL
                ' Same 24-bit packing as the polygon offsets; for example, 0x012345 is written as
                ' the bytes 45 23 01.
                w.Write(CByte(number And &HFF))
                w.Write(CByte((number >> 8) And &HFF))
                w.Write(CByte((number >> 16) And &HFF))
            Next number

            For Each c As Cell In Cells
                w.Write(c.CellX)
                w.Write(c.CellY)
                w.Write(c.CellZ)
                w.Write(c.Unknown)
                w.Write(c.iFirstPoly)
                w.Write(c.NumPolys)
                w.Write(c.iLastPolyExcl)
            Next c
        Finally
            w.Dispose()
        End Try
    End Sub
End Class
End Namespace
