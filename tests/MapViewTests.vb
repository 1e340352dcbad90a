Public Class MapViewTests
    ' Two floor halves seen from the player start: surface 0 (texture width 32) at world X < 0,
    ' surface 1 (texture width 64) at X > 0. Behind the camera: 41 more textures, a ladder leaning
    ' 64 units along Z and a breakable wall. Texture assets are named flags.index.
    Private Shared Function WriteLevel() As String
        Dim dir As String = Path.Combine(TempDir(), "LEVEL1")
        Directory.CreateDirectory(dir)
        Dim verts As New List(Of Short)({-1000, 0, -2000, 0, 0, -2000, 1000, 0, -2000, -1000, 0, 0, 0, 0, 0, 1000, 0, 0})
        Dim surfaces As New List(Of TestSurface) From {
            New TestSurface With {.Texture = 16, .TextureWidth = 32},
            New TestSurface With {.Texture = 16, .AlphaTexture = 32}}
        Dim polys As New List(Of Integer()) From {New Integer() {0, 0, 1, 4, 3}, New Integer() {1, 1, 2, 5, 4}}
        Dim textures As New List(Of Tuple(Of String, Byte())) From {
            Asset("0.16", Pixels16(1, 1, RGB555(255, 0, 0))), Asset("0.32", Pixels16(1, 1, RGB555(0, 128, 0)))}
        Dim addQuad = Sub(x As Integer, y As Integer, z As Integer, surf As TestSurface)
                          Dim first As Integer = verts.Count \ 3
                          verts.AddRange(New Short() {x, y, z, x + 10, y, z, x + 10, y + 30, z, x, y + 30, z})
                          surfaces.Add(surf)
                          polys.Add({surfaces.Count - 1, first, first + 1, first + 2, first + 3})
                      End Sub
        For k = 3 To 41
            textures.Add(Asset("0." & (16 * k), Pixels16(1, 1, 0)))
            addQuad(20 * k, 0, 5000, New TestSurface With {.Texture = 16 * k})
        Next
        addQuad(0, 0, 6000, New TestSurface With {.Texture = 48, .SpecialBehavior = 1792})
        verts(verts.Count - 4) = 6064 : verts(verts.Count - 1) = 6064
        addQuad(100, 20, 6000, New TestSurface With {.Texture = 16, .AlphaTexture = 32, .BrokenTexture = 48, .BrokenAlphaTexture = 32, .SpecialBehavior2 = 257})
        IO.File.WriteAllBytes(Path.Combine(dir, "LEVEL.DAT"), Level(verts.ToArray(), surfaces.ToArray(), polys.ToArray()))
        WriteColl(Path.Combine(dir, "MAP.GFX"), textures.ToArray())
        IO.File.WriteAllText(Path.Combine(dir, "LEVEL.ENT"),
            EntityText("Sope", 0, 1, "0.00 200.00 0.00", "PLAYER") & MeshText("SOPE.CHM") &
            BulbText("100.00 50.00 -500.00", LightState("255 128 0", "500.00")) &
            BulbText("0.00 10.00 20.00", LightState("255 0 0", "250.00"), LightState("0 0 255", "100.00")) & vbLf &
            ZoneText("killzone", "-200.00 200.00 0.00 100.00 -1200.00 -800.00") & vbLf &
            EntityText("Door", 8, 4, "-300.00 0.00 -900.00", "GATE") & MeshText("DOOR.CHM") & "-1")
        Return Path.Combine(dir, "LEVEL.DAT")
    End Function

    ''' <summary>A left click at p in the GL view, as the form's mouse handlers take it.</summary>
    Private Shared Sub Click(ByVal view As MapView3D, ByVal p As Point)
        Dim gl As Control = DirectCast(Member(view, "myGLView"), Control)
        Cursor.Position = gl.PointToScreen(p)
        Application.DoEvents()
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)
        Member(gl, "OnMouseDown", e)
        Member(gl, "OnMouseUp", e)
    End Sub

    <Fact>
    Sub ClickedSurfaceShowsTheSurfaceUnderThePoint()
        Dim file As String = WriteLevel()
        Dim view As New MapView3D
        WithForm(Of MapView3D)(Sub() view.OpenFor(file),
            Sub(v)
                Dim gl As MapGLViewControl = DirectCast(Member(v, "myGLView"), MapGLViewControl)
                Dim leftHalf As New Point(gl.Width \ 4, gl.Height * 7 \ 8), rightHalf As New Point(gl.Width * 3 \ 4, gl.Height * 7 \ 8)
                ' X is mirrored on screen: world X < 0 (surface 0) is on the right.
                Click(v, rightHalf)
                Assert.Contains("TextureWidth: 32" & Environment.NewLine, v.tbClickedSurface.Text)
                Assert.Contains("AlphaTexture: -1" & Environment.NewLine, v.tbClickedSurface.Text)
                Click(v, leftHalf)
                Assert.Contains("TextureWidth: 64" & Environment.NewLine, v.tbClickedSurface.Text)
                Assert.Contains("AlphaTexture: 32" & Environment.NewLine, v.tbClickedSurface.Text)
                ' The sky above the floor has no surface.
                Assert.Equal(-1, gl.GetSurfaceAtPoint(New Point(gl.Width \ 2, 5)))
                Click(v, New Point(gl.Width \ 2, 5))
                Assert.Equal("", v.tbClickedSurface.Text)
            End Sub)
    End Sub
    <Fact>
    Sub DragAcrossTheEdgeTurnsByTheRealMotion()
        Dim file As String = WriteLevel()
        Dim view As New MapView3D
        WithForm(Of MapView3D)(Sub() view.OpenFor(file),
            Sub(v)
                Dim gl As MapGLViewControl = DirectCast(Member(v, "myGLView"), MapGLViewControl)
                DragAcrossRightEdge(gl, Function() gl.CameraRotationH)
            End Sub)
    End Sub

    <Fact>
    Sub ExportMapWritesObjPartsTexturesAndT3D()
        Dim file As String = WriteLevel()
        Dim outDir As String = TempDir()
        Dim view As New MapView3D
        view.ExportDlg.SelectedPath = outDir
        WithForm(Of MapView3D)(Sub() view.OpenFor(file), Sub(v) v.btnExport.PerformClick())

        Dim dir As String = Path.Combine(outDir, "LEVEL1")
        ' 41 materials in the floor and the quads: a new part after 40 groups, each with all vertices.
        Dim part0 As String() = IO.File.ReadAllLines(Path.Combine(dir, "MAP_part0.OBJ"))
        Dim part1 As String() = IO.File.ReadAllLines(Path.Combine(dir, "MAP_part1.OBJ"))
        Assert.Equal(40, part0.Count(Function(l) l.StartsWith("usemtl ")))
        Assert.Equal({"g Group0", "usemtl 656"}, part1.Where(Function(l) l.StartsWith("g ") Or l.StartsWith("usemtl ")))
        Assert.Contains("usemtl Alpha_16_32", part0)
        Assert.Equal("v -1000 0 2000", part1(0))
        Assert.Equal(part0.Count(Function(l) l.StartsWith("v ")), part1.Count(Function(l) l.StartsWith("v ")))
        Assert.False(IO.File.Exists(Path.Combine(dir, "MAP_part2.OBJ")))

        ' The breakable wall (surface 42) alone, around its average point (105, 35, 6000).
        Dim wall As String() = IO.File.ReadAllLines(Path.Combine(dir, "BreakableWall42SM.obj"))
        Assert.Equal({"v -5.000000 -15.000000 0.000000", "v 5.000000 -15.000000 0.000000", "v 5.000000 15.000000 0.000000", "v -5.000000 15.000000 0.000000"},
                     wall.Where(Function(l) l.StartsWith("v ")))
        Assert.Contains("f 1/1/ 2/2/ 3/3/ 4/4/", wall)

        Assert.True(IO.File.Exists(Path.Combine(dir, "16.PNG")))
        Using alpha As New Bitmap(Path.Combine(dir, "Alpha_16_32.PNG"))
            Assert.Equal(Color.FromArgb(128, 248, 0, 0).ToArgb(), alpha.GetPixel(0, 0).ToArgb())
        End Using
        Assert.True(IO.File.Exists(Path.Combine(dir, "Alpha_48_32.PNG")))

        Dim t3d As String = IO.File.ReadAllText(Path.Combine(dir, "MAP.T3D")).Replace(vbCrLf, vbLf)
        Assert.StartsWith("Begin Map" & vbLf, t3d)
        Assert.EndsWith("End Map" & vbLf, t3d)
        Assert.Contains("Mesh=StaticMesh'MAP_part1'", t3d)
        Assert.Contains("Class=PlayerStart Name=PlayerStart0" & vbLf & vbTab & vbTab & "Location=(X=0.000000,Y=0.000000,Z=232.000000)", t3d)
        Assert.Contains("Class=Light Name=Light0" & vbLf & vbTab & vbTab & "LightBrightness=255" & vbLf & vbTab & vbTab & "LightHue=21" & vbLf & vbTab & vbTab & "LightSaturation=0" & vbLf & vbTab & vbTab & "LightRadius=20", t3d)
        Assert.Contains("bCorona=True", t3d)
        Assert.Contains("Class=LightSequence Name=LightSequence0" & vbLf & vbTab & vbTab & "LightStates(0)=(duration=1.000000,LightBrightness=255,LightHue=0,LightSaturation=0)" & vbLf &
                        vbTab & vbTab & "LightStates(1)=(duration=1.000000,LightBrightness=255,LightHue=170,LightSaturation=0)" & vbLf & vbTab & vbTab & "LightRadius=10", t3d)
        Assert.Contains("Class=DynamicZoneInfo Name=DynamicZoneInfo0" & vbLf & vbTab & vbTab & "Location=(X=0.000000,Y=1000.000000,Z=50.000000)" & vbLf &
                        vbTab & vbTab & "BoxMin=(X=-200.000000,Y=-200.000000,Z=-50.000000)" & vbLf & vbTab & vbTab & "BoxMax=(X=200.000000,Y=200.000000,Z=50.000000)" & vbLf &
                        vbTab & vbTab & "Tag=killzone" & vbLf & vbTab & vbTab & "bPainZone=True", t3d)
        Assert.Contains("Class=Mover Name=Mover0" & vbLf & vbTab & vbTab & "BasePos=(X=-300.000000,Y=900.000000,Z=0.000000)", t3d)
        Assert.Contains("Mesh=Mesh'DOOR.CHM'", t3d)
        Assert.Contains("Class=LadderVolume", t3d)
        Assert.Contains("Location=(X=5.000000,Y=-6032.000000,Z=15.000000)" & vbLf & vbTab & vbTab & "MainScale=(Scale=(X=0.125000,Y=0.250000,Z=0.117188),SheerAxis=SHEER_ZX)" & vbLf & vbTab & "End Actor", t3d)
        Assert.Contains("Class=BreakableWall Name=BreakableWall0" & vbLf & vbTab & vbTab & "Location=(X=105.000000,Y=-6000.000000,Z=35.000000)" & vbLf &
                        vbTab & vbTab & "Mesh=Mesh'BreakableWall42SM'" & vbLf & vbTab & vbTab & "Skin=Texture'Alpha_16_32'" & vbLf & vbTab & vbTab & "BrokenSkin=Texture'Alpha_48_32'", t3d)
    End Sub

    <Fact>
    Sub NearestEntityAppliesEditsAndSaves()
        Dim file As String = WriteLevel()
        Dim entFile As String = Path.Combine(Path.GetDirectoryName(file), "LEVEL.ENT")
        Dim original As String = IO.File.ReadAllText(entFile)
        Dim view As New MapView3D
        WithForm(Of MapView3D)(Sub() view.OpenFor(file),
            Sub(v)
                Dim entities As Entities = v.myEntities
                Dim doorGroup As TreeNode = v.tvEntities.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Door (1)")
                v.tvEntities.SelectedNode = doorGroup.Nodes(0)
                Assert.StartsWith("; Door" & Environment.NewLine, v.tbEntity.Text)
                Assert.True(v.btnApplyEntity.Enabled)

                v.tbEntity.Text = v.tbEntity.Text.Replace("GATE", "EXIT")
                v.btnApplyEntity.PerformClick()
                Assert.Equal("EXIT", entities.Items(4).LongName2)
                Assert.IsType(Of EntityWithMesh)(entities.Items(4))

                ' Invalid text: the entity stays and a message box tells why.
                Dim before As Entity = entities.Items(4)
                Dim answered As Integer = TestData.Answered
                v.tbEntity.Text = "; Door" & vbLf & "not a number"
                v.btnApplyEntity.PerformClick()
                Assert.Same(before, entities.Items(4))
                Assert.Equal(answered + 1, TestData.Answered)

                v.btnSaveEntities.PerformClick()
                Assert.Equal(original, IO.File.ReadAllText(entFile & ".bak"))
                Assert.Equal("EXIT", New Entities(entFile).Items(4).LongName2)
                entities.Items(4).LongName2 = "LATER"
                v.btnSaveEntities.PerformClick()
                Assert.Equal(original, IO.File.ReadAllText(entFile & ".bak"))
                Assert.Equal("LATER", New Entities(entFile).Items(4).LongName2)
            End Sub)
    End Sub
End Class
