''' <summary>
''' Runs the 3D mesh view through OpenMesh, which builds a two-bone mesh, a two-frame animation and
''' two textures in memory and opens the view on them under the name HERO. Each test works the form
''' only through its controls and export dialogs, then reads the written files once WithForm has
''' closed it. Expected numbers are traced by hand through the fixture: bones come out in the
''' animation's order (B0, B1, GONE) rather than the mesh's, each frame's turn and move are applied,
''' and X is negated.
''' </summary>
Public Class MeshTests
    ' Mesh bones B1 then B0; the animation names B0, B1 and GONE, which the mesh lacks, and has two
    ' frames. B1 turns a quarter about Y: (x, y, z) goes to (z, y, -x), then moves by (0, 5, 0) and
    ' (0, 5, 1).
    Private Shared Sub OpenMesh(ByVal work As Action(Of MeshView3D))
        Dim b0 As New TestBone With {.Name = "B0"}
        b0.Verts.AddRange({New Vector(0, 0, 0), New Vector(1, 0, 0), New Vector(0, 1, 0)})
        b0.Textures.Add("T0")
        ' U 0, 1024, 0 and V 0, 256, 512 appear in the OBJ as vt 0 1, 1 0.5 and 0 0, which fits U
        ' over 256 times T0's width of 4 and one minus V over 256 times its height of 2.
        b0.Polys.Add(New Single() {0, 1, 2, 0, 0, 1024, 0, 0, 256, 512})
        Dim b1 As New TestBone With {.Name = "B1"}
        b1.Verts.AddRange({New Vector(2, 3, 4), New Vector(0, 0, 1), New Vector(1, 1, 1)})
        ' Slot 0 has an empty name, so the polygon below that uses it has no face in either export
        ' and no PNG, though it still gets three vt lines in the OBJ.
        b1.Textures.AddRange({"", "T1"})
        b1.Polys.Add(New Single() {0, 1, 2, 0, 0, 0, 0, 0, 0, 0})
        ' Vertices 2, 1, 0 plus B0's three give 5, 4, 3, which the exports reverse, so they read
        ' back as 3, 4, 5 in the Unreal file and as f 4/9/ 5/8/ 6/7/ in the OBJ.
        b1.Polys.Add(New Single() {2, 1, 0, 1, 0, 512, 256, 0, 0, 512})
        Dim chm As New PylAsset With {.Name = "A.CHM", .Data = Mesh(b1, b0)}
        Dim chs As New PylAsset With {.Name = "A.CHS", .Data = Animation(2, Tuple.Create("B0", New Single() {0, 0, 0, 10, 0, 0}, False),
                                                                           Tuple.Create("B1", New Single() {0, 5, 0, 0, 5, 1}, True),
                                                                           Tuple.Create("GONE", New Single() {0, 0, 0, 0, 0, 0}, False))}
        Dim textures As New List(Of CHTTexture) From {
            New CHTTexture With {.Name = "T0", .Bitmap = New Bitmap(4, 2)},
            New CHTTexture With {.Name = "T1", .Bitmap = New Bitmap(2, 2)}}
        textures(1).Bitmap.SetPixel(1, 0, Color.Blue)
        WithForm(Of MeshView3D)(Sub() MeshView3D.OpenFor("HERO", chm.ToCHMMesh(), chs.ToCHSAnimation(), textures), work)
    End Sub

    <Fact>
    Sub DragAcrossTheEdgeTurnsByTheRealMotion()
        OpenMesh(Sub(v)
                     Dim gl As MeshGLViewControl = DirectCast(Member(v, "myGLView"), MeshGLViewControl)
                     DragAcrossRightEdge(gl, Function() gl.CameraRotationH)
                 End Sub)
    End Sub

    <Fact>
    Sub ExportUnreal3dWritesDataAndAnimationFiles()
        Dim dir As String = TempDir()
        OpenMesh(Sub(v)
                     v.ExportUnrealDlg.SelectedPath = dir
                     v.btnExportUnreal3d.PerformClick()
                 End Sub)

        Using d As New BinaryReader(IO.File.OpenRead(Path.Combine(dir, "HERO_d.3d")))
            ' Two triangles (B1's untextured one is left out), six vertices.
            Assert.Equal(2, d.ReadUInt16())
            Assert.Equal(6, d.ReadUInt16())
            ' The skip covers the 44 header bytes left after the two counts and B0's 16-byte
            ' triangle.
            d.ReadBytes(44 + 16)
            ' B1's triangle: its vertices counted on from B0's three, written 3, 2, 1; texture T1.
            Assert.Equal({3, 4, 5}, {d.ReadUInt16(), d.ReadUInt16(), d.ReadUInt16()}.Select(Function(n) CInt(n)))
            d.ReadBytes(2 + 6)
            Assert.Equal(1, d.ReadByte())
        End Using
        Dim a As Byte() = IO.File.ReadAllBytes(Path.Combine(dir, "HERO_a.3d"))
        Assert.Equal(2, BitConverter.ToUInt16(a, 0))
        Assert.Equal(24, BitConverter.ToUInt16(a, 2))
        Assert.Equal(2 * 6 * 4, a.Length - 4)
        ' Frame 1, vertex 3 (B1's (2, 3, 4)): turned to (4, 3, -2), moved to (4, 8, -1), X negated.
        Dim packed As UInteger = BitConverter.ToUInt32(a, 4 + 4 * 6 + 4 * 3)
        ' Each vertex is one 32-bit word: X in the low 11 bits and Z in the next 11, both in
        ' eighths, and Y in the top 10 bits, in quarters.
        Dim x As Single = (packed And &H7FFUI) / 8.0F, z As Single = ((packed >> 11) And &H7FFUI) / 8.0F, y As Single = (packed >> 22) / 4.0F
        ' Negative values wrap within their field: X of -4 is -32 eighths, stored as 2048 - 32 =
        ' 2016, which reads as 252; Z of -1 gives 2040 / 8 = 255; Y of 8 is 32 quarters.
        Assert.Equal({256 - 4, 8, 256 - 1}, {x, y, z})
        Using png As New Bitmap(Path.Combine(dir, "T1.png"))
            Assert.Equal(Color.Blue.ToArgb(), png.GetPixel(1, 0).ToArgb())
        End Using
    End Sub

    <Fact>
    Sub ExportEntireMeshAndCurrentFrameWriteTheFramesAndTheTextures()
        Dim dir As String = TempDir()
        OpenMesh(Sub(v)
                     v.ExportEntirelyDlg.SelectedPath = dir
                     v.btnExportEntireMesh.PerformClick()
                     v.trbFrame.Value = 1
                     v.ExportOBJDlg.InitialDirectory = dir
                     v.btnExportCurrentFrame.PerformClick()
                 End Sub)

        Dim folder As String = Path.Combine(dir, "HERO")
        ' The empty texture name in B1 produces no PNG, so only T0 and T1 sit beside the two
        ' per-frame OBJ files.
        Assert.Equal({"HERO_0.OBJ", "HERO_1.OBJ", "T0.png", "T1.png"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
        Dim obj As String() = IO.File.ReadAllLines(Path.Combine(folder, "HERO_1.OBJ"))
        ' B1's other vertices trace the same way: (0, 0, 1) turns to (1, 0, 0), moves to (1, 5, 1)
        ' and becomes (-1, 5, 1); (1, 1, 1) becomes (1, 1, -1), then (1, 6, 0), then (-1, 6, 0).
        Assert.Equal({"o B0",
                      "v -10.000000 0.000000 0.000000", "v -11.000000 0.000000 0.000000", "v -10.000000 1.000000 0.000000",
                      "vt 0.000000 1.000000", "vt 1.000000 0.500000", "vt 0.000000 0.000000",
                      "g Group0", "usemtl T0", "f 3/3/ 2/2/ 1/1/",
                      "o B1",
                      "v -4.000000 8.000000 -1.000000", "v -1.000000 5.000000 1.000000", "v -1.000000 6.000000 0.000000",
                      "vt 0.000000 1.000000", "vt 0.000000 1.000000", "vt 0.000000 1.000000",
                      "vt 0.000000 1.000000", "vt 1.000000 1.000000", "vt 0.500000 0.000000",
                      "g Group1", "usemtl T1", "f 4/9/ 5/8/ 6/7/",
                      "o GONE"}, obj)
        ' Export current frame: one OBJ at the name the dialog offers, the same as frame 1 above.
        Assert.Equal(obj, IO.File.ReadAllLines(Path.Combine(dir, "HERO_1.obj")))
    End Sub
End Class
