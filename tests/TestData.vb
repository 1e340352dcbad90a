Imports System.Text

' Writers of small data files in the formats PylReader reads, and a way to work a modal form.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Builds the byte layouts all the tests feed to the application, each with BinaryWriter's
''' little-endian order, and drives modal forms. WithForm scans Application.OpenForms,
''' DragAcrossRightEdge moves the real pointer, and Answered is shared, so the assembly attribute
''' above turns off parallel test runs and no test can see another's windows.
''' </summary>
Module TestData
    Function TempDir() As String
        ' A fresh GUID per call keeps tests from sharing output folders.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "pyltest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Function Bytes(ByVal write As Action(Of BinaryWriter)) As Byte()
        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            write(w)
            ' Flushing before ToArray makes sure nothing still buffered in the writer is missed.
            w.Flush()
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' A shorter name is padded with zero bytes; a longer one makes GetBytes throw, and characters
    ''' outside ASCII become question marks.
    ''' </summary>
    Sub FixedName(ByVal w As BinaryWriter, ByVal name As String, ByVal length As Integer)
        Dim b(length - 1) As Byte
        Encoding.ASCII.GetBytes(name, 0, name.Length, b, 0)
        w.Write(b)
    End Sub

    ''' <summary>A COLL archive: header, table of names, sizes and offsets, then the data.</summary>
    Sub WriteColl(ByVal file As String, ByVal ParamArray assets As Tuple(Of String, Byte())())
        ' Data starts after the 16-byte header and one 22-byte entry per asset (14-byte name,
        ' size, offset); with five assets that is 16 + 110 = 126. Offsets are positions in the
        ' whole file.
        Dim offset As Integer = 16 + 22 * assets.Length
        IO.File.WriteAllBytes(file, Bytes(Sub(w)
                                              ' Header: the magic Int32, 0, the asset count, 0.
                                              w.Write(&H4C4C4F43) : w.Write(0) : w.Write(assets.Length) : w.Write(0)
                                              ' Each offset moves on by the previous asset's size,
                                              ' so the data loop below must write the assets in
                                              ' the same order.
                                              For Each a In assets
                                                  FixedName(w, a.Item1, 14) : w.Write(a.Item2.Length) : w.Write(offset)
                                                  offset += a.Item2.Length
                                              Next
                                              For Each a In assets
                                                  w.Write(a.Item2)
                                              Next
                                          End Sub))
    End Sub

    Function Asset(ByVal name As String, ByVal data As Byte()) As Tuple(Of String, Byte())
        Return Tuple.Create(name, data)
    End Function

    Function RGB555(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer) As UShort
        ' Keeps the top five bits of each channel, red highest: RGB555(255, 0, 0) is 31 << 10 =
        ' 31744, and bit 15 stays clear.
        Return CUShort((r >> 3) << 10 Or (g >> 3) << 5 Or (b >> 3))
    End Function

    ''' <summary>Width, height, then the 16-bit pixels row by row as given.</summary>
    Function Pixels16(ByVal width As Integer, ByVal height As Integer, ByVal ParamArray px As UShort()) As Byte()
        ' Width and height are Int32; nothing ties the number of pixels to width times height.
        Return Bytes(Sub(w)
                         w.Write(width) : w.Write(height)
                         For Each p In px : w.Write(p) : Next
                     End Sub)
    End Function

    Function TextureSet(ByVal ParamArray textures As Tuple(Of String, Byte())()) As Byte()
        ' Offsets count from the start of the set: a 4-byte count, then 13 bytes per entry (9-byte
        ' name, offset), so a single texture's data starts at 17.
        Dim offset As Integer = 4 + 13 * textures.Length
        Return Bytes(Sub(w)
                         w.Write(textures.Length)
                         For Each t In textures
                             FixedName(w, t.Item1, 9) : w.Write(offset)
                             offset += t.Item2.Length
                         Next
                         For Each t In textures : w.Write(t.Item2) : Next
                     End Sub)
    End Function

    ''' <summary>
    ''' Polygons refer to vertices and textures by their position in these lists.
    ''' </summary>
    Class TestBone
        Public Name As String
        Public Verts As New List(Of Vector)
        Public Textures As New List(Of String)
        ''' <summary>Vertex 1, 2, 3, texture, then U1 U2 U3 V1 V2 V3.</summary>
        Public Polys As New List(Of Single())
    End Class

    Function Mesh(ByVal ParamArray bones As TestBone()) As Byte()
        Return Bytes(Sub(w)
                         w.Write(bones.Length)
                         ' Entries are 13 bytes (9-byte name, offset); a bone block is 12 bytes of
                         ' counts plus 24 per vertex, 28 per texture and 44 per polygon. For
                         ' OpenMesh's Mesh(b1, b0), B1 starts at 4 + 26 = 30 and takes 12 + 72 +
                         ' 56 + 88 = 228 bytes, so B0 starts at 258.
                         Dim offset As Integer = 4 + 13 * bones.Length
                         For Each b In bones
                             FixedName(w, b.Name, 9) : w.Write(offset)
                             offset += 12 + 24 * b.Verts.Count + 28 * b.Textures.Count + 44 * b.Polys.Count
                         Next
                         For Each b In bones
                             w.Write(b.Verts.Count) : w.Write(b.Textures.Count) : w.Write(b.Polys.Count)
                             For Each v In b.Verts
                                 ' Three zero floats follow each position, 24 bytes a vertex.
                                 w.Write(v.X) : w.Write(v.Y) : w.Write(v.Z) : w.Write(0F) : w.Write(0F) : w.Write(0F)
                             Next
                             For Each t In b.Textures
                                 ' A 9-byte name and 19 zero bytes make the 28-byte texture entry.
                                 FixedName(w, t, 9) : w.Write(New Byte(18) {})
                             Next
                             For Each p In b.Polys
                                 ' CUShort rounds the first four values and throws outside 0 to
                                 ' 65535, so each polygon array needs ten entries with whole,
                                 ' non-negative indices.
                                 For i = 0 To 3 : w.Write(CUShort(p(i))) : Next
                                 For i = 4 To 9 : w.Write(p(i)) : Next
                                 ' Four UShorts (8 bytes) and nine floats (36) make the 44-byte
                                 ' polygon.
                                 w.Write(0F) : w.Write(0F) : w.Write(0F)
                             Next
                         Next
                     End Sub)
    End Function

    ''' <summary>Each bone's frames are translations given as X, Y, Z triples, with an identity
    ''' matrix, or a quarter turn about Y where turn is set.</summary>
    Function Animation(ByVal frames As Integer, ByVal ParamArray bones As Tuple(Of String, Single(), Boolean)()) As Byte()
        Return Bytes(Sub(w)
                         ' Six Int32: bone count, frame count, then 1, -1, 7 and 8.
                         w.Write(bones.Length) : w.Write(frames) : w.Write(1) : w.Write(-1)
                         w.Write(7) : w.Write(8)
                         For Each b In bones
                             ' After its name, a bone holds one 31-byte record per frame: a frame
                             ' byte, three translation floats and nine Shorts.
                             FixedName(w, b.Item1, 9)
                             For f = 0 To frames - 1
                                 w.Write(CByte(f))
                                 ' The translation array needs three values per frame or indexing
                                 ' throws; CByte throws past frame 255.
                                 w.Write(b.Item2(f * 3)) : w.Write(b.Item2(f * 3 + 1)) : w.Write(b.Item2(f * 3 + 2))
                                 ' 16384 stands for 1, as the numbers view shows ARM's first row
                                 ' 0, 0, -16384 as 0, 0, -1; the turn takes (x, y, z) to (z, y,
                                 ' -x) in the mesh tests.
                                 Dim m As Short() = If(b.Item3, New Short() {0, 0, -16384, 0, 16384, 0, 16384, 0, 0}, New Short() {16384, 0, 0, 0, 16384, 0, 0, 0, 16384})
                                 For Each c In m : w.Write(c) : Next
                             Next
                         Next
                     End Sub)
    End Function

    Class TestSurface
        ''' <summary>
        ''' Defaults: every texture index -1, a 64 by 64 texture, U along X and V along Z.
        ''' </summary>
        Public Texture As Short = -1, AlphaTexture As Short = -1, BrokenTexture As Short = -1, BrokenAlphaTexture As Short = -1
        Public SpecialBehavior, SpecialBehavior2 As UShort
        Public TextureWidth As Byte = 64, TextureHeight As Byte = 64
        Public TextureU As New Vector(1, 0, 0), TextureV As New Vector(0, 0, 1)
    End Class

    ''' <summary>
    ''' A level file (first Int32 77) with the given vertices, surfaces and polygons (each a
    ''' surface index and its vertex numbers), one plane, one cell index and one cell of a grid 2 cells
    ''' wide.
    ''' </summary>
    Function Level(ByVal verts As Short(), ByVal surfaces As TestSurface(), ByVal polys As Integer()()) As Byte()
        Dim numIndices As Integer = 0
        ' The first entry of each polygon array is its surface, so a triangle {s, a, b, c} adds 3.
        For Each p In polys : numIndices += p.Length - 1 : Next
        Return Bytes(Sub(w)
                         ' The vertex count is verts.Length \ 3; with the 16 zero bytes after
                         ' these seventeen Int32 the header is 84 bytes.
                         For Each n In {77, verts.Length \ 3, surfaces.Length, 2, polys.Length, numIndices, 0, 0, 0, 0, 1, 1, 1, 1, 2, 1, 1}
                             w.Write(n)
                         Next
                         w.Write(New Byte(15) {})
                         ' Each vertex is three Shorts and two zero Shorts; verts must hold a
                         ' multiple of three values or indexing throws.
                         For i = 0 To verts.Length - 1 Step 3
                             w.Write(verts(i)) : w.Write(verts(i + 1)) : w.Write(verts(i + 2)) : w.Write(0S) : w.Write(0S)
                         Next
                         For Each s In surfaces
                             ' 63 bytes per surface, ending with the V then U vectors as six
                             ' floats.
                             w.Write(s.SpecialBehavior) : w.Write(CByte(0)) : w.Write(CByte(0)) : w.Write(CByte(0))
                             w.Write(s.TextureWidth) : w.Write(s.TextureHeight) : w.Write(0F) : w.Write(0F)
                             ' Written as Texture, BrokenTexture, AlphaTexture,
                             ' BrokenAlphaTexture, not in declaration order.
                             For Each t In {s.Texture, s.BrokenTexture, s.AlphaTexture, s.BrokenAlphaTexture, -1S, -1S} : w.Write(t) : Next
                             w.Write(s.SpecialBehavior2) : w.Write(0US) : w.Write(0US)
                             w.Write(0S) : w.Write(0S) : w.Write(0S)
                             For Each c In {s.TextureV.X, s.TextureV.Y, s.TextureV.Z, s.TextureU.X, s.TextureU.Y, s.TextureU.Z} : w.Write(c) : Next
                         Next
                         w.Write(New Byte() {5, 6})
                         Dim index As Integer = 0
                         For Each p In polys
                             ' A 6-byte entry: vertex count, start in the index list, a zero byte,
                             ' surface; two triangles start at 0 and 3.
                             w.Write(CByte(p.Length - 1)) : w.Write(CUShort(index)) : w.Write(CByte(0)) : w.Write(CUShort(p(0)))
                             index += p.Length - 1
                         Next
                         For Each p In polys
                             ' All polygons' vertex numbers follow in one run, so the start values
                             ' above index into it.
                             For i = 1 To p.Length - 1 : w.Write(CUShort(p(i))) : Next
                         Next
                         ' The analyzer lists this plane as (0, 1, 0) and 2.
                         w.Write(0F) : w.Write(1.0F) : w.Write(0F) : w.Write(2.0F)
                         w.Write(3S) : w.Write(4S) : w.Write(5S)
                         w.Write(New Byte() {1, 2, 3})
                         ' The cell ends with the polygon count twice, shown as 2 and 2 for two
                         ' polygons.
                         w.Write(New Byte() {0, 0, 0}) : w.Write(0US) : w.Write(0US) : w.Write(CUShort(polys.Length)) : w.Write(CUShort(polys.Length))
                     End Sub)
    End Function

    ''' <summary>An entity record of the plain kind: header, fixed fields and the lists.</summary>
    Function EntityText(ByVal typeName As String, ByVal type As Integer, ByVal tag As Integer, ByVal location As String, ByVal longName2 As String) As String
        ' Every line ends in vbLf, the last included, so callers can append further sections
        ' directly; the type number appears twice and the upper-cased type name precedes
        ' longName2.
        Return "; " & typeName & vbLf & type & vbLf & type & " " & tag & " 0" & vbLf & location & vbLf &
            "0.00 0.00 0.00" & vbLf & "0 0" & vbLf & "0.00 0.00 0.00" & vbLf & "13" & vbLf &
            typeName.ToUpperInvariant() & vbLf & longName2 & vbLf & " 1 2" & vbLf & "1" & vbLf & " 3 4 5" & vbLf &
            "1 9" & vbLf & "6 7 8" & vbLf & "2" & vbLf & "4 7 " & vbLf
    End Function

    Function MeshText(ByVal chm As String) As String
        ' The given .CHM is paired with the fixed A.CHS and A.CHT.
        Return "0.50 1.50 0" & vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf & chm & " A.CHS A.CHT" & vbLf & "0" & vbLf
    End Function

    Function BulbText(ByVal location As String, ByVal ParamArray states As String()) As String
        ' States are joined with no separator, so each LightState block must end in its own vbLf;
        ' their count goes before them on the line with 16 and 17.
        Return EntityText("Bulb", 7, 2, location, "LAMP") & MeshText("BULB.CHM") &
            vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf & vbLf &
            "1" & vbLf & " X" & vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf &
            "9 1.00 2.00 3.00 4.00" & vbLf & "14 15" & vbLf & vbLf & states.Length & " 16 17" & vbLf &
            String.Join("", states) & "FLARE 18" & vbLf & vbLf & "19 20" & vbLf
    End Function

    Function LightState(ByVal rgb As String, ByVal maxRadius As String) As String
        ' rgb and maxRadius are inserted as given, so callers pass numbers already formatted.
        Return "1.00" & vbLf & rgb & vbLf & "100.00 " & maxRadius & vbLf & "0.00 0.00" & vbLf
    End Function

    Function ZoneText(ByVal name As String, ByVal box As String) As String
        Return EntityText("Zone", 14, 3, "0.00 0.00 0.00", name) &
            "0" & vbLf & "0" & vbLf & "0" & vbLf & "0" & vbLf & "9 1.00 2.00 3.00 4.00" & vbLf & "14 15" & vbLf & vbLf &
            "16 17 18 19 20 21" & vbLf & "1" & vbLf & "box " & box & vbLf & "24 0.00 0.00 0.00"
    End Function

    ''' <summary>How many message boxes and folder dialogs WithForm has answered.</summary>
    Public Answered As Integer

    ''' <summary>
    ''' Runs open, which shows a modal form, and calls work once a visible form of type T is open,
    ''' then closes it. Meanwhile each message box and folder dialog of Windows Forms is answered
    ''' with its OK button, and each save dialog with its Save button.
    ''' </summary>
    Sub WithForm(Of T As Form)(ByVal open As Action, ByVal work As Action(Of T))
        ' failure holds what work threw, so it can be rethrown after the form has closed and open
        ' has returned.
        Dim failure As Exception = Nothing
        Dim done As Boolean = False
        ' Windows Forms timers tick on this thread only while a message loop runs, so both depend
        ' on open sitting in a modal form's loop; if open returns without showing one, neither
        ' ticks and done stays False.
        Using worker As New Timer With {.Interval = 50}, answerer As New Timer With {.Interval = 50}
            AddHandler worker.Tick, Sub()
                                        ' A form that exists but is not yet visible is passed over
                                        ' until a later tick.
                                        Dim frm As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
                                        If frm Is Nothing Then Return
                                        ' Stopping first means no later tick can run work again
                                        ' while it is still going, as when work itself calls
                                        ' WithForm.
                                        worker.Stop()
                                        done = True
                                        Try
                                            work(frm)
                                        Catch ex As Exception
                                            failure = ex
                                        End Try
                                        ' Close runs even after a failed assertion, which ends the
                                        ' modal loop so open returns.
                                        frm.Close()
                                    End Sub
            AddHandler answerer.Tick, Sub()
                                          ' Only forms defined in the Windows Forms assembly are
                                          ' answered, never the application's own windows; ToList
                                          ' copies the list because clicking can close a form and
                                          ' change OpenForms.
                                          For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Assembly Is GetType(Form).Assembly).ToList()
                                              ' The first button titled OK or Save in AllControls'
                                              ' order is the one clicked.
                                              Dim ok As Button = AllControls(f).OfType(Of Button).FirstOrDefault(Function(b) b.Text = "OK" OrElse b.Text = "Save")
                                              If ok IsNot Nothing Then ok.PerformClick() : Answered += 1
                                          Next
                                      End Sub
            worker.Start()
            answerer.Start()
            ' open blocks until the modal form closes, so both timers must start before it.
            open()
        End Using
        ' Rethrown with its original stack before the done check, so a failed assertion in work is
        ' what the test reports.
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        Assert.True(done)
    End Sub

    Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        ' Each control's descendants come before the control itself; c itself is not included.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) AllControls(x).Concat({x}))
    End Function

    ''' <summary>
    ''' A right-button drag in a 3D view from 5 pixels inside its right edge to 5 pixels past it,
    ''' where the view warps the pointer to its left edge, then on to X = 7. At 0.18 degrees a
    ''' pixel, turn must change by 10 pixels' worth up to the warp, then by 2 more.
    ''' </summary>
    Sub DragAcrossRightEdge(ByVal gl As Control, ByVal turn As Func(Of Single))
        ' start is the turn before the press, so each send returns the change since then.
        Dim y As Integer = gl.Height \ 2, start As Single = turn()
        Dim send = Function(x As Integer, handler As String) As Single
                       ' The real pointer moves too, so the view finds the same spot whether it
                       ' reads the event or Cursor.Position.
                       Cursor.Position = gl.PointToScreen(New Point(x, y))
                       Member(gl, handler, New MouseEventArgs(MouseButtons.Right, 0, x, y, 0))
                       Return turn() - start
                   End Function
        send(gl.Width - 5, "OnMouseDown")
        ' 10 pixels times 0.18 gives 1.8; dragging right lowers the turn. Compared to three
        ' decimals.
        Assert.Equal(-1.8, send(gl.Width + 5, "OnMouseMove"), 3)
        ' 12 pixels in all give 2.16, so the jump to the left edge must not count as motion.
        Assert.Equal(-2.16, send(7, "OnMouseMove"), 3)
        send(7, "OnMouseUp")
    End Sub

    ''' <summary>A private property of an object, or the result of its private method.</summary>
    Function Member(ByVal obj As Object, ByVal name As String, ByVal ParamArray args As Object()) As Object
        ' With no args it reads a property, otherwise it calls a method, so a parameterless
        ' private method cannot be reached here; an unknown name leaves GetProperty or GetMethod
        ' returning Nothing and the call fails with NullReferenceException.
        Const flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        If args.Length = 0 Then Return obj.GetType().GetProperty(name, flags).GetValue(obj)
        Return obj.GetType().GetMethod(name, flags).Invoke(obj, args)
    End Function
End Module
