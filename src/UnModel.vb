' Holds an animated triangle mesh as a frame-by-vertex grid of positions plus a list of triangles.
' Save writes it as two binary files: a data file of triangle records and an animation file of
' packed vertex positions per frame. Frame and vertex counts come from the array bounds, so
' AllocVerts must run before vertices are set or saved. Triangles are value types, so every edit
' method copies one out of PolyList, changes it and stores it back. The nested writer and reader
' pack a position into one 32-bit word of fixed-point fields.
Imports System.Math
Imports PylReader.Map

Module UnModel
    Class Model
        ''' <summary>
        ''' Starts with zero frames and zero vertices; GetVert takes the frame modulo FrameCount, so
        ''' it throws DivideByZeroException until AllocVerts has run.
        ''' </summary>
        Public Verts(,) As Vector = New Vector(-1, -1) {}
        Public PolyList As New List(Of Triangle)
        Public GouraudValues() As Byte

        Public Sub Save(ByVal dataFile As String, ByVal animFile As String)
            Using dataWriter As New IO.BinaryWriter(New IO.FileStream(dataFile, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.Read))
                With dataWriter
                    ' Counts are stored as UInt16, so more than 65535 triangles or vertices makes
                    ' CUShort throw OverflowException.
                    .Write(CUShort(PolyList.Count))
                    .Write(CUShort(VertCount))

                    ' Forty-four zero bytes complete a 48-byte header.
                    For i As Integer = 1 To 44
                        .Write(Convert.ToByte(0))
                    Next

                    For i As Integer = 0 To PolyList.Count - 1
                        Dim poly As Triangle = PolyList(i)

                        ' Vertices and UVs are written in reverse order, 3 then 2 then 1, and V is
                        ' flipped to 1 - V; each record is 16 bytes.
                        .Write(CUShort(poly.Vert3))
                        .Write(CUShort(poly.Vert2))
                        .Write(CUShort(poly.Vert1))
                        .Write(poly.PolyType)
                        .Write(poly.PolyColor)
                        .Write(CramUV(poly.UV3.U))
                        .Write(CramUV(1 - poly.UV3.V))
                        .Write(CramUV(poly.UV2.U))
                        .Write(CramUV(1 - poly.UV2.V))
                        .Write(CramUV(poly.UV1.U))
                        .Write(CramUV(1 - poly.UV1.V))
                        .Write(poly.TextureNum)
                        .Write(CByte(0))
                    Next
                End With
            End Using

            Using w As New BinaryWriterExt(New IO.FileStream(animFile, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.Read))
                w.Write(CUShort(FrameCount))
                ' The second field is the byte size of one frame, four bytes per packed vertex;
                ' frames follow in order, each holding every vertex in index order.
                w.Write(CUShort(VertCount * 4))

                For frame As Integer = 0 To FrameCount - 1
                    For i As Integer = 0 To VertCount - 1
                        w.WriteXYZ(GetVert(frame, i))
                    Next
                Next
            End Using
        End Sub

        Private Function CramUV(ByVal val As Single) As Byte
            ' Clamps to 0..1 and scales to a byte; CByte rounds halves to even, so 0.5 becomes
            ' 127.5 and then 128, while -0.3 gives 0 and 1.2 gives 255.
            Return CByte(Max(0%, Min(1.0F, val)) * 255)
        End Function

        Public Sub AllocVerts(ByVal numFrames As UInt32, ByVal numVerts As UInteger)
            ' ReDim without Preserve discards all existing positions.
            ReDim Verts(numFrames - 1, numVerts - 1)
        End Sub

        Public Function GetVert(ByVal frame As UInt32, ByVal vertNum As UInt32, Optional ByVal interp As Single = 0) As Vector
            ' Frames wrap, so frame 5 of a 3-frame model reads frame 2; a vertex number past the
            ' end returns a zero vector instead of throwing.
            frame = frame Mod FrameCount
            If vertNum >= VertCount Then Return New Vector(0, 0, 0)

            If interp > 0 Then
                ' GetInterpolatedVert calls back here with interp left at 0, so the recursion
                ' stops after one level.
                Return GetInterpolatedVert(CSng(frame) + interp, vertNum)
            Else
                Return Verts(frame, vertNum)
            End If
        End Function

        Public Function GetInterpolatedVert(ByVal frame As Single, ByVal vertNum As UInt32) As Vector
            Dim frameA, frameB As Vector
            Dim fa As Single
            ' Blends linearly between the floor frame and the next one, which wraps to frame 0
            ' after the last. For example, frame 2.25 of a 3-frame model gives 0.75 times frame 2
            ' plus 0.25 times frame 0.
            frameA = GetVert(Floor(frame), vertNum)
            frameB = GetVert(Floor(frame) + 1, vertNum)
            fa = frame Mod 1
            Return frameA * (1 - fa) + frameB * fa
        End Function


        Public Sub SetVert(ByVal frame As UInt32, ByVal vertNum As UInt32, ByVal vert As Vector)
            ' Unlike GetVert, frame and vertNum are neither wrapped nor checked, so out-of-range
            ' values throw IndexOutOfRangeException.
            Verts(frame, vertNum) = vert
        End Sub

        ''' <summary>
        ''' Wedge numbers are 1-based; anything else throws ArgumentException.
        ''' </summary>
        Public Function GetWedge(ByVal triNum As UInt32, ByVal wedgeNum As Byte) As Wedge
            Dim tri As Triangle = PolyList(triNum)
            Dim ret As Wedge

            If wedgeNum = 1 Then
                ret.UV = tri.UV1
                ret.Vert = tri.Vert1
            ElseIf wedgeNum = 2 Then
                ret.UV = tri.UV2
                ret.Vert = tri.Vert2
            ElseIf wedgeNum = 3 Then
                ret.UV = tri.UV3
                ret.Vert = tri.Vert3
            Else
                Throw New ArgumentException("Wedge must be 1, 2 or 3.")
            End If

            Return ret
        End Function

        Public Sub SetWedge(ByVal triNum As UInt32, ByVal wedgeNum As Byte, ByVal newWedge As Wedge)
            Dim tri As Triangle = PolyList(triNum)

            If wedgeNum = 1 Then
                tri.UV1 = newWedge.UV
                tri.Vert1 = newWedge.Vert
            ElseIf wedgeNum = 2 Then
                tri.UV2 = newWedge.UV
                tri.Vert2 = newWedge.Vert
            ElseIf wedgeNum = 3 Then
                tri.UV3 = newWedge.UV
                tri.Vert3 = newWedge.Vert
            Else
                Throw New ArgumentException("Wedge must be 1, 2 or 3.")
            End If

            ' Triangle is a structure, so tri is a copy and must be stored back for the change to
            ' take effect.
            PolyList(triNum) = tri
        End Sub

        Public ReadOnly Property FrameCount() As Integer
            Get
                Return Verts.GetLength(0)
            End Get
        End Property

        Public ReadOnly Property VertCount() As Integer
            Get
                Return Verts.GetLength(1)
            End Get
        End Property

        Public Sub SetPolyFlags(ByVal num As UInt32, ByVal flags As Byte)
            Dim tri As Triangle = PolyList(num)
            tri.PolyType = flags
            PolyList(num) = tri
        End Sub

        Public Sub SetPolyTex(ByVal num As UInt32, ByVal tex As Byte)
            Dim tri As Triangle = PolyList(num)
            tri.TextureNum = tex
            PolyList(num) = tri
        End Sub

        Public Function SameMaterial(ByVal poly1 As Int32, ByVal poly2 As Int32, ByVal includeColor As Boolean) As Boolean
            Dim result, resColor As Boolean
            ' PolyType and TextureNum must both match; PolyColor is compared only when
            ' includeColor is True.
            result = (PolyList(poly1).PolyType = PolyList(poly2).PolyType And PolyList(poly1).TextureNum = PolyList(poly2).TextureNum)
            resColor = Not includeColor OrElse PolyList(poly1).PolyColor = PolyList(poly2).PolyColor
            Return result And resColor
        End Function

        Public Shared Function IsPolyTwoSided(ByVal flags As Byte) As Boolean
            ' Any of the low three bits counts, so NTwoSided, Translucent, Masked and Modulated
            ' all report two-sided.
            Return (flags And 7) > 0
        End Function
    End Class

    Private Class BinaryReaderExt
        Inherits System.IO.BinaryReader

        Public Sub New(ByVal input As System.IO.Stream)
            MyBase.New(input)
        End Sub

        Public Sub New(ByVal input As System.IO.Stream, ByVal encoding As System.Text.Encoding)
            MyBase.New(input, encoding)
        End Sub

        Public Function ReadXYZ() As Vector
            ' Bits 0-10 hold X and bits 11-21 hold Z, both in eighths; bits 22-31 hold Y in
            ' quarters. Raw X and Z span 0..255.875 and are shifted down by 256 only above 128,
            ' while Y spans 0..255.75 and is shifted from 128 up, so Y maps 128 to -128 but X and
            ' Z keep it.
            Dim v As UInteger = Me.ReadUInt32
            Dim x, z, y As Single
            x = (v And &H7FF) / 8.0
            z = ((v >> 11) And &H7FF) / 8.0
            y = ((v >> 22) And &H3FF) / 4.0
            If z > 128 Then z -= 256
            If x > 128 Then x -= 256
            If y >= 128 Then y -= 256
            Return New Vector(x, y, z)
        End Function
    End Class

    Private Class BinaryWriterExt
        Inherits System.IO.BinaryWriter

        Public Sub New(ByVal output As System.IO.Stream)
            MyBase.New(output)
        End Sub

        Public Sub New(ByVal output As System.IO.Stream, ByVal encoding As System.Text.Encoding)
            MyBase.New(output, encoding)
        End Sub

        Public Sub WriteXYZ(ByVal value As Vector)
            ' This is the inverse of ReadXYZ; a negative value keeps its two's-complement low bits
            ' after masking. For example, X = -1 gives -8, which masks to 2040, and ReadXYZ turns
            ' that into 255 and then -1. And binds tighter than Or, so each field is masked before
            ' the fields are combined.
            Me.Write(Convert.ToInt32(value.X * 8) And &H7FF Or (Convert.ToInt32(value.Z * 8) And &H7FF) << 11 Or (Convert.ToInt32(value.Y * 4) And &H3FF) << 22)
        End Sub
    End Class

    ''' <summary>
    ''' The low three bits hold overlapping values (Masked is 3, the union of 1 and 2); the higher
    ''' values are single bits.
    ''' </summary>
    Enum PolyFlags As Byte
        Normal = 0
        NTwoSided = 1
        Translucent = 2
        Masked = 3
        Modulated = 4
        WeaponTri = 8
        FullBright = 16
        NoCurvy = 32
        EnvMap = 64
        NoSmooth = 128
    End Enum

    Structure UV
        Public U, V As Single

        Public Sub New(ByVal _u As Single, ByVal _v As Single)
            U = _u
            V = _v
        End Sub

        Public Shared Operator =(ByVal lhs As UV, ByVal rhs As UV) As Boolean
            ' Components count as equal when they differ by less than 0.2/255, a fifth of one step
            ' of the byte that CramUV produces.
            Return Math.Abs(lhs.U - rhs.U) < 0.2 / 255 And Math.Abs(lhs.V - rhs.V) < 0.2 / 255
        End Operator

        Public Shared Operator <>(ByVal lhs As UV, ByVal rhs As UV) As Boolean
            Return Not lhs = rhs
        End Operator
    End Structure

    Structure Triangle
        Public Vert1, Vert2, Vert3 As UInt32
        Public UV1, UV2, UV3 As UV
        Public PolyType, PolyColor, TextureNum As Byte
    End Structure

    Structure Wedge
        Public Vert As UInt32
        Public UV As UV
    End Structure
End Module
