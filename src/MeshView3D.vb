Imports System.Collections.Generic

Public Class MeshView3D

  'Reference to a mesh and animation
  Friend MyName As String
  Friend MyMesh As CHMMesh
  Friend MyAnim As CHSAnimation
  Friend MyTextures As List(Of CHTTexture)

  Private WithEvents myGLView As MeshGLViewControl

  ''' <summary>
  ''' The value of the mouse pointer when mouse capture is started
  ''' </summary>
  Private InitialMouseX, InitialMouseY As Integer

  ''' <summary>
  ''' The mouse pointer position in the previous frame
  ''' </summary>
  Private PrevMouseX, PrevMouseY As Integer

  ''' <summary>
  ''' The current mode of the camera movement
  ''' </summary>
  Public Enum CameraMovement
    None
    Left
    Right
    LeftRight
  End Enum
  Private CameraMoveMode As CameraMovement = CameraMovement.None

  ''' <summary>
  ''' Speed of camera rotation in degrees per pixel of mouse movement
  ''' </summary>
  Private RotationSpeed As Double = 0.18

  ''' <summary>
  ''' Camera movement speed as a ratio
  ''' </summary>
  Private MoveSpeed As Double = 4

  Public Sub New()
    InitializeComponent()
    AddHandler btnExportUnreal3d.Click, AddressOf btnExportUnreal3d_Click
  End Sub

  ''' <summary>
  ''' Sets the current camera mode according to the mouse buttons pressed
  ''' </summary>
  Sub SetCamModeFromMousePress(ByVal btn As MouseButtons)
    If btn = MouseButtons.Left Then
      ' Pressing the second button while the first is held switches to combined movement.
      If CameraMoveMode = CameraMovement.Right Then
        CameraMoveMode = CameraMovement.LeftRight
      Else
        CameraMoveMode = CameraMovement.Left
      End If
    ElseIf btn = MouseButtons.Right Then
      If CameraMoveMode = CameraMovement.Left Then
        CameraMoveMode = CameraMovement.LeftRight
      Else
        CameraMoveMode = CameraMovement.Right
      End If
    ElseIf btn = (MouseButtons.Left Or MouseButtons.Right) Then
      CameraMoveMode = CameraMovement.LeftRight
    ElseIf btn = MouseButtons.None Then
      CameraMoveMode = CameraMovement.None
    End If
  End Sub

  ''' <summary>
  ''' Sets the current camera mode after the mouse button has been released
  ''' </summary>
  Sub SetCamModeFromMouseRelease(ByVal btn As MouseButtons)
    ' Releasing one button of a pair keeps the mode of the button still held; any other release
    ' stops movement.
    If CameraMoveMode = CameraMovement.LeftRight Then
      If btn = MouseButtons.Left Then
        CameraMoveMode = CameraMovement.Right
      ElseIf btn = MouseButtons.Right Then
        CameraMoveMode = CameraMovement.Left
      End If
    Else
      CameraMoveMode = CameraMovement.None
    End If
  End Sub

  ''' <summary>
  ''' Warps the mouse to the other side of the screen if it left the preview area. This exists to work around the Windows XP bug with the mouse capture.
  ''' </summary>
  Sub WrapMouse()
    Dim mpos As Point = MousePosInPreview()
    Dim npos As Point = mpos
    ' A position at or past an edge moves by one full width or height, so the pointer reappears at
    ' the opposite edge.
    If mpos.X >= myGLView.Width Then
      npos.X -= myGLView.Width
    ElseIf mpos.X < 0 Then
      npos.X += myGLView.Width
    End If
    If mpos.Y >= myGLView.Height Then
      npos.Y -= myGLView.Height
    ElseIf mpos.Y < 0 Then
      npos.Y += myGLView.Height
    End If
    PrevMouseX += npos.X - mpos.X
    PrevMouseY += npos.Y - mpos.Y
    ' Mono reports a move even for a warp to the same point, which would call this again at once.
    If npos <> mpos Then SetMousePosition(npos)
  End Sub

  ''' <summary>
  ''' Sets the cursor position to the given point in the preview
  ''' </summary>
  Sub SetMousePosition(ByVal pos As Point)
    Cursor.Position = myGLView.PointToScreen(pos)
  End Sub

  ''' <summary>
  ''' Returns the current position of the mouse pointer in the preview
  ''' </summary>
  Function MousePosInPreview() As Point
    Return myGLView.PointToClient(Cursor.Position)
  End Function

  Function DegToRad(ByVal angle As Double) As Double
    ' Example: 180 degrees gives π.
    Return angle / 360 * 2 * Math.PI
  End Function

  Private GridAccumulator As Single

  ''' <summary>
  ''' Called when the mouse is pressed inside the preview area
  ''' </summary>
  Private Sub myGLView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myGLView.MouseDown
    InitialMouseX = e.X
    InitialMouseY = e.Y
    PrevMouseX = e.X
    PrevMouseY = e.Y
    GridAccumulator = 0 'no matter which mouse button is pressed first, the accumulator is reset
    SetCamModeFromMousePress(e.Button)
    UpdateView()
  End Sub

  ''' <summary>
  ''' Called when one of the mouse buttons is released
  ''' </summary>
  Private Sub myGLView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myGLView.MouseUp
    SetCamModeFromMouseRelease(e.Button)
  End Sub

  ''' <summary>
  ''' Called when the mouse is moved inside the preview area
  ''' </summary>
  Private Sub myGLView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myGLView.MouseMove
    ' If no button is reported, the mode is reset, which recovers from a missed MouseUp.
    If e.Button = MouseButtons.None Then
      CameraMoveMode = CameraMovement.None
    End If
    Dim RelX As Integer = e.X - PrevMouseX
    Dim RelY As Integer = e.Y - PrevMouseY
    Select Case CameraMoveMode
      Case CameraMovement.Right
        myGLView.CameraRotationH -= RelX * RotationSpeed
        myGLView.CameraRotationV -= RelY * RotationSpeed
        ' Pitch is clamped to ±90 degrees so the camera cannot flip over the top.
        myGLView.CameraRotationV = Math.Max(-90, Math.Min(90, myGLView.CameraRotationV))
        UpdateView()
      Case CameraMovement.Left
        myGLView.CameraRotationH -= RelX * RotationSpeed
        Dim Fwd As Vector
        ' Only X and Z are set, so movement stays horizontal. Example: at heading 0 the forward
        ' vector is (cos 90°, sin 90°) = (0, 1), which is along +Z.
        Fwd.X = Math.Cos(DegToRad(-myGLView.CameraRotationH + 90))
        Fwd.Z = Math.Sin(DegToRad(-myGLView.CameraRotationH + 90))
        Fwd *= RelY
        Fwd *= MoveSpeed
        myGLView.CameraPosition += Fwd
        UpdateView()
      Case CameraMovement.LeftRight
        myGLView.CameraPosition.Y -= RelY * MoveSpeed 'moves the camera up or down
        Dim Side As Vector
        ' This vector is perpendicular to the forward vector. At heading 0 it is (1, 0), which is
        ' along +X.
        Side.X = Math.Cos(DegToRad(-myGLView.CameraRotationH))
        Side.Z = Math.Sin(DegToRad(-myGLView.CameraRotationH))
        Side *= RelX
        Side *= MoveSpeed
        myGLView.CameraPosition += Side

        UpdateView()
    End Select
    PrevMouseX = e.X
    PrevMouseY = e.Y
    ' Wrapping comes after this move's delta, and shifts the previous position it just set.
    If (CameraMoveMode <> CameraMovement.None) Then
      WrapMouse()
    End If
  End Sub

  ''' <summary>
  ''' Opens this form to show a mesh and its animation
  ''' </summary>
  ''' <param name="caption">The name to show in the form's title</param>
  Friend Shared Sub OpenFor(ByVal caption As String, ByVal mesh As CHMMesh, ByVal animation As CHSAnimation, ByVal textures As List(Of CHTTexture))
    Dim frm As New MeshView3D
    frm.MyName = caption
    frm.MyMesh = mesh
    frm.MyAnim = animation
    frm.MyTextures = textures
    frm.labCurFrame.Text = 0
    frm.labNumFrames.Text = animation.Bones(0).Frames.Count
    ' The frame count comes from bone 0, so every bone is expected to have at least that many
    ' frames.
    frm.trbFrame.Maximum = animation.Bones(0).Frames.Count - 1
    frm.Text = caption & " - Pył Reader"
    ' This blocks until the viewer is closed.
    frm.ShowDialog()
  End Sub

  Private Sub MeshView3D_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    'create and setup GLView
    myGLView = New MeshGLViewControl()
    myGLView.Dock = DockStyle.Fill
    myGLView.Parent = GLPanel
    myGLView.myForm = Me
  End Sub

  Private Sub UpdateView()
    ' The GL control is only created in Shown, so earlier calls are ignored.
    If myGLView Is Nothing Then Exit Sub
    myGLView.glDraw()
    myGLView.Refresh()
  End Sub

  Private Sub MeshView3D_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' The timer is stopped before the control is disposed, because each tick changes the frame and
    ' triggers a redraw.
    AnimTimer.Stop()
    myGLView.Dispose()
  End Sub

  Private Sub AnimTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnimTimer.Tick
    ' Playback wraps to frame 0 after Maximum. Setting Value raises ValueChanged, which redraws
    ' the view.
    trbFrame.Value = (trbFrame.Value + 1) Mod (trbFrame.Maximum + 1)
  End Sub


  Private Sub cbPlay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPlay.CheckedChanged
    If cbPlay.Checked Then
      AnimTimer.Start()
    Else
      AnimTimer.Stop()
    End If
  End Sub

  Private Sub trbFrame_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trbFrame.ValueChanged
    labCurFrame.Text = trbFrame.Value
    UpdateView()
  End Sub

  Private Sub cbIncludeUntexturedPolys_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIncludeUntexturedPolys.CheckedChanged
    UpdateView()
  End Sub

  '======================================================================================================
  '== EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT ==
  '== EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT ==
  '== EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT EXPORT ==
  '======================================================================================================

  Private Sub btnExportCurrentFrame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportCurrentFrame.Click
    Dim frame As Integer = trbFrame.Value
    ExportOBJDlg.FileName = MyName & "_" & frame
    If ExportOBJDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
      ExportOBJFrame(ExportOBJDlg.FileName, MyMesh, MyAnim, MyTextures, frame, cbIncludeUntexturedPolys.Checked)
    End If
  End Sub

  Private Sub btnExportEntireMesh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportEntireMesh.Click
    If ExportEntirelyDlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
    ' All output goes into a subdirectory named after the mesh.
    Dim basepath As String = IO.Path.Combine(ExportEntirelyDlg.SelectedPath, MyName)
    IO.Directory.CreateDirectory(basepath)
    For Each tex As CHTTexture In MyTextures
      tex.Bitmap.Save(IO.Path.Combine(basepath, tex.Name & ".png"))
    Next

    Dim IncludeUntextured As Boolean = cbIncludeUntexturedPolys.Checked
    ' As in OpenFor, bone 0 decides how many frames are exported.
    For n As Integer = 0 To MyAnim.Bones(0).Frames.Count - 1
      ExportOBJFrame(basepath & "\" & MyName & "_" & n & ".OBJ", MyMesh, MyAnim, MyTextures, n, IncludeUntextured)
    Next
  End Sub

  ''' <summary>
  ''' Export a complete frame of the given mesh to an OBJ file
  ''' </summary>
  ''' <param name="file">The output file to use</param>
  ''' <param name="mesh">A mesh</param>
  ''' <param name="animation">An animation for the given mesh</param>
  ''' <param name="iFrame">The index of the frame to export</param>
  ''' <param name="includeUntextured">If True, includes polygons that have no textures in the file.</param>
  Private Shared Sub ExportOBJFrame(ByVal file As String, ByVal mesh As CHMMesh, ByVal animation As CHSAnimation, ByVal textures As List(Of CHTTexture), ByVal iFrame As Integer, ByVal includeUntextured As Boolean)
    Using writer As New IO.StreamWriter(file)
      With writer
        ' Lines end with LF only, whatever the platform default is.
        .NewLine = vbLf
        Dim v As Integer = 0
        Dim f As Integer = 0
        Dim ngroup As Integer = 0
        For Each bone As CHSBone In animation.Bones

          'Write the bone's layout for this frame
          .WriteLine("o " & bone.Name)
          ' An animation bone that the mesh lacks has no vertices or polygons to write.
          Dim mbone As CHMBone = If(mesh.Bones.Find(Function(x) x.Name = bone.Name), New CHMBone)
          ' iFrame must be a valid frame index for every bone.
          Dim frame As CHSFrame = bone.Frames(iFrame)
          For Each vtx As CHMVertex In mbone.Vertices
            ' The vertex is rotated by the frame matrix first, then translated by the frame
            ' position.
            Dim pos As Vector = frame.Matrix.ApplyTo(vtx.Position) + frame.Position
            ' Negating X mirrors the model; the face winding is reversed to match.
            .WriteLine("v " & Utils.NumToStr(-pos.X) & " " & Utils.NumToStr(pos.Y) & " " & Utils.NumToStr(pos.Z))
          Next

          'Texture map coordinates
          For Each ply As CHMPoly In mbone.Polys
            Dim uScale, vScale As Single
            uScale = 1 / 256
            vScale = 1 / 256
            ' iTexture indexes this bone's own texture name list; an empty name marks an
            ' untextured poly.
            Dim texName As String = mbone.Textures(ply.iTexture)
            Dim texture As CHTTexture = textures.Find(Function(x) x.Name = texName)
            If Not texture Is Nothing Then
              ' UV values are divided by the texture size and by 256. Example: U = 16384 on a
              ' 128-wide texture gives 16384 / 128 / 256 = 0.5. If no texture matches the name,
              ' only the division by 256 applies.
              uScale = 1 / texture.Bitmap.Width / 256
              vScale = 1 / texture.Bitmap.Height / 256
            End If
            ' 1 - v flips the vertical axis, because OBJ texture space has v = 0 at the bottom.
            .WriteLine("vt " & Utils.NumToStr(ply.U1 * uScale) & " " & Utils.NumToStr(1 - ply.V1 * vScale))
            .WriteLine("vt " & Utils.NumToStr(ply.U2 * uScale) & " " & Utils.NumToStr(1 - ply.V2 * vScale))
            .WriteLine("vt " & Utils.NumToStr(ply.U3 * uScale) & " " & Utils.NumToStr(1 - ply.V3 * vScale))
          Next

          'Draw the polys
          Dim LastTex As String = ""
          For i As Integer = 0 To mbone.Polys.Count - 1
            Dim ply As CHMPoly = mbone.Polys(i)
            Dim tex As String = mbone.Textures(ply.iTexture)

            If tex = "" And Not includeUntextured Then
              'Skip untextured polygon
            Else
              'Create a new group if needed
              If i = 0 OrElse tex <> LastTex Then
                ' The group counter is shared by all bones so group names stay unique within the
                ' file.
                .WriteLine("g Group" & ngroup)
                ngroup += 1

                'Set the material of all following polys
                .WriteLine("usemtl " & tex)
              End If
              ' Vertices are written in reverse order (3, 2, 1) because X is negated when writing
              ' positions, and mirroring flips the winding. OBJ indices are 1-based and count
              ' across the whole file, hence 1 + v. The vt index uses i rather than a count of
              ' written faces because every poly writes three vt lines, even skipped ones.
              ' Example: if earlier bones had 10 polys (f = 30), poly i = 2 uses vt 37, 38 and 39.
              .WriteLine("f " & 1 + v + ply.iVert3 & "/" & f + i * 3 + 3 & "/ " & 1 + v + ply.iVert2 & "/" & f + i * 3 + 2 & "/ " & 1 + v + ply.iVert1 & "/" & f + i * 3 + 1 & "/")
            End If
            LastTex = tex
          Next

          'All values past this point are relative
          v += mbone.Vertices.Count
          f += mbone.Polys.Count * 3
        Next
      End With
    End Using
  End Sub

  Private Sub btnExportUnreal3d_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If ExportUnrealDlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
    ExportUnreal3d(ExportUnrealDlg.SelectedPath, MyName, MyMesh, MyAnim, MyTextures, cbIncludeUntexturedPolys.Checked)
  End Sub

  ''' <summary>
  ''' Writes the textures as PNG and the mesh as an Unreal vertex-animated model (name_d.3d with
  ''' the triangles, name_a.3d with every frame's vertices), placed as ExportOBJFrame places them.
  ''' </summary>
  Private Shared Sub ExportUnreal3d(ByVal folder As String, ByVal name As String, ByVal mesh As CHMMesh, ByVal animation As CHSAnimation, ByVal textures As List(Of CHTTexture), ByVal includeUntextured As Boolean)
    For Each tex As CHTTexture In textures
      tex.Bitmap.Save(IO.Path.Combine(folder, tex.Name & ".png"))
    Next

    ' As in OpenFor, bone 0 decides how many frames there are.
    Dim numFrames As Integer = animation.Bones(0).Frames.Count
    Dim mbones As New List(Of CHMBone)
    Dim numVerts As Integer = 0
    For Each bone As CHSBone In animation.Bones
      Dim mbone As CHMBone = If(mesh.Bones.Find(Function(x) x.Name = bone.Name), New CHMBone)
      mbones.Add(mbone)
      numVerts += mbone.Vertices.Count
    Next

    Dim model As New UnModel.Model
    model.AllocVerts(numFrames, numVerts)
    ' Vertex numbers count on from the vertices of the bones before.
    Dim v As Integer = 0
    For iBone As Integer = 0 To animation.Bones.Count - 1
      Dim mbone As CHMBone = mbones(iBone)
      For iFrame As Integer = 0 To numFrames - 1
        Dim frame As CHSFrame = animation.Bones(iBone).Frames(iFrame)
        For i As Integer = 0 To mbone.Vertices.Count - 1
          Dim pos As Vector = frame.Matrix.ApplyTo(mbone.Vertices(i).Position) + frame.Position
          model.SetVert(iFrame, v + i, New Vector(-pos.X, pos.Y, pos.Z))
        Next
      Next

      For Each ply As CHMPoly In mbone.Polys
        Dim texName As String = mbone.Textures(ply.iTexture)
        If texName = "" And Not includeUntextured Then Continue For
        Dim itex As Integer = textures.FindIndex(Function(x) x.Name = texName)
        Dim uScale As Single = 1 / 256
        Dim vScale As Single = 1 / 256
        If itex <> -1 Then
          uScale = 1 / textures(itex).Bitmap.Width / 256
          vScale = 1 / textures(itex).Bitmap.Height / 256
        End If
        Dim tri As UnModel.Triangle
        tri.Vert1 = v + ply.iVert1
        tri.Vert2 = v + ply.iVert2
        tri.Vert3 = v + ply.iVert3
        tri.UV1 = New UnModel.UV(CramUV(ply.U1 * uScale), CramUV(1 - ply.V1 * vScale))
        tri.UV2 = New UnModel.UV(CramUV(ply.U2 * uScale), CramUV(1 - ply.V2 * vScale))
        tri.UV3 = New UnModel.UV(CramUV(ply.U3 * uScale), CramUV(1 - ply.V3 * vScale))
        ' A polygon whose texture is not in the set uses the first one.
        tri.TextureNum = Math.Max(itex, 0)
        model.PolyList.Add(tri)
      Next
      v += mbone.Vertices.Count
    Next

    model.Save(IO.Path.Combine(folder, name & "_d.3d"), IO.Path.Combine(folder, name & "_a.3d"))
  End Sub

  Private Shared Function CramUV(ByVal a As Single) As Single
    'Move the number slightly away from the switchover point
    a *= 0.99609375

    ' The result is always in [0, 1), and negatives wrap. Example: -0.25 is scaled to
    ' -0.2490234375 and returns 0.7509765625.
    Return a - Math.Floor(a)
  End Function

  Private Sub cbSimulateUnreal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSimulateUnreal.CheckedChanged
    UpdateView()
  End Sub
End Class
