''' <summary>
''' Opens each of the application's other windows on small files or in-memory assets from TestData
''' and checks what their lists, labels and pickers show. Every check runs inside WithForm, which
''' waits for the modal window, runs the checks and closes it. A test that expects no window asserts
''' that WithForm throws xUnit's TrueException, raised when nothing appeared. Several tests change a
''' picker or numeric control midway to confirm that the window rebuilds its lists from the new
''' selection.
''' </summary>
Public Class ScreenTests
    Private Shared Function Texts(ByVal item As ListViewItem) As String()
        ' The item's own text comes first, since SubItems starts with it.
        Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()
    End Function

    Private Shared Function Anim() As CHSAnimation
        ' ROOT moves to (1, 2, 3) and (4, 5, 6) with an identity matrix; ARM stays put but carries
        ' the quarter turn.
        Dim chs As New PylAsset With {.Name = "A.CHS", .Data = Animation(3, Tuple.Create("ROOT", New Single() {0, 0, 0, 1, 2, 3, 4, 5, 6}, False),
                                                                          Tuple.Create("ARM", New Single() {0, 0, 0, 0, 0, 0, 0, 0, 0}, True))}
        Return chs.ToCHSAnimation()
    End Function

    <Fact>
    Sub MapAnalyzerListsTheLevel()
        Dim file As String = Path.Combine(TempDir(), "LEVEL.DAT")
        ' The last surface (record at 84 + 4 * 10 + 63) holds the largest iC and other-surface index.
        Dim level As Byte() = MapFileTests.SmallLevel()
        ' The 84-byte header and four 10-byte vertices put the first 63-byte surface at 124 and
        ' the second at 187. Inside a surface, SpecialBehavior, three bytes, the two size bytes,
        ' two floats and six texture Shorts take bytes 0 to 26, SpecialBehavior2 takes 27 and 28,
        ' and 29 and 31 start the two UShorts after it.
        level(187 + 29) = 5 : level(187 + 31) = 6
        IO.File.WriteAllBytes(file, level)
        Dim analyzer As New MapAnalyzer
        WithForm(Of MapAnalyzer)(Sub() analyzer.OpenFor(file),
            Sub(f)
                Assert.Equal(2, f.lvSurfaces.Items.Count)
                Assert.Equal({"32", "128", "64"}, Texts(f.lvSurfaces.Items(1)).Take(3))
                Assert.Equal({"3", "3", "0"}, Texts(f.lvPolygons.Items(1)))
                Assert.Equal({New Vector(0, 1, 0).ToString(), "2"}, Texts(f.lvPlanes.Items(0)))
                Assert.Equal({"0", "0", "0", "0", "2", "2"}, Texts(f.lvCells.Items(0)))
                Assert.Contains("   NumSurfaces: 2" & vbCrLf & "  min_numVerts: 3" & vbCrLf & "  max_numVerts: 3" & vbCrLf & "max_iVertIndices: 3", f.labSanityCheck.Text)
                Assert.Contains("         max_e: 3" & vbCrLf & "          NumA: 4", f.labSanityCheck.Text)
                Assert.StartsWith("        max_iC: 5" & vbCrLf & "          NumC: 2" & vbCrLf & "max_iOtherSurf: 6" & vbCrLf, f.labSanityCheck.Text)
                ' Cell (0, 0, 0), shown first, lists both polygons' vertices, a blank row after each;
                ' (1, 0, 0) is empty.
                Assert.Equal({"0", "100", "100", " ", "0", "100", "0", " "}, f.lvCellVerts.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                f.nuCellX.Value = 1
                Assert.Equal(0, f.lvCellVerts.Items.Count)
            End Sub)
    End Sub

    <Fact>
    Sub AnimationNumbersShowEachFrame()
        Dim view As New CHSNumbersView
        WithForm(Of CHSNumbersView)(Sub() view.OpenFor(Anim()),
            Sub(f)
                Assert.Equal({"ROOT", "ARM"}, f.cmbBone.Items.Cast(Of String))
                Assert.Equal(3, f.lvNumbers.Items.Count)
                ' Frame 2: the frame number, ROOT's translation 4, 5, 6, then the matrix's first
                ' row, where 16384 shows as 1.
                Assert.Equal({"2", "4", "5", "6", "1", "0", "0"}, Texts(f.lvNumbers.Items(2)).Take(7))
                f.cmbBone.SelectedIndex = 1
                ' ARM's first matrix row is 0, 0, -16384 in the file, so the fifth to seventh
                ' columns read 0, 0, -1.
                Assert.Equal({"0", "0", "-1"}, Texts(f.lvNumbers.Items(0)).Skip(4).Take(3))
            End Sub)
    End Sub

    <Fact>
    Sub FlatMeshViewerListsBonesAndTextures()
        Dim b0 As New TestBone With {.Name = "BODY"}
        b0.Verts.Add(New Vector(0, 0, 0))
        b0.Textures.AddRange({"SKIN", ""})
        Dim b1 As New TestBone With {.Name = "HEAD"}
        b1.Textures.Add("FACE")
        Dim chm As New PylAsset With {.Name = "A.CHM", .Data = Mesh(b0, b1)}
        Dim view As New CHMViewer
        WithForm(Of CHMViewer)(Sub() view.OpenFor(chm.ToCHMMesh()),
            Sub(f)
                Assert.Equal({"BODY", "HEAD"}, f.cmbBone.Items.Cast(Of String))
                ' An empty texture name is still listed, as a pair of quotes, and every line ends
                ' in a newline.
                Assert.Equal("Textures:" & vbNewLine & """SKIN""" & vbNewLine & """""" & vbNewLine, f.labTextures.Text)
                f.cmbBone.SelectedIndex = 1
                Assert.Equal("Textures:" & vbNewLine & """FACE""" & vbNewLine, f.labTextures.Text)
            End Sub)
    End Sub

    <Fact>
    Sub AssetListOpensTheAnimationAndMeshViewers()
        Dim file As String = Path.Combine(TempDir(), "ARCH.DAT")
        Dim chs As New PylAsset With {.Name = "A.CHS", .Data = Animation(3, Tuple.Create("ROOT", New Single() {0, 0, 0, 1, 2, 3, 4, 5, 6}, False))}
        Dim bone As New TestBone With {.Name = "ROOT"}
        bone.Verts.Add(New Vector(0, 0, 0))
        ' Only A.CHM has an A.CHS and A.CHT under its own base name; LONE.CHM has none.
        WriteColl(file, Asset("NOTE.TXT", {1}), Asset("A.CHS", chs.Data), Asset("A.CHM", Mesh(bone)),
                  Asset("A.CHT", TextureSet(Asset("T0", Pixels16(1, 1, 0)))), Asset("LONE.CHM", Mesh(bone)))
        Dim reader As New CollReader
        WithForm(Of CollReader)(Sub() reader.OpenFor(file),
            Sub(r)
                Assert.Equal({"A.CHS"}, r.cmbViewAnimation.Items.Cast(Of String))
                ' Row 1 is A.CHS; its frame slider tops out at 2 for three frames.
                WithForm(Of CHSViewer)(Sub() r.lvAssets.Items(1).Selected = True,
                    Sub(f) Assert.Equal(2, f.trbFrame.Maximum))
                ' A mesh with its .CHS and .CHT beside it opens in the 3D view; one without them
                ' gives a message, and WithForm, finding no viewer, fails.
                WithForm(Of MeshView3D)(Sub() r.lvAssets.Items(2).Selected = True, Sub(f) Assert.Equal("A - Pył Reader", f.Text))
                Dim before As Integer = Answered
                ' The message is answered and open returns without any 3D view, so done stays
                ' False and WithForm's final Assert.True throws.
                Assert.Throws(Of Sdk.TrueException)(Sub() WithForm(Of MeshView3D)(Sub() r.lvAssets.Items(4).Selected = True, Sub(f) Return))
                ' Answered is shared by all tests, so only a change is checked, not a fixed count.
                Assert.NotEqual(before, Answered)
                ' The custom combination opens only with all three pickers set.
                r.cmbViewMesh.SelectedItem = "LONE.CHM"
                r.cmbViewAnimation.SelectedIndex = 0
                Assert.Throws(Of Sdk.TrueException)(Sub() WithForm(Of MeshView3D)(Sub() r.btnView.PerformClick(), Sub(f) Return))
                r.cmbViewTextureSet.SelectedIndex = 0
                ' The title joins the mesh's and the animation's base names.
                WithForm(Of MeshView3D)(Sub() r.btnView.PerformClick(), Sub(f) Assert.Equal("LONE_A - Pył Reader", f.Text))
            End Sub)
    End Sub

    <Fact>
    Sub StartOpensTheViewerForTheFile()
        Dim dir As String = TempDir()
        Dim ent As String = Path.Combine(dir, "LEVEL.ENT"), level As String = Path.Combine(dir, "LEVEL.DAT"), archive As String = Path.Combine(dir, "ARCH.DAT")
        IO.File.WriteAllText(ent, EntityText("LevelManager", 2, 5, "1.00 2.00 3.00", "M") & "-1")
        IO.File.WriteAllBytes(level, MapFileTests.SmallLevel())
        WriteColl(Path.Combine(dir, "MAP.GFX"), Asset("0.16", Pixels16(1, 1, 0)), Asset("0.32", Pixels16(1, 1, 0)))
        WriteColl(archive, Asset("NOTE.TXT", {1}))
        Dim start As New MainForm
        ' LEVEL.DAT and ARCH.DAT share an extension, yet OpenFile sends one to the map view and
        ' the other to the archive reader.
        WithForm(Of EntitiesView)(Sub() start.OpenFile(ent), Sub(f) Assert.Equal(1, f.lvEntities.Items.Count))
        WithForm(Of MapView3D)(Sub() start.OpenFile(level), Sub(f) Assert.Equal(level & " - Pył Reader", f.Text))
        WithForm(Of CollReader)(Sub() start.OpenFile(archive), Sub(f) Assert.Equal(1, f.lvAssets.Items.Count))
    End Sub
End Class
