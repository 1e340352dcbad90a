' Shows a loaded map in a 3D view, lets the user fly the camera with mouse drags, edit the entity
' nearest the camera, and export the level for Unreal. OpenFor loads the map and LEVEL.ENT, then
' shows the form modally; the Shown handler builds the GL control, places the camera and fills the
' entity tree. Mouse handlers turn button state into a CameraMovement mode, move the camera by the
' pixel delta since the last event, and wrap the cursor around the view edges. Each camera move
' re-picks the nearest entity into the text box, where Apply replaces it in the list and Save
' writes the list back. Export writes PNG textures, per-wall and split level OBJ files, and a T3D
' scene that refers to those files by name, so its steps run in a fixed order.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Public Class MapView3D
    ''' <summary>
    ''' Set by OpenFor; every export reads surfaces, polygons and vertices from it.
    ''' </summary>
    Friend myMap As Map.MapFile
    ''' <summary>
    ''' Full path of the map file; the entities file path and the export folder name are both
    ''' derived from its directory.
    ''' </summary>
    Friend myMapPath As String
    ''' <summary>
    ''' Starts empty so the loops over Items work when LEVEL.ENT is missing; OpenFor replaces it
    ''' when the file exists.
    ''' </summary>
    Friend myEntities As New Entities

    ''' <summary>
    ''' Entity nearest to the camera, chosen by UpdateEntityInfo; Apply looks this object up in
    ''' myEntities, so it must be the instance held in the list.
    ''' </summary>
    Private curEntity As Entity

    ''' <summary>
    ''' One OBJ face: parallel arrays of 1-based vertex and texture-coordinate indices, one entry
    ''' per polygon corner.
    ''' </summary>
    Private Class OBJFace
        Public VertIndices() As Integer
        Public UVIndices() As Integer
    End Class

    ''' <summary>
    ''' Created in the Shown handler, not at construction, so it is Nothing until the form is first
    ''' shown.
    ''' </summary>
    Private WithEvents myGLView As MapGLViewControl
    ''' <summary>
    ''' Position at mouse-down; the pick handler treats a left release at this exact point as a
    ''' click rather than a drag.
    ''' </summary>
    Private InitialMouseX As Integer
    Private InitialMouseY As Integer
    ''' <summary>
    ''' Last position seen by MouseMove, the base of each drag delta; WrapMouse shifts it when it
    ''' warps the cursor.
    ''' </summary>
    Private PrevMouseX As Integer
    Private PrevMouseY As Integer
    ''' <summary>
    ''' Which drag is active. LeftRight's value equals Left Or Right, but the code switches on the
    ''' three cases rather than testing bits.
    ''' </summary>
    Enum CameraMovement
        None = 0
        Left = 1
        Right = 2
        LeftRight = 3
    End Enum
    Private CameraMoveMode As CameraMovement = CameraMovement.None
    ''' <summary>
    ''' Degrees of camera turn per pixel of drag; example: a 50-pixel horizontal drag turns the
    ''' camera by 9 degrees.
    ''' </summary>
    Private RotationSpeed As Double = 0.18
    ''' <summary>
    ''' World units of camera travel per pixel of drag.
    ''' </summary>
    Private MoveSpeed As Double = 4.0
    Private GridAccumulator As Single

    ''' <summary>
    ''' Combines a new press with the mode already held, so pressing the second button during a drag
    ''' gives LeftRight; buttons other than left and right leave the mode unchanged.
    ''' </summary>
    Public Sub SetCamModeFromMousePress(ByVal btn As MouseButtons)
        If btn = Windows.Forms.MouseButtons.Left Then
            If Me.CameraMoveMode = CameraMovement.Right Then
                Me.CameraMoveMode = CameraMovement.LeftRight
            Else
                Me.CameraMoveMode = CameraMovement.Left
            End If
        ElseIf btn = Windows.Forms.MouseButtons.Right Then
            If Me.CameraMoveMode = CameraMovement.Left Then
                Me.CameraMoveMode = CameraMovement.LeftRight
            Else
                Me.CameraMoveMode = CameraMovement.Right
            End If
        ElseIf btn = (Windows.Forms.MouseButtons.Left Or Windows.Forms.MouseButtons.Right) Then
            Me.CameraMoveMode = CameraMovement.LeftRight
        ElseIf btn = Windows.Forms.MouseButtons.None Then
            Me.CameraMoveMode = CameraMovement.None
        End If
    End Sub

    ''' <summary>
    ''' Releasing one button of a two-button drag falls back to the drag of the button still held;
    ''' any release from a one-button mode stops movement.
    ''' </summary>
    Public Sub SetCamModeFromMouseRelease(ByVal btn As MouseButtons)
        If Me.CameraMoveMode = CameraMovement.LeftRight Then
            If btn = Windows.Forms.MouseButtons.Left Then
                Me.CameraMoveMode = CameraMovement.Right
            ElseIf btn = Windows.Forms.MouseButtons.Right Then
                Me.CameraMoveMode = CameraMovement.Left
            End If
        Else
            Me.CameraMoveMode = CameraMovement.None
        End If
    End Sub

    ''' <summary>
    ''' Warps the cursor to the opposite edge when a drag pushes it outside the view, so a drag can
    ''' go on without limit. Example: in an 800-pixel-wide view a cursor at X=805 moves to X=5 and
    ''' PrevMouseX drops by 800, so the next delta is measured from the warped point and no
    ''' 800-pixel jump reaches the camera.
    ''' </summary>
    Public Sub WrapMouse()
        Dim mPos As Point = Me.MousePosInPreview
        Dim newPos As Point = mPos

        ' Only one wrap per axis is applied, so a cursor more than a full view width outside stays
        ' outside after this call.
        If mPos.X >= Me.myGLView.Width Then
            newPos.X -= Me.myGLView.Width
        ElseIf mPos.X < 0 Then
            newPos.X += Me.myGLView.Width
        End If

        If mPos.Y >= Me.myGLView.Height Then
            newPos.Y -= Me.myGLView.Height
        ElseIf mPos.Y < 0 Then
            newPos.Y += Me.myGLView.Height
        End If

        Me.PrevMouseX += newPos.X - mPos.X
        Me.PrevMouseY += newPos.Y - mPos.Y

        ' Mono reports a move even for a warp to the same point, which would call this again at
        ' once.
        If newPos <> mPos Then Me.SetMousePosition(newPos)
    End Sub

    ''' <summary>
    ''' Takes a point in view client coordinates and converts it to screen coordinates before moving
    ''' the system cursor.
    ''' </summary>
    Public Sub SetMousePosition(ByVal pos As Point)
        Windows.Forms.Cursor.Position = Me.myGLView.PointToScreen(pos)
    End Sub

    ''' <summary>
    ''' Reads the cursor from the system rather than from an event, so it is current even between
    ''' mouse events.
    ''' </summary>
    Public Function MousePosInPreview() As Point
        Return Me.myGLView.PointToClient(Windows.Forms.Cursor.Position)
    End Function

    ''' <summary>
    ''' Example: 90 gives 90 / 360 * 2 * pi, that is pi / 2.
    ''' </summary>
    Public Function DegToRad(ByVal angle As Double) As Double
        Return (angle / 360.0F) * 2.0F * Math.PI
    End Function

    ''' <summary>
    ''' Each press resets both the click origin and the delta base, so the first move after it
    ''' measures from the press point rather than from an earlier drag.
    ''' </summary>
    Private Sub myGLView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myGLView.MouseDown
        Me.InitialMouseX = e.X
        Me.InitialMouseY = e.Y
        Me.PrevMouseX = e.X
        Me.PrevMouseY = e.Y
        Me.GridAccumulator = 0.0F

        ' Redraws at once so the view is current when the drag starts.
        Me.SetCamModeFromMousePress(e.Button)
        Me.UpdateView()
    End Sub

    ''' <summary>
    ''' This handler and myGLView_MouseUpPick both handle MouseUp; this one only updates the camera
    ''' mode.
    ''' </summary>
    Private Sub myGLView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myGLView.MouseUp
        Me.SetCamModeFromMouseRelease(e.Button)
    End Sub

    ''' <summary>
    ''' Moves the camera by the pixel delta since the previous event according to the active mode,
    ''' then re-picks the nearest entity and, while dragging, wraps the cursor.
    ''' </summary>
    Private Sub myGLView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myGLView.MouseMove
        ' A move with no button held means the release was not seen here, so movement stops
        ' instead of continuing without a button.
        If e.Button = Windows.Forms.MouseButtons.None Then
            Me.CameraMoveMode = CameraMovement.None
        End If

        Dim dx As Integer = e.X - Me.PrevMouseX
        Dim dy As Integer = e.Y - Me.PrevMouseY

        ' Right drag turns the camera; left drag turns it horizontally and moves forward or back;
        ' both buttons slide it sideways and up or down.
        Select Case Me.CameraMoveMode
            Case CameraMovement.Right
                Me.myGLView.CameraRotationH -= dx * Me.RotationSpeed
                Me.myGLView.CameraRotationV -= dy * Me.RotationSpeed
                ' Vertical rotation is clamped to straight up or straight down, so dragging
                ' further does not flip the camera over.
                Me.myGLView.CameraRotationV = Math.Max(-90.0F, Math.Min(90.0F, Me.myGLView.CameraRotationV))

                Me.UpdateView()

            Case CameraMovement.Left

                Me.myGLView.CameraRotationH -= dx * Me.RotationSpeed

                Dim camDirUnit As New Vector
                ' Horizontal forward direction from the heading; example: CameraRotationH = 0
                ' gives DegToRad(90), so X = -cos = 0 and Z = sin = 1, pointing along +Z.
                camDirUnit.X = -Math.Cos(Me.DegToRad(-Me.myGLView.CameraRotationH + 90.0F))
                camDirUnit.Z = Math.Sin(Me.DegToRad(-Me.myGLView.CameraRotationH + 90.0F))

                ' The vertical drag sets the distance: dy = 3 with MoveSpeed 4 moves the camera 12
                ' units along the heading.
                camDirUnit *= CSng(dy)
                camDirUnit *= CSng(Me.MoveSpeed)

                Me.myGLView.CameraPosition += camDirUnit
                Me.UpdateView()

            Case CameraMovement.LeftRight
                ' Dragging downward (positive dy) lowers the camera; dragging upward raises it.
                Me.myGLView.CameraPosition.Y -= dy * Me.MoveSpeed

                Dim camDirSideUnit As New Vector
                ' Sideways direction, the forward direction turned 90 degrees; at CameraRotationH
                ' = 0 it is (-1, 0, 0), so a rightward drag moves the camera along -X.
                camDirSideUnit.X = -Math.Cos(Me.DegToRad(-Me.myGLView.CameraRotationH))
                camDirSideUnit.Z = Math.Sin(Me.DegToRad(-Me.myGLView.CameraRotationH))


                camDirSideUnit *= CSng(dx)
                camDirSideUnit *= CSng(Me.MoveSpeed)

                Me.myGLView.CameraPosition += camDirSideUnit
                Me.UpdateView()

        End Select

        ' Runs on every move, even without a drag, so the entity box follows the camera.
        UpdateEntityInfo()

        ' Saved before wrapping; WrapMouse then adjusts these same values.
        Me.PrevMouseX = e.X
        Me.PrevMouseY = e.Y

        ' Wrapping comes after this move's delta, and shifts the previous position it just set.
        If Me.CameraMoveMode <> CameraMovement.None Then
            Me.WrapMouse()
        End If
    End Sub

    ''' <summary>
    ''' Loads the map and, when it exists, LEVEL.ENT beside it, then shows this form modally, so the
    ''' call returns only after the form closes. Without the file the entity list stays empty and
    ''' the save button is not enabled here.
    ''' </summary>
    Friend Sub OpenFor(ByVal file As String)
        myMap = New Map.MapFile(file)
        myMapPath = file
        Me.Text = myMapPath & " - Pył Reader"
        Dim entPath As String = Me.GetEntitiesPath
        If System.IO.File.Exists(entPath) Then
            myEntities = New Entities(entPath)
            btnSaveEntities.Enabled = True

        Else
            MessageBox.Show("LEVEL.ENT not found")
        End If
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' Appends with a backslash, so the entities file is always looked for in the map's own folder.
    ''' </summary>
    Private Function GetEntitiesPath() As String

        Return IO.Path.GetDirectoryName(myMapPath) & "\LEVEL.ENT"
    End Function

    ''' <summary>
    ''' Does nothing before the Shown handler creates the GL control.
    ''' </summary>
    Private Sub UpdateView()
        If Me.myGLView IsNot Nothing Then
            Me.myGLView.glDraw()
            Me.myGLView.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Picks the entity with the smallest distance to the camera; the strict comparison keeps the
    ''' first of equally near entities. With no entities, the text box keeps its old text, curEntity
    ''' becomes Nothing and Apply is disabled.
    ''' </summary>
    Private Sub UpdateEntityInfo()
        Dim closest As Entity = Nothing
        Dim closestLength As Single = Single.PositiveInfinity
        For Each ent As Entity In Me.myEntities.Items
            Dim l As Single = (ent.Location - Me.myGLView.CameraPosition).Length
            If l < closestLength Then
                closestLength = l
                closest = ent
            End If
        Next

        If closest IsNot Nothing Then
            Me.tbEntity.Text = closest.ToString
        End If
        curEntity = closest

        btnApplyEntity.Enabled = curEntity IsNot Nothing
    End Sub

    ''' <summary>
    ''' Treats a left-button release at the press point as a click and shows every public field of
    ''' the surface under the cursor, read by reflection, one "name: value" per line.
    ''' </summary>
    Private Sub myGLView_MouseUpPick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myGLView.MouseUp
        ' The point comes from the current cursor position, not from e.
        Dim clickPoint As Point = Me.myGLView.PointToClient(Windows.Forms.Control.MousePosition)

        If e.X = Me.InitialMouseX And e.Y = Me.InitialMouseY And e.Button = MouseButtons.Left Then
            Dim iSurf As Integer = myGLView.GetSurfaceAtPoint(clickPoint)
            ' A result of -1 clears the box instead of showing fields.
            If iSurf <> -1 Then
                Dim surf As PylReader.Map.Surface = myMap.Surfaces(iSurf)
                Dim sb As New System.Text.StringBuilder
                Dim fields As System.Reflection.FieldInfo() = GetType(PylReader.Map.Surface).GetFields()
                For i = 0 To fields.Length - 1
                    Dim f As System.Reflection.FieldInfo = fields(i)
                    sb.AppendLine(f.Name & ": " & f.GetValue(surf).ToString)
                Next
                Me.tbClickedSurface.Text = sb.ToString
            Else
                Me.tbClickedSurface.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disposes the GL control only if Shown created it.
    ''' </summary>
    Private Sub MapView3D_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If myGLView IsNot Nothing Then
            myGLView.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Builds the GL control after the form is visible, with a wait cursor while textures load and
    ''' geometry is precached, then places the camera and fills the entity tree.
    ''' </summary>
    Private Sub MapView3D_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Activate()
        Me.Cursor = Cursors.WaitCursor

        myGLView = New MapGLViewControl
        myGLView.Dock = DockStyle.Fill
        myGLView.Parent = Me.GLPanel
        ToolTip1.SetToolTip(Me.myGLView, "You can move and turn by dragging with left, right or both mouse buttons." & vbNewLine & _
                            "Move the camera into an entity to edit its properties.")
        myGLView.myForm = Me
        myGLView.LoadTextures()
        myGLView.PrecacheGeometry()

        ' Starts the camera at the first entity of type Sope, if any; otherwise the control keeps
        ' its own starting position.
        For Each ent As Entity In Me.myEntities.Items
            If ent.Type = Entity.EType.Sope Then
                myGLView.CameraPosition = ent.Location
                Exit For
            End If
        Next

        'Fill tree
        Dim typeNames As String() = System.Enum.GetNames(GetType(Entity.EType))
        ' GetNames and GetValues list the members in the same order, so index i of each describes
        ' the same member.
        Dim typeEnums As Integer() = CType(System.Enum.GetValues(GetType(Entity.EType)), Integer())
        ' Root node of each type, keyed by its integer value so entities can be filed under it by
        ' CInt of their type.
        Dim nodes As New Dictionary(Of Integer, TreeNode)

        tvEntities.BeginUpdate()
        tvEntities.Nodes.Clear()
        For i = 0 To typeNames.Length - 1
            ' One root node per type, even for types with no entities.
            nodes.Add(typeEnums(i), Me.tvEntities.Nodes.Add(typeNames(i)))
        Next
        For Each ent As Entity In Me.myEntities.Items
            Dim node As TreeNode = nodes(CInt(ent.Type)).Nodes.Add(ent.LongName2)
            ' The tag links a node to its entity for the AfterSelect handler; root nodes have no
            ' tag.
            node.Tag = ent
        Next
        For Each node As TreeNode In tvEntities.Nodes
            With node
                ' Appends the child count, such as " (3)"; this happens before sorting, so the
                ' sort sees the full text.
                .Text &= " (" & node.Nodes.Count & ")"
            End With
        Next
        ' Sorts every level of the tree alphabetically by text.
        tvEntities.Sort()
        tvEntities.EndUpdate()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes textures, combined alpha textures, breakable-wall meshes, the split level mesh and
    ''' the T3D scene into one folder. The order matters: ExportT3D lists the MAP_part files that
    ''' ExportLevelGeometryOBJ has just written, and its texture and mesh names match files written
    ''' before it.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        If Me.ExportDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor

            'Output directory is named after the map file's directory and placed in the user's selected directory.
            Dim dirName As String = IO.Directory.GetParent(Me.myMapPath).Name
            ' Example: a map in a folder named L1 exports into a subfolder L1 of the chosen
            ' folder.
            Dim dir As String = IO.Path.Combine(Me.ExportDlg.SelectedPath, dirName)

            IO.Directory.CreateDirectory(dir)
            'Export textures
            For Each kvp As KeyValuePair(Of Integer, MapGLViewControl.TextureInfo) In Me.myGLView.Textures
                ' Each texture is saved under its numeric key, the same name the OBJ material
                ' lines use.
                kvp.Value.Bitmap.Save(IO.Path.Combine(dir, kvp.Key & ".PNG"))
            Next

            'Export alpha-textures
            For Each s As Map.Surface In myMap.Surfaces
                ' Only surfaces with both a texture and an alpha texture get a combined image,
                ' named Alpha_<texture>_<alpha> to match OBJ materials and T3D skins.
                If s.Texture <> -1 And s.AlphaTexture <> -1 Then
                    Dim combName As String = IO.Path.Combine(dir, "Alpha_" & s.Texture & "_" & s.AlphaTexture & ".PNG")
                    ' A pair shared by many surfaces is combined once; an existing file of that
                    ' name, even from an earlier export, is not rewritten.
                    If IO.File.Exists(combName) = False Then
                        Using comb As Bitmap = CombineTextureWithAlpha(Me.myGLView.Textures(s.Texture).Bitmap, Me.myGLView.Textures(s.AlphaTexture).Bitmap)
                            comb.Save(combName)
                        End Using
                    End If

                End If

                'Combine its "Broken wall" variant
                If s.BrokenTexture <> -1 And s.BrokenAlphaTexture <> -1 Then
                    Dim combName As String = IO.Path.Combine(dir, "Alpha_" & s.BrokenTexture & "_" & s.BrokenAlphaTexture & ".PNG")
                    If IO.File.Exists(combName) = False Then
                        Using comb As Bitmap = CombineTextureWithAlpha(Me.myGLView.Textures(s.BrokenTexture).Bitmap, Me.myGLView.Textures(s.BrokenAlphaTexture).Bitmap)
                            comb.Save(combName)
                        End Using
                    End If
                End If
            Next

            'For surfaces that are used by breakable walls, export their individual geometry
            For iSurf = 0 To Me.myMap.Surfaces.Length - 1
                Dim s As Map.Surface = Me.myMap.Surfaces(iSurf)
                If s.IsBreakable Then
                    ' These surfaces are left out of the level mesh and written one file per
                    ' surface, named by surface index to match the T3D's BreakableWall meshes.
                    ExportOneSurfOBJ(dir & "\BreakableWall" & iSurf & "SM.obj", iSurf)
                End If
            Next

            'Export level geometry
            ExportLevelGeometryOBJ(IO.Path.Combine(dir, "MAP.OBJ"), Me.cbIncludeUntexturedPolys.Checked)
            ExportT3D(IO.Path.Combine(dir, "MAP.T3D"))
            Me.Cursor = Cursors.Default
            MessageBox.Show(My.Resources.UnrealImportNotes)
        End If
    End Sub

    ''' <summary>
    ''' Builds a new bitmap whose RGB comes from texture and whose alpha comes from the green
    ''' channel of alpha. Both inputs must be the same size or it throws; the caller owns and
    ''' disposes the result.
    ''' </summary>
    Private Shared Function CombineTextureWithAlpha(ByVal texture As Bitmap, ByVal alpha As Bitmap) As Bitmap
        If texture.Width <> alpha.Width Or texture.Height <> alpha.Height Then
            Throw New Exception("Texture and alpha layer must have the same dimensions.")
        End If

        Dim textureFP As New FastPixel(texture)
        Dim alphaFP As New FastPixel(alpha)

        Dim newTexture As New Bitmap(texture.Width, texture.Height)
        Dim newFP As New FastPixel(newTexture)
        textureFP.Lock()
        alphaFP.Lock()
        newFP.Lock()
        For y = 0 To texture.Height - 1
            For x = 0 To texture.Width - 1
                Dim cT As Color = textureFP.GetPixel(x, y)
                Dim cA As Color = alphaFP.GetPixel(x, y)
                newFP.SetPixel(x, y, Color.FromArgb(cA.G, cT.R, cT.G, cT.B))
            Next
        Next
        textureFP.Unlock(False)
        alphaFP.Unlock(False)
        ' Only the bitmap that was written to is unlocked with True.
        newFP.Unlock(True)

        Return newTexture
    End Function

    ''' <summary>
    ''' Writes the level as OBJ files split into parts of at most 40 material groups. Every part
    ''' repeats the full vertex and texture-coordinate list, because face indices refer to positions
    ''' in that shared list. Skybox and breakable surfaces are always left out, untextured ones
    ''' unless includeUntexturedPolys is set.
    ''' </summary>
    Private Sub ExportLevelGeometryOBJ(ByVal file As String, ByVal includeUntexturedPolys As Boolean)
        Const objectsPerFile As Integer = 40

        Dim objVerts As New System.Text.StringBuilder
        ' The invariant culture keeps the numbers the same on every locale.
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        ' Vertices keep the map's order, so OBJ index = map index + 1; Z is negated, mirroring the
        ' model.
        For Each vert As Map.Vertex In myMap.Verts
            objVerts.AppendLine("v " & vert.Position.X.ToString(inv) & " " & vert.Position.Y.ToString(inv) & " " & (-vert.Position.Z).ToString(inv))
        Next

        'Create UV coords
        For Each poly As Map.Polygon In Me.myMap.Polygons
            ' This loop and the face loop below must skip exactly the same polygons in the same
            ' order, because faces number their texture coordinates by counting corners.
            Dim surf As Map.Surface = Me.myMap.Surfaces(poly.iSurf)
            If surf.Texture = -1 And includeUntexturedPolys = False Then Continue For
            If surf.IsSkybox Then Continue For
            If surf.IsBreakable Then Continue For

            ' Dividing by the squared length makes Dot(uVec, p) give the position in texels along
            ' U. Example: TextureU = (2, 0, 0) gives uVec = (0.5, 0, 0); a vertex at X = 64 with
            ' origin offset 0, PanU 0 and TextureWidth 64 gets u = 32 / 64 = 0.5.
            Dim uVec As Vector = surf.TextureU / CSng(surf.TextureU.Length ^ 2)
            Dim vVec As Vector = surf.TextureV / CSng(surf.TextureV.Length ^ 2)

            ' Projecting the surface origin gives the offset that puts u = 0 at the origin before
            ' panning.
            Dim offsetU As Single = Vector.Dot(uVec, surf.Origin)
            Dim offsetV As Single = Vector.Dot(vVec, surf.Origin)

            ' One texture coordinate per polygon corner, even for shared vertices, since the same
            ' vertex can map differently on different surfaces.
            For i As Integer = poly.iVertIndices To poly.iVertIndices + poly.NumVerts - 1
                Dim vertIndex As UInt16 = Me.myMap.VertIndices(i)
                Dim vertPos As Vector = myMap.Verts(vertIndex).Position
                Dim oU As Single = Vector.Dot(uVec, vertPos)
                Dim oV As Single = Vector.Dot(vVec, vertPos)
                objVerts.AppendLine("vt " & Utils.NumToStr((oU - offsetU + surf.PanU) / surf.TextureWidth) & " " & Utils.NumToStr((oV - offsetV + surf.PanV) / surf.TextureHeight))
            Next
        Next

        Dim vertString As String = objVerts.ToString
        ' AppendLine uses the platform newline; converting to LF matches the writers' LF newline.
        vertString = vertString.Replace(vbCrLf, vbLf)

        'Create faces
        Dim faceGroups As New Dictionary(Of String, List(Of OBJFace))
        ' Counts corners across all kept polygons, giving each corner the 1-based index of the vt
        ' line written for it above.
        Dim uvIndex As Integer = 0
        For Each poly As Map.Polygon In Me.myMap.Polygons
            Dim surf As Map.Surface = Me.myMap.Surfaces(poly.iSurf)
            If surf.Texture = -1 And includeUntexturedPolys = False Then Continue For
            If surf.IsSkybox Then Continue For
            If surf.IsBreakable Then Continue For
            Dim obj As New OBJFace
            ReDim obj.VertIndices(poly.NumVerts - 1)
            ReDim obj.UVIndices(poly.NumVerts - 1)
            For i As Integer = poly.iVertIndices To poly.iVertIndices + poly.NumVerts - 1
                Dim vertIndex As UInt16 = Me.myMap.VertIndices(i)
                obj.VertIndices(i - poly.iVertIndices) = 1 + vertIndex
                obj.UVIndices(i - poly.iVertIndices) = 1 + uvIndex
                uvIndex += 1
            Next

            ' Material name: the texture number, "-1" for untextured surfaces, or the combined
            ' Alpha_ name when an alpha texture is present, matching the exported PNG names.
            Dim matName As String = CType(surf.Texture, String)
            If surf.Texture <> -1 And surf.AlphaTexture <> -1 Then
                matName = "Alpha_" & surf.Texture & "_" & surf.AlphaTexture
            End If

            If faceGroups.ContainsKey(matName) = False Then
                faceGroups.Add(matName, New List(Of OBJFace))
            End If
            faceGroups(matName).Add(obj)
        Next

        Dim iGroup As Integer = 0
        Dim w As IO.StreamWriter = Nothing
        For Each kvp As KeyValuePair(Of String, List(Of OBJFace)) In faceGroups
            ' Every 40th group starts a new file. Example: 85 groups give _part0 with groups 0-39,
            ' _part1 with 40-79 and _part2 with 80-84; group names restart at Group0 in each file.
            If iGroup Mod objectsPerFile = 0 Then
                Dim fn As String = IO.Path.Combine(IO.Path.GetDirectoryName(file), IO.Path.GetFileNameWithoutExtension(file)) & "_part" & iGroup \ objectsPerFile & IO.Path.GetExtension(file)
                If w IsNot Nothing Then
                    w.Close()
                End If
                w = New System.IO.StreamWriter(fn)
                w.NewLine = vbLf
                ' The whole vertex block is written at the start of every part file.
                w.WriteLine(vertString)
            End If
            w.WriteLine("g Group" & (iGroup Mod objectsPerFile))
            w.WriteLine("usemtl " & kvp.Key)
            For Each outFace As OBJFace In kvp.Value
                w.Write("f")
                For i = 0 To outFace.VertIndices.Length - 1
                    ' Each corner is written as v/vt/ with an empty normal index.
                    w.Write(" " & outFace.VertIndices(i) & "/" & outFace.UVIndices(i) & "/")
                Next
                w.WriteLine()
            Next
            iGroup += 1
        Next
        ' With no face groups no file is opened, so w can still be Nothing here.
        If w IsNot Nothing Then
            w.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes one surface as a standalone OBJ centred on the average of its polygon corners, so the
    ''' mesh origin is the point where ExportT3D places the BreakableWall actor. Vertices are
    ''' written once per corner, not shared, so faces simply number corners 1, 2, 3 onward.
    ''' </summary>
    Private Sub ExportOneSurfOBJ(ByVal file As String, ByVal iSurf As Integer)
        Dim surf As Map.Surface = Me.myMap.Surfaces(iSurf)

        'Find the average point
        Dim averagePoint As New Vector(0.0F, 0.0F, 0.0F)
        ' Counts corners, not distinct vertices, so a vertex shared by two polygons weighs twice;
        ' ExportT3D averages the same way.
        Dim count As Integer = 0
        For Each poly In surf.iPolygons
            Dim p As Map.Polygon = myMap.Polygons(poly)
            For i As Integer = p.iVertIndices To p.iVertIndices + p.NumVerts - 1
                Dim vertIndex As UInt16 = Me.myMap.VertIndices(i)
                Dim vert As Map.Vertex = myMap.Verts(vertIndex)
                averagePoint += vert.Position
                count += 1
            Next
        Next
        averagePoint /= CSng(count)

        'For obj export, subtract the average point from vertex positions.
        Using w As New System.IO.StreamWriter(file)
            w.NewLine = vbLf
            For Each poly In surf.iPolygons
                Dim p As Map.Polygon = myMap.Polygons(poly)
                For i As Integer = p.iVertIndices To p.iVertIndices + p.NumVerts - 1
                    Dim vertIndex As UInt16 = Me.myMap.VertIndices(i)
                    ' Recentred and with Z negated, as in the level OBJ.
                    Dim vertPos As Vector = myMap.Verts(vertIndex).Position - averagePoint
                    w.WriteLine("v " & Utils.NumToStr(vertPos.X) & " " & Utils.NumToStr(vertPos.Y) & " " & Utils.NumToStr(-vertPos.Z))
                Next
            Next

            'Generate UVs
            Dim uVec As Vector = surf.TextureU / CSng(surf.TextureU.Length ^ 2)
            Dim vVec As Vector = surf.TextureV / CSng(surf.TextureV.Length ^ 2)

            ' Texture coordinates use the original, uncentred positions, so the texture lines up
            ' as it does on the map; the formula is the one in ExportLevelGeometryOBJ.
            Dim offsetU As Single = Vector.Dot(uVec, surf.Origin)
            Dim offsetV As Single = Vector.Dot(vVec, surf.Origin)

            For Each poly In surf.iPolygons
                Dim p As Map.Polygon = myMap.Polygons(poly)
                For i As Integer = p.iVertIndices To p.iVertIndices + p.NumVerts - 1
                    Dim vertIndex As UInt16 = Me.myMap.VertIndices(i)
                    Dim vertPos As Vector = myMap.Verts(vertIndex).Position
                    Dim oU As Single = Vector.Dot(uVec, vertPos)
                    Dim oV As Single = Vector.Dot(vVec, vertPos)
                    w.WriteLine("vt " & Utils.NumToStr((oU - offsetU + surf.PanU) / surf.TextureWidth) & " " & Utils.NumToStr((oV - offsetV + surf.PanV) / surf.TextureHeight))
                Next
            Next

            w.WriteLine("g Group0")
            Dim matName As String = CType(surf.Texture, String)
            If surf.Texture <> -1 And surf.AlphaTexture <> -1 Then
                matName = "Alpha_" & surf.Texture & "_" & surf.AlphaTexture
            End If
            w.WriteLine("usemtl " & matName)

            ' Running corner count across polygons: a triangle then a quad give f 1/1/ 2/2/ 3/3/
            ' and f 4/4/ 5/5/ 6/6/ 7/7/.
            Dim vertCount As Integer = 0
            For Each poly In surf.iPolygons
                Dim p As Map.Polygon = myMap.Polygons(poly)
                w.Write("f ")
                For i = 0 To p.NumVerts - 1
                    w.Write(CStr(vertCount + 1) & "/" & CStr(vertCount + 1) & "/")
                    If i < p.NumVerts - 1 Then
                        w.Write(" ")
                    End If
                    vertCount += 1
                Next
                w.WriteLine()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Writes an Unreal T3D scene from resource text blocks: one StaticMeshActor per level mesh
    ''' part, actors for the entity types it handles, then ladders and breakable walls built from
    ''' surfaces. Map positions go through ToUnreal.
    ''' </summary>
    Private Sub ExportT3D(ByVal file As String)
        Using w As New System.IO.StreamWriter(file)
            w.WriteLine(My.Resources.T3DBegin)

            'Import all MAP_part*.OBJ (with StaticMeshActors)
            For Each f As String In My.Computer.FileSystem.GetFiles(IO.Path.GetDirectoryName(file), Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "MAP_part*.OBJ")
                ' Each file in the folder matching MAP_part*.OBJ gets an actor whose mesh is named
                ' by the file name without extension.
                w.WriteLine(vbTab & "Begin Actor Class=StaticMeshActor Name=StaticMeshActor0")
                w.WriteLine(vbTab & vbTab & "Mesh=StaticMesh'" & IO.Path.GetFileNameWithoutExtension(f) & "'")
                w.WriteLine(vbTab & vbTab & "Style=STY_Masked")
                w.WriteLine(vbTab & vbTab & "ScaleGlow=1.5")
                w.WriteLine(vbTab & "End Actor")
            Next

            'Export entities
            Dim iEnt As Integer = 0
            ' iEnt counts every entity, handled or not, so the Steam names built from it are
            ' unique.
            For Each ent As Entity In myEntities.Items
                Select Case ent.Type
                    Case Entity.EType.Sope
                        w.WriteLine(vbTab & "Begin Actor Class=PlayerStart Name=PlayerStart0")
                        ' The player start is raised 32 units along Unreal's Z, which is the map's
                        ' Y.
                        w.WriteLine(vbTab & vbTab & "Location=" & (ToUnreal(ent.Location) + New Vector(0.0F, 0.0F, 32.0F)).ToUnrealString)
                        w.WriteLine(vbTab & "End Actor")

                    Case Entity.EType.Bulb 'Light
                        Dim bulbEnt As Bulb = DirectCast(ent, Bulb)
                        ' One light state gives a fixed Light; several give a LightSequence with
                        ' one LightStates entry per state.
                        If bulbEnt.LightStates.Count = 1 Then
                            w.WriteLine(vbTab & "Begin Actor Class=Light Name=Light0")
                            Dim l As Byte, h As Byte, s As Byte
                            Utils.LightColorToUnreal(bulbEnt.LightStates(0).Color, l, h, s)
                            w.WriteLine(vbTab & vbTab & "LightBrightness=" & l)
                            w.WriteLine(vbTab & vbTab & "LightHue=" & h)
                            w.WriteLine(vbTab & vbTab & "LightSaturation=" & s)
                        Else
                            w.WriteLine(vbTab & "Begin Actor Class=LightSequence Name=LightSequence0")
                            For i = 0 To bulbEnt.LightStates.Count - 1
                                Dim ls As Bulb.LightState = bulbEnt.LightStates(i)
                                Dim l As Byte, h As Byte, s As Byte
                                Utils.LightColorToUnreal(ls.Color, l, h, s)
                                w.WriteLine(vbTab & vbTab & "LightStates(" & i & ")=(duration=" & Utils.NumToStr(ls.MaybeDuration) & ",LightBrightness=" & l & ",LightHue=" & h & ",LightSaturation=" & s & ")")
                            Next
                        End If
                        'Common Light settings
                        w.WriteLine(vbTab & vbTab & "LightRadius=" & Utils.LightRadiusToUnreal(bulbEnt.LightStates(0).MaybeMaxRadius))
                        w.WriteLine(vbTab & vbTab & "LightEffect=LT_NonIncidence")
                        ' Any lens flare texture name other than the string NULL adds a corona.
                        Dim lensFlare As String = bulbEnt.LensFlareTexture
                        If lensFlare <> "NULL" Then
                            w.WriteLine(vbTab & vbTab & "bCorona=True")
                            w.WriteLine(vbTab & vbTab & "Skin=Texture'GenFX.LensFlar.1'")
                            w.WriteLine(vbTab & vbTab & "DrawScale=0.25")
                        End If
                        w.WriteLine(vbTab & vbTab & "Location=" & ToUnreal(ent.Location).ToUnrealString)
                        w.WriteLine(vbTab & "End Actor")

                    Case Entity.EType.Steam
                        w.WriteLine(vbTab & "Begin Actor Class=SmokeHose Name=SmokeHose0")
                        w.WriteLine(vbTab & vbTab & "Location=" & ToUnreal(ent.Location).ToUnrealString)
                        ' Event here and Tag on the destination below carry the same Steam<iEnt>
                        ' name, which links the pair.
                        w.WriteLine(vbTab & vbTab & "Event=Steam" & iEnt)
                        w.WriteLine(vbTab & vbTab & "BasePuffSize=2.0")
                        w.WriteLine(vbTab & "End Actor")

                        w.WriteLine(vbTab & "Begin Actor Class=SmokeHoseDest Name=SmokeHoseDest0")
                        ' The destination sits 256 units above the hose on Unreal's Z.
                        w.WriteLine(vbTab & vbTab & "Location=" & (ToUnreal(ent.Location) + New Vector(0.0F, 0.0F, 256.0F)).ToUnrealString)
                        w.WriteLine(vbTab & vbTab & "Tag=Steam" & iEnt)
                        w.WriteLine(vbTab & "End Actor")

                    Case Entity.EType.Part
                        w.WriteLine(My.Resources.T3DEmitterBegin)
                        w.WriteLine(vbTab & vbTab & "Location=" & ToUnreal(ent.Location).ToUnrealString)
                        w.WriteLine(My.Resources.T3DEmitterEnd)

                    Case Entity.EType.Switch
                        'Switches mostly appear to be wall switches (gate openers, turn on/off machinery etc.). Exception: Only level 1 has triggers that launch ceiling elevators in the back room.

                        w.WriteLine(vbTab & "Begin Actor Class=Trigger Name=Trigger0")
                        w.WriteLine(vbTab & vbTab & "Location=" & ToUnreal(ent.Location).ToUnrealString)
                        w.WriteLine(vbTab & vbTab & "Message=""Pressed switch " & ent.LongName2 & """")
                        w.WriteLine(vbTab & "End Actor")

                    Case Entity.EType.Zone
                        Dim zoneEnt As Zone = DirectCast(ent, Zone)
                        ' Each bound becomes its own zone actor, all sharing the entity's
                        ' sanitized name as Tag.
                        For Each bound As Zone.Bound In zoneEnt.Bounds
                            Dim min As Vector = ToUnreal(bound.Min)
                            Dim max As Vector = ToUnreal(bound.Max)
                            'In Unreal, a zone is defined not by its minimum and maximum corner, but by its middle and two vectors away from it. Convert our data to this format.
                            If min.X > max.X Then Utils.Swap(min.X, max.X)
                            If min.Y > max.Y Then Utils.Swap(min.Y, max.Y)
                            If min.Z > max.Z Then Utils.Swap(min.Z, max.Z)
                            w.WriteLine(vbTab & "Begin Actor Class=DynamicZoneInfo Name=DynamicZoneInfo0")
                            ' Location is the box centre; BoxMin and BoxMax are the negative and
                            ' positive half sizes.
                            w.WriteLine(vbTab & vbTab & "Location=" & ((min + max) / 2.0F).ToUnrealString)
                            w.WriteLine(vbTab & vbTab & "BoxMin=" & ((min - max) / 2.0F).ToUnrealString)
                            w.WriteLine(vbTab & vbTab & "BoxMax=" & ((max - min) / 2.0F).ToUnrealString)
                            w.WriteLine(vbTab & vbTab & "Tag=" & SanitizeUnrealName(ent.LongName2))
                            'Based on the zone name, define type of the zone to make it better matching the original game.
                            If ent.LongName2.ToLower(Globalization.CultureInfo.InvariantCulture).Contains("kill") Then
                                w.WriteLine(vbTab & vbTab & "bPainZone=True")
                                w.WriteLine(vbTab & vbTab & "bDestructive=True")
                                w.WriteLine(vbTab & vbTab & "bNoInventory=True")
                                w.WriteLine(vbTab & vbTab & "DamagePerSec=999999")
                            End If
                            If ent.LongName2.ToLower(Globalization.CultureInfo.InvariantCulture).Contains("reverb") Then
                                w.WriteLine(vbTab & vbTab & "EFXAmbients=REVERB_PRESET_GENERIC")
                                w.WriteLine(vbTab & vbTab & "bReverbZone=True")
                            End If
                            w.WriteLine(vbTab & "End Actor")
                        Next

                    ' Doors and elevators become Movers carrying their mesh, which is why the
                    ' static mesh step below excludes them.
                    Case Entity.EType.Door, Entity.EType.Elevator
                        w.WriteLine(vbTab & "Begin Actor Class=Mover Name=Mover0")
                        w.WriteLine(vbTab & vbTab & "BasePos=" & ToUnreal(ent.Location).ToUnrealString)
                        w.WriteLine(vbTab & vbTab & "CollisionRadius=32.0")
                        w.WriteLine(vbTab & vbTab & "CollisionHeight=32.0")
                        w.WriteLine(vbTab & vbTab & "Mesh=Mesh'" & DirectCast(ent, EntityWithMesh).CHMName & "'")
                        w.WriteLine(vbTab & vbTab & "Location=" & ToUnreal(ent.Location).ToUnrealString)
                        w.WriteLine(vbTab & vbTab & "DrawType=DT_Mesh")
                        w.WriteLine(vbTab & vbTab & "bUseMeshCollision=True")
                        w.WriteLine(vbTab & vbTab & "bProjTarget=True")
                        w.WriteLine(vbTab & "End Actor")

                End Select

                ' Any other entity with a mesh also gets a StaticMeshActor, in addition to
                ' whatever its type wrote above.
                If TypeOf ent Is EntityWithMesh And ent.Type <> Entity.EType.Elevator And ent.Type <> Entity.EType.Door Then
                    w.WriteLine(vbTab & "Begin Actor Class=StaticMeshActor Name=StaticMeshActor0")
                    w.WriteLine(vbTab & vbTab & "Location=" & ToUnreal(ent.Location).ToUnrealString)
                    w.WriteLine(vbTab & vbTab & "Mesh=Mesh'" & DirectCast(ent, EntityWithMesh).CHMName & "'")
                    w.WriteLine(vbTab & "End Actor")
                End If

                iEnt += 1
            Next

            'Export ladders and breakable walls
            For iSurf = 0 To Me.myMap.Surfaces.Length - 1
                Dim s As Map.Surface = Me.myMap.Surfaces(iSurf)
                ' A ladder's box is the bounds of all its polygon corners in map coordinates,
                ' converted to Unreal only when written.
                If s.IsLadder Then
                    Dim min As New Vector(99999, 99999, 99999), max As New Vector(-99999, -99999, -99999)
                    For Each poly In s.iPolygons
                        Dim p As Map.Polygon = myMap.Polygons(poly)
                        For i As Integer = p.iVertIndices To p.iVertIndices + p.NumVerts - 1
                            Dim iVert As UInt16 = myMap.VertIndices(i)
                            Dim v As Map.Vertex = myMap.Verts(iVert)
                            min.X = Math.Min(min.X, v.Position.X)
                            min.Y = Math.Min(min.Y, v.Position.Y)
                            min.Z = Math.Min(min.Z, v.Position.Z)
                            max.X = Math.Max(max.X, v.Position.X)
                            max.Y = Math.Max(max.Y, v.Position.Y)
                            max.Z = Math.Max(max.Z, v.Position.Z)
                        Next
                    Next
                    w.WriteLine(My.Resources.T3DLadderBegin)
                    w.WriteLine(vbTab & vbTab & "Location=" & ToUnreal((min + max) / 2.0F).ToUnrealString)
                    ' Example: a ladder box 512 units along X gives a scale of 2 on that axis. ToUnreal
                    ' negates the Z extent that becomes Y.
                    Dim main As Vector = ToUnreal((max - min) / 256.0F)
                    ' Each of these two axes has a floor of 0.125, so a flat ladder does not get
                    ' zero scale; Z is left as is.
                    main.X = CType(Math.Max(0.125, main.X), Single)
                    main.Y = CType(Math.Max(0.125, -main.Y), Single)
                    w.WriteLine(vbTab & vbTab & "MainScale=(Scale=" & main.ToUnrealString & ",SheerAxis=SHEER_ZX)")

                    w.WriteLine(My.Resources.T3DLadderEnd)
                End If

                ' Location is the corner average, the same point ExportOneSurfOBJ centred this
                ' surface's mesh on, and the mesh and skin names match files written by the
                ' export.
                If s.IsBreakable Then
                    Dim avg As Vector = New Vector(0.0F, 0.0F, 0.0F)
                    Dim count As Integer = 0
                    For Each poly In s.iPolygons
                        Dim p As Map.Polygon = myMap.Polygons(poly)
                        For i As Integer = p.iVertIndices To p.iVertIndices + p.NumVerts - 1
                            Dim iVert As UInt16 = myMap.VertIndices(i)
                            Dim v As Map.Vertex = myMap.Verts(iVert)
                            avg += v.Position
                            count += 1
                        Next
                    Next
                    avg /= count

                    w.WriteLine(vbTab & "Begin Actor Class=BreakableWall Name=BreakableWall0")
                    If s.IsBreakableWithMine Then
                        w.WriteLine(vbTab & vbTab & "bHardToBreak=True") 'If it hadn't blown up in a mine, it was probably hard to break.
                    End If


                    w.WriteLine(vbTab & vbTab & "Location=" & ToUnreal(avg).ToUnrealString)
                    w.WriteLine(vbTab & vbTab & "Mesh=Mesh'BreakableWall" & iSurf & "SM'")
                    w.WriteLine(vbTab & vbTab & "Skin=Texture'Alpha_" & s.Texture & "_" & s.AlphaTexture & "'")
                    w.WriteLine(vbTab & vbTab & "BrokenSkin=Texture'Alpha_" & s.BrokenTexture & "_" & s.BrokenAlphaTexture & "'")
                    w.WriteLine(vbTab & "End Actor")
                End If
            Next

            w.WriteLine(My.Resources.T3DEnd)
        End Using
    End Sub

    ''' <summary>
    ''' Maps (x, y, z) to (x, -z, y), so map Y becomes Unreal's up axis; example: (10, 20, 30)
    ''' becomes (10, -30, 20).
    ''' </summary>
    Private Shared Function ToUnreal(ByVal loc As Vector) As Vector
        Return New Vector(loc.X, -loc.Z, loc.Y)
    End Function

    ''' <summary>
    ''' Keeps ASCII letters, digits, hyphen and underscore, maps the listed accented letters to
    ''' their base letter, and turns any other character into an underscore; example: "Kill zone ł"
    ''' becomes "Kill_zone_l".
    ''' </summary>
    Private Shared Function SanitizeUnrealName(ByVal name As String) As String
        Dim ret As New Text.StringBuilder
        For Each c As Char In name
            'Keep alphanumeric characters, replace others with underscore.
            If (Asc(c) >= 65 And Asc(c) <= 90) Or _
                (Asc(c) >= 97 And Asc(c) <= 122) Or _
                (Asc(c) >= 48 And Asc(c) <= 57) Or _
                c = "-" Or c = "_" Then
                ret.Append(c)
            ElseIf c = "ę" Then
                ret.Append("e")
            ElseIf c = "ó" Then
                ret.Append("o")
            ElseIf c = "ą" Then
                ret.Append("a")
            ElseIf c = "ś" Then
                ret.Append("s")
            ElseIf c = "ł" Then
                ret.Append("l")
            ElseIf c = "ż" Then
                ret.Append("z")
            ElseIf c = "ź" Then
                ret.Append("z")
            ElseIf c = "ć" Then
                ret.Append("c")
            ElseIf c = "ń" Then
                ret.Append("n")
            ElseIf c = "Ę" Then
                ret.Append("E")
            ElseIf c = "Ó" Then
                ret.Append("O")
            ElseIf c = "Ą" Then
                ret.Append("A")
            ElseIf c = "Ś" Then
                ret.Append("S")
            ElseIf c = "Ł" Then
                ret.Append("L")
            ElseIf c = "Ż" Then
                ret.Append("Z")
            ElseIf c = "Ź" Then
                ret.Append("Z")
            ElseIf c = "Ć" Then
                ret.Append("C")
            ElseIf c = "Ń" Then
                ret.Append("N")
            Else
                ret.Append("_")
            End If
        Next

        Return ret.ToString
    End Function


    ''' <summary>
    ''' Parses the text box into a new entity and puts it at the list position of the current one.
    ''' The index is taken before curEntity is replaced; if parsing throws, the list and curEntity
    ''' stay unchanged and the error is shown. Changes stay in memory until Save.
    ''' </summary>
    Private Sub btnApplyEntity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyEntity.Click
        Dim i As Integer = myEntities.Items.IndexOf(curEntity)
        Try
            curEntity = Entity.FromString(tbEntity.Text)
            myEntities.Items(i) = curEntity
        Catch ex As Exception
            MessageBox.Show("Invalid format. Details:" & vbNewLine & vbNewLine & ex.ToString, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the entities file to .bak only when no backup exists, so the backup keeps the file as
    ''' it was before the first save, then writes the list over the original.
    ''' </summary>
    Private Sub btnSaveEntities_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveEntities.Click
        Dim fn As String = Me.GetEntitiesPath
        Dim fnb As String = fn & ".bak"
        If IO.File.Exists(fn) = True And IO.File.Exists(fnb) = False Then
            IO.File.Copy(fn, fnb)
        End If
        myEntities.Save(fn)
    End Sub

    ''' <summary>
    ''' Only entity nodes carry a tag; moving the camera onto the entity makes it the nearest one
    ''' unless another entity shares its location and comes earlier in the list.
    ''' </summary>
    Private Sub tvEntities_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvEntities.AfterSelect
        If e.Node.Tag IsNot Nothing Then
            Dim ent As Entity = DirectCast(e.Node.Tag, Entity)
            myGLView.CameraPosition = ent.Location
            UpdateEntityInfo()
            UpdateView()
        End If
    End Sub
End Class
