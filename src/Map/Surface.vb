' Holds one map surface record: pan and clamp values, texture indices, an origin and two texture
' axis vectors, plus the indices of the polygons that use it. The read-only properties classify
' the surface by testing bit masks in SpecialBehavior and SpecialBehavior2.
Namespace Map
Class Surface
    Public SpecialBehavior As UInt16
    Public PanU, PanV As SByte
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public Unknown1 As Byte
    Public TextureWidth, TextureHeight As Byte
    Public UClamp, VClamp As Single
    Public Texture, BrokenTexture, AlphaTexture As Short
    Public BrokenAlphaTexture As Short
    Public EmissiveTexture, AltEmissiveTexture As Short
    Public SpecialBehavior2 As UInt16
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public iC As UInt16
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public iSomeSurf As UInt16
    Public Origin As Vector

    Public TextureV, TextureU As Vector

    ''' <summary>
    ''' Filled by the MapFile constructor from each polygon's iSurf; not part of the file layout.
    ''' </summary>
    Public iPolygons As New List(Of Int32)

    Public ReadOnly Property IsSkybox() As Boolean
        Get
            Return (SpecialBehavior And 16) = 16
        End Get
    End Property

    Public ReadOnly Property IsLadder() As Boolean
        Get
            ' True only when all three bits of 1792 (0x700) are set.
            Return (SpecialBehavior And 1792) = 1792
        End Get
    End Property

    Public ReadOnly Property IsBreakable() As Boolean
        Get
            ' Exact comparison, so any extra bit in SpecialBehavior2 makes this false.
            Return SpecialBehavior2 = 257
        End Get
    End Property

    Public ReadOnly Property IsBreakableWithMine() As Boolean
        Get
            Return SpecialBehavior2 = 257 And (SpecialBehavior And 2816) = 2816
        End Get
    End Property

    Public ReadOnly Property IsBreakableLight() As Boolean
        Get
            Return (SpecialBehavior And 3108) = 3108
        End Get
    End Property

    Public ReadOnly Property IsTransparent() As Boolean
        Get
            ' Any AlphaTexture other than -1 counts as transparent.
            Return AlphaTexture <> -1
        End Get
    End Property

    Public Sub New()

    End Sub
End Class
End Namespace
