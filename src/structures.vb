''' <summary>
''' Plain containers that the asset decoders fill: texture sets, meshes split into bones with
''' vertices, texture names and polygons, and animations whose bones hold frames with positions and
''' 3x3 matrices.
''' </summary>
Class CHTTexture
    Public Name As String
    Public Offset As Integer
    Public Bitmap As Bitmap
End Class

Class CHMMesh
    Public Bones As New List(Of CHMBone)
End Class

Class CHMBone
    Public Name As String
    Public Offset As Integer
    Public Vertices As New List(Of CHMVertex)
    Public Textures As New List(Of String)
    Public Polys As New List(Of CHMPoly)
End Class

Class CHSAnimation
    Public Bones As New List(Of CHSBone)
End Class

Class CHSBone
    Public Name As String
    Public Frames As New List(Of CHSFrame)
End Class

Structure Matrix3x3
    Public XfromX, YfromX, ZfromX As Single
    Public XfromY, YfromY, ZfromY As Single
    Public XfromZ, YfromZ, ZfromZ As Single

    ''' <summary>
    ''' Each output component sums the inputs weighted by the matching
    ''' "&lt;output&gt;from&lt;input&gt;" entries. With only XfromY = 1, (1, 2, 3) becomes (2, 0,
    ''' 0).
    ''' </summary>
    Function ApplyTo(ByVal v As Vector) As Vector
        Return New Vector( _
            v.X * XfromX + v.Y * XfromY + v.Z * XfromZ, _
            v.X * YfromX + v.Y * YfromY + v.Z * YfromZ, _
            v.X * ZfromX + v.Y * ZfromY + v.Z * ZfromZ)
    End Function

End Structure
