Public Class EntityTests
    Private Shared Function WriteEnt() As String
        Dim file As String = Path.Combine(TempDir(), "LEVEL.ENT")
        IO.File.WriteAllText(file,
            BulbText("1.00 2.00 3.00", LightState("255 128 0", "500.00")) &
            EntityText("Door", 8, 4, "-300.00 0.00 -900.00", "GATE") & MeshText("DOOR.CHM") &
            ZoneText("killzone", "-200.00 200.00 0.00 100.00 -1200.00 -800.00") & vbLf &
            EntityText("LevelManager", 2, 5, "10.00 20.00 30.00", "MANAGER1") & "extra line" & vbLf & "-1")
        Return file
    End Function

    <Fact>
    Sub EntityFileLoadsSavesAndLoadsAgain()
        Dim file As String = WriteEnt()
        Dim ents As New Entities(file)
        Assert.Equal({GetType(Bulb), GetType(EntityWithMesh), GetType(Zone), GetType(Entity)}, ents.Items.Select(Function(e) e.GetType()))

        Dim bulb As Bulb = DirectCast(ents.Items(0), Bulb)
        Assert.Equal("Bulb", bulb.TypeName)
        Assert.Equal(Entity.EType.Bulb, bulb.Type)
        Assert.Equal("BULB.CHM", bulb.CHMName)
        Assert.Equal(1.5F, bulb.Unknown21b)
        Assert.Equal({"X"}, bulb.List3)
        Assert.Equal(Color.FromArgb(255, 128, 0), bulb.LightStates.Single().Color)
        Assert.Equal(500.0F, bulb.LightStates(0).MaybeMaxRadius)
        Assert.Equal("FLARE", bulb.LensFlareTexture)
        Assert.Equal(20, bulb.Unknown20)

        Assert.Equal("DOOR.CHM", DirectCast(ents.Items(1), EntityWithMesh).CHMName)
        Dim box As Zone.Bound = DirectCast(ents.Items(2), Zone).Bounds.Single()
        Assert.Equal("box", box.Name)
        Assert.Equal(New Vector(-200, 0, -1200), box.Min)
        Assert.Equal(New Vector(200, 100, -800), box.Max)

        Dim plain As Entity = ents.Items(3)
        Assert.Equal(5, plain.Tag)
        Assert.Equal(New Vector(10, 20, 30), plain.Location)
        Assert.Equal("MANAGER1", plain.LongName2)
        Assert.Equal(2, plain.Unknown7.Single().B)
        Assert.Equal(5, plain.List1.Single().C)
        Assert.Equal(8, plain.List2.Single().C)
        Assert.Equal(9, plain.Unknown8)
        Assert.Equal({4, 7}, plain.Unknown8b)
        Assert.Equal({"extra line"}, plain.OtherProps)

        Dim saved As String = file & ".saved"
        ents.Save(saved)
        Dim again As New Entities(saved)
        Assert.Equal(ents.Items.Select(Function(e) e.ToString()), again.Items.Select(Function(e) e.ToString()))
        Assert.EndsWith("-1", IO.File.ReadAllText(saved))
        ' A list of no entities is saved as the end mark alone, and loads again.
        Call New Entities().Save(saved)
        Assert.Empty(New Entities(saved).Items)
    End Sub

    <Fact>
    Sub RecordHeaderRules()
        ' A CRLF header picks the class as an LF one does.
        Dim crlf As String = ZoneText("z", "0.00 1.00 0.00 1.00 0.00 1.00").Replace(vbLf, vbCrLf)
        Assert.IsType(Of Zone)(Entity.FromString(crlf))
        Dim text As String = EntityText("LevelManager", 2, 5, "1.00 2.00 3.00", "M")
        Assert.Throws(Of InvalidDataException)(Function() Entity.FromString(text.Replace("; LevelManager", "; Dragon")))
        Assert.Throws(Of InvalidDataException)(Function() Entity.FromString(text.Substring(2)))
        ' The type number must be repeated on the next line, and a second record is refused.
        Assert.Throws(Of InvalidDataException)(Function() Entity.FromString(text.Replace("2 5 0", "3 5 0")))
        Assert.Throws(Of InvalidDataException)(Function() Entity.FromString(text & text))
        ' Bulb reserved fields must be zero.
        Dim bulb As String = BulbText("0.00 0.00 0.00", LightState("1 2 3", "4.00"))
        Dim i As Integer = bulb.IndexOf(vbLf & vbLf & "0" & vbLf) + 2
        Assert.Throws(Of InvalidDataException)(Function() Entity.FromString(bulb.Substring(0, i) & "1" & bulb.Substring(i + 1)))
        ' The last record of a file must carry the -1 end mark.
        Dim file As String = Path.Combine(TempDir(), "LEVEL.ENT")
        IO.File.WriteAllText(file, text)
        Assert.Throws(Of InvalidDataException)(Function() New Entities(file))
    End Sub

    <Fact>
    Sub EntityListShowsRowsAndDetails()
        Dim file As String = WriteEnt()
        Dim view As New EntitiesView
        WithForm(Of EntitiesView)(Sub() view.OpenFor(file),
            Sub(v)
                Assert.Equal(4, v.lvEntities.Items.Count)
                Dim row = v.lvEntities.Items(3)
                Assert.Equal({"LevelManager", "2", "5", New Vector(10, 20, 30).ToString(), "LEVELMANAGER", "MANAGER1", "1", "1"},
                             row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
                Assert.Equal("Zone", v.lvEntities.Items(2).Text)
                row.Selected = True
                Assert.Contains("List1:" & vbNewLine & "3 4 5" & vbNewLine, v.tbDetails.Text)
                Assert.Contains("List2 (assets?):" & vbNewLine & "6 7 8" & vbNewLine, v.tbDetails.Text)
                Assert.EndsWith("Other:" & vbNewLine & "extra line" & vbNewLine, v.tbDetails.Text)
                row.Selected = False
                Assert.Equal("", v.tbDetails.Text)
            End Sub)
    End Sub
End Class
