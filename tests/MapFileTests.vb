Public Class MapFileTests
    Friend Shared Function SmallLevel() As Byte()
        Return Level(New Short() {0, 0, 0, 100, 0, 0, 100, 0, -100, 0, 0, -100},
                     {New TestSurface With {.Texture = 16}, New TestSurface With {.Texture = 32, .TextureWidth = 128}},
                     {New Integer() {1, 0, 1, 2}, New Integer() {0, 0, 2, 3}})
    End Function

    <Fact>
    Sub LevelFileLoadsAndSavesTheSameBytes()
        Dim dir As String = TempDir()
        Dim file As String = Path.Combine(dir, "LEVEL.DAT")
        IO.File.WriteAllBytes(file, SmallLevel())
        Dim map As New Map.MapFile(file)
        Assert.Equal(4, map.Verts.Length)
        Assert.Equal(New Vector(100, 0, -100), map.Verts(2).Position)
        Assert.Equal(128, map.Surfaces(1).TextureWidth)
        Assert.Equal(New Vector(1, 0, 0), map.Surfaces(1).TextureU)
        Assert.Equal({1}, map.Surfaces(0).iPolygons)
        Assert.Equal(3, map.Polygons(1).iVertIndices)
        Assert.Equal({0, 1, 2, 0, 2, 3}, map.VertIndices.Select(Function(i) CInt(i)))
        Assert.Equal(&H30201, map.ArrayL(0))
        Assert.Equal(2, map.Cells(0).iLastPolyExcl)

        map.Save(Path.Combine(dir, "SAVED.DAT"))
        Dim saved As Byte() = IO.File.ReadAllBytes(Path.Combine(dir, "SAVED.DAT"))
        Assert.Equal(IO.File.ReadAllBytes(file), saved)
        Assert.Equal(4, New Map.MapFile(Path.Combine(dir, "SAVED.DAT")).Verts.Length)
    End Sub

    <Fact>
    Sub BrokenLevelFilesAreRefused()
        Dim file As String = Path.Combine(TempDir(), "LEVEL.DAT")
        Dim good As Byte() = SmallLevel()
        Dim broken = Sub(change As Func(Of Byte(), Byte()))
                         IO.File.WriteAllBytes(file, change(CType(good.Clone(), Byte())))
                         Assert.Throws(Of InvalidDataException)(Function() New Map.MapFile(file))
                     End Sub
        broken(Function(b)
                   b(0) = 78
                   Return b
               End Function)
        ' A negative vertex count.
        broken(Function(b)
                   BitConverter.GetBytes(-1).CopyTo(b, 4)
                   Return b
               End Function)
        broken(Function(b) b.Take(b.Length - 1).ToArray())
        broken(Function(b) b.Concat({0}).ToArray())
        ' A polygon naming a surface that is not there.
        broken(Function(b)
                   b(84 + 4 * 10 + 2 * 63 + 2 + 4) = 2
                   Return b
               End Function)
    End Sub
End Class
