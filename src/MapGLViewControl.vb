' Renders a loaded map in 3D inside an OpenGL control: textures come from a .GFX collection beside
' the map, polygons are compiled into one display list batched by texture through FastGL, and each
' frame draws a background grid, that list and coloured cubes for entities. The Textures
' dictionary, the display list handle and the camera fields are shared across these steps, and
' glDraw and GetSurfaceAtPoint build the same view matrix from the camera. LoadTextures has to run
' before PrecacheGeometry, because compiling looks each surface's texture up by key and the
' dictionary indexer throws on a missing one. Picking redraws the polygons with surface indices
' encoded as colours and reads back one pixel.
Imports System.IO
Imports CsGL.OpenGL

Public Class MapGLViewControl
    Inherits OpenGLControl

    Friend myForm As MapView3D

    ''' <summary>
    ''' Keeps the decoded bitmap alongside the GL texture made from it.
    ''' </summary>
    Public Structure TextureInfo
        Public Bitmap As Bitmap
        Public Texture As OpenGLTexture2D
    End Structure

    ' Texture handles for all level textures
    Friend Textures As New Dictionary(Of Integer, TextureInfo)

    ' Display list handles for the level geometry
    Private LevelGeometryDisplayList As UInt32

    ' Position and tilt of the model view camera
    Friend CameraPosition As Vector
    Friend CameraRotationH As Single
    Friend CameraRotationV As Single


    Protected Overrides Sub InitGLContext()
        'The base method here references wgl* extensions and as such will be hard-linked to OpenGL32.dll and
        'hence always fail; so we won't call it

        ' Enable backface culling and smooth shading
        GL.glEnable(GL.GL_CULL_FACE)
        GL.glShadeModel(GL.GL_SMOOTH)

        ' Set up the clear color for the color and depth buffers
        GL.glClearColor(0.5F, 0.5F, 0.5F, 0.5F)
        GL.glClearDepth(1.0)

        ' Enable the depth test
        GL.glEnable(GL.GL_DEPTH_TEST)
        ' LEQUAL lets a fragment at exactly the stored depth pass, so later draws at equal depth
        ' still show.
        GL.glDepthFunc(GL.GL_LEQUAL)

        ' Request best perspective correction
        GL.glHint(GL.GL_PERSPECTIVE_CORRECTION_HINT, GL.GL_NICEST)
    End Sub


    ''' <summary>
    ''' Frees the one display list that PrecacheGeometry generates.
    ''' </summary>
    Protected Overrides Sub DisposeContext()
        MyBase.DisposeContext()
        GL.glDeleteLists(LevelGeometryDisplayList, 1)
    End Sub

    ''' <summary>
    ''' Tries a .GFX with the map's own base name first, so levels\L1.MAP gives levels\L1.GFX, then
    ''' MAP.GFX in the same folder; an empty string is returned when neither exists.
    ''' </summary>
    Private Function GetTexturesFile() As String
        Dim levelTextures As String = Path.ChangeExtension(Me.myForm.myMapPath, ".GFX")
        Dim mapTextures As String
        If File.Exists(levelTextures) Then
            Return levelTextures
        Else
            mapTextures = Path.GetDirectoryName(Me.myForm.myMapPath) + "\MAP.GFX"
            If File.Exists(mapTextures) Then
                Return mapTextures
            End If
        End If
        Return ""
    End Function


    ' Loads or reloads all OpenGL textures.
    Friend Sub LoadTextures()
        Dim texfile As CollFile = New CollFile(GetTexturesFile())
        ' A reload replaces the textures loaded before.
        Me.Textures.Clear()
        For Each asset As PylAsset In texfile.Assets
            ' Asset names are split on dots into flags and the texture index, which keys the
            ' texture dictionary; CInt throws if either is not numeric.
            Dim bits As String() = asset.Name.Split("."c)
            ' A name such as "3.17" gives flags 3 and baseIndex 17; any parts after the second dot
            ' are ignored.
            Dim flags As Integer = CInt(bits(0))
            Dim baseIndex As Integer = CInt(bits(1))
            Dim bitmap As Bitmap = asset.ToBitmap()
            Dim tex As OpenGLTexture2D = New OpenGLTexture2D(bitmap, OpenGLTexture2D.Tex2DType.RGBA)

            tex.Bind()
            ' Trilinear filtering when the texture is shrunk, plain linear when it is enlarged.
            GL.glTexParameteri(GL.GL_TEXTURE_2D, GL.GL_TEXTURE_MIN_FILTER, GL.GL_LINEAR_MIPMAP_LINEAR)
            GL.glTexParameteri(GL.GL_TEXTURE_2D, GL.GL_TEXTURE_MAG_FILTER, GL.GL_LINEAR)

            ' The first asset with a given index is kept; later ones with the same index are not
            ' stored.
            If Not Me.Textures.ContainsKey(baseIndex) Then
                Me.Textures.Add(baseIndex, New TextureInfo() With {.Texture = tex, .Bitmap = bitmap})
            End If
        Next
    End Sub


    ' Precaches all level geometry into a display list, grouped by texture.
    Friend Sub PrecacheGeometry()
        ' Map polygons share vertices so won’t map 1:1 with texture coordinates; therefore we’ll have to use
        ' OpenGL immediate mode

        If Me.LevelGeometryDisplayList = 0 Then
            ' The handle is generated once and reused, so precaching again recompiles into the
            ' same list and replaces its contents.
            Me.LevelGeometryDisplayList = GL.glGenLists(1)
        End If
        ' GL_COMPILE records without executing; the GL calls FastGL.EndDrawing makes are what end
        ' up in the list.
        GL.glNewList(Me.LevelGeometryDisplayList, GL.GL_COMPILE)

        FastGL.BeginDrawing()

        For Each poly As PylReader.Map.Polygon In Me.myForm.myMap.Polygons
            Dim surf As PylReader.Map.Surface = Me.myForm.myMap.Surfaces(poly.iSurf)

            ' Dividing by the squared length makes the dot product the position's coordinate in
            ' multiples of the axis: with TextureU (2,0,0) and a vertex at x=10, uVec is (0.5,0,0)
            ' and u is 5.
            Dim uVec As Vector = surf.TextureU / Math.Pow(surf.TextureU.Length, 2)
            Dim vVec As Vector = surf.TextureV / Math.Pow(surf.TextureV.Length, 2)
            Dim uNeutral As Single = Vector.Dot(uVec, surf.Origin)
            Dim vNeutral As Single = Vector.Dot(vVec, surf.Origin)

            ' Surfaces with this texture value are untextured; a Nothing texture leaves FastGL
            ' without a group, so their polygons are dropped and not drawn.
            If surf.Texture <> &HFFFFFFFF Then
                Dim pylTex As TextureInfo = Me.Textures(surf.Texture)
                FastGL.SetTexture(pylTex.Texture)
            Else
                FastGL.SetTexture(Nothing)
            End If

            FastGL.BeginPolygon()

            ' A polygon's vertices are a contiguous run of VertIndices starting at iVertIndices,
            ' each entry pointing into the shared Verts array.
            For index As Integer = poly.iVertIndices To poly.iVertIndices + poly.NumVerts - 1
                Dim vert As Vector = Me.myForm.myMap.Verts(Me.myForm.myMap.VertIndices(index)).Position
                Dim u As Single = Vector.Dot(uVec, vert)
                Dim v As Single = Vector.Dot(vVec, vert)
                ' Shifts by the origin's projection and the pan, then normalizes by the texture
                ' size: with origin at zero, no pan and width 64, u of 5 becomes 5/64. TexCoord
                ' must come before Vertex because Vertex captures the current coordinates.
                FastGL.TexCoord((u - uNeutral + surf.PanU) / surf.TextureWidth, (v - vNeutral + surf.PanV) / surf.TextureHeight)
                FastGL.Vertex(vert.X, vert.Y, vert.Z)
            Next
            FastGL.EndPolygon()
        Next

        FastGL.EndDrawing()

        GL.glEndList()
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        Dim sz As Size = Me.Size

        GL.glMatrixMode(GL.GL_PROJECTION)
        GL.glLoadIdentity()
        ' 90 degree vertical field of view, near plane 1 and far plane 65536; both draw paths
        ' reload the modelview matrix themselves.
        GLU.gluPerspective(90, sz.Width / sz.Height, 1, 65536)

        GL.glMatrixMode(GL.GL_MODELVIEW)
        GL.glLoadIdentity()
    End Sub

    ''' <summary>
    ''' Draws a single segment in the given colour; the overload below unpacks vectors into it.
    ''' </summary>
    Private Sub DrawLine3D(x1 As Single, y1 As Single, z1 As Single, x2 As Single, y2 As Single, z2 As Single, col As Color)
        GL.glBegin(GL.GL_LINES)
        GL.glColor3ub(col.R, col.G, col.B)
        GL.glVertex3f(x1, y1, z1)
        GL.glVertex3f(x2, y2, z2)
        GL.glEnd()
    End Sub
    Private Sub DrawLine3D(v1 As Vector, v2 As Vector, col As Color)
        DrawLine3D(v1.X, v1.Y, v1.Z, v2.X, v2.Y, v2.Z, col)
    End Sub

    ''' <summary>
    ''' Draws each of the 12 edges of the axis-aligned box with corners v1 and v2 once, as 24
    ''' GL_LINES vertices, in the current colour.
    ''' </summary>
    Private Sub DrawWireBox(v1 As Vector, v2 As Vector)
        GL.glBegin(GL.GL_LINES)
        GL.glVertex3f(v1.X, v1.Y, v1.Z)
        GL.glVertex3f(v2.X, v1.Y, v1.Z)
        GL.glVertex3f(v1.X, v1.Y, v1.Z)
        GL.glVertex3f(v1.X, v2.Y, v1.Z)
        GL.glVertex3f(v1.X, v1.Y, v1.Z)
        GL.glVertex3f(v1.X, v1.Y, v2.Z)

        GL.glVertex3f(v2.X, v2.Y, v2.Z)
        GL.glVertex3f(v1.X, v2.Y, v2.Z)
        GL.glVertex3f(v2.X, v2.Y, v2.Z)
        GL.glVertex3f(v2.X, v1.Y, v2.Z)
        GL.glVertex3f(v2.X, v2.Y, v2.Z)
        GL.glVertex3f(v2.X, v2.Y, v1.Z)

        GL.glVertex3f(v2.X, v1.Y, v1.Z)
        GL.glVertex3f(v2.X, v2.Y, v1.Z)
        GL.glVertex3f(v2.X, v1.Y, v1.Z)
        GL.glVertex3f(v2.X, v1.Y, v2.Z)
        GL.glVertex3f(v1.X, v1.Y, v2.Z)
        GL.glVertex3f(v1.X, v2.Y, v2.Z)

        GL.glVertex3f(v1.X, v1.Y, v2.Z)
        GL.glVertex3f(v2.X, v1.Y, v2.Z)

        GL.glVertex3f(v1.X, v2.Y, v1.Z)
        GL.glVertex3f(v2.X, v2.Y, v1.Z)
        GL.glVertex3f(v1.X, v2.Y, v1.Z)
        GL.glVertex3f(v1.X, v2.Y, v2.Z)
        GL.glEnd()
    End Sub

    Private Sub DrawBackgroundGrid()
        Dim a As New Vector(), b As New Vector()
        ' Lines every 1024 units from -32768 to 32768 give 65 lines per axis, one of them at 0.
        Const spacing As Int32 = 128 * 8

        Dim col1 As Color = Color.FromArgb(48, 48, 48)
        Dim col2 As Color = Color.FromArgb(96, 96, 96)

        ' Unbinding the texture makes the grid lines draw in flat colour.
        GL.glBindTexture(GL.GL_TEXTURE_2D, 0)
        GL.glColor3ub(96, 96, 96)
        GLUT.glutWireCube(32768 * 2)

        For x As Int32 = -32768 To 32768 Step spacing
            a.X = x : b.X = x
            a.Z = -32768 : b.Z = 32768
            ' The line through zero uses the darker colour, marking the axes.
            Me.DrawLine3D(a, b, If(x = 0, col1, col2))
            a.X = -32768 : b.X = 32768
            a.Z = x : b.Z = x
            Me.DrawLine3D(a, b, If(x = 0, col1, col2))
        Next
    End Sub

    ''' <summary>
    ''' Returns the surface index under a window point, or -1 on background: the cleared black reads
    ''' as 0, and 0 minus 1 is -1. Dithering, lighting, blending, texturing and smooth shading are
    ''' turned off so each pixel keeps the exact colour written.
    ''' </summary>
    Public Function GetSurfaceAtPoint(pos As Drawing.Point) As Integer
        ' Disable features
        GL.glDisable(GL.GL_BLEND)
        GL.glDisable(GL.GL_DITHER)
        GL.glDisable(GL.GL_FOG)
        GL.glDisable(GL.GL_LIGHTING)
        GL.glDisable(GL.GL_TEXTURE_1D)
        GL.glDisable(GL.GL_TEXTURE_2D)
        GL.glDisable(GL.GL_TEXTURE_3D)
        GL.glShadeModel(GL.GL_FLAT)

        ' Set up the clear color
        GL.glClearColor(0.0F, 0.0F, 0.0F, 1.0F)

        ' Clear back buffer and depth buffer
        GL.glClear(GL.GL_COLOR_BUFFER_BIT Or GL.GL_DEPTH_BUFFER_BIT)

        ' Initialize the model view matrix
        GL.glMatrixMode(GL.GL_MODELVIEW)
        GL.glLoadIdentity()
        GL.glRotatef(-Me.CameraRotationV, 1.0F, 0.0F, 0.0F)
        GL.glRotatef(-Me.CameraRotationH, 0.0F, 1.0F, 0.0F)
        ' This transform must match glDraw's, or the pick would land on a different surface than
        ' the one shown.
        GL.glTranslatef(Me.CameraPosition.X, -Me.CameraPosition.Y, -Me.CameraPosition.Z)
        GL.glScalef(-1.0F, 1.0F, 1.0F)

        ' Render the level geometry with each surface index encoded as a color
        GL.glFrontFace(GL.GL_CCW)
        For Each poly As PylReader.Map.Polygon In Me.myForm.myMap.Polygons
            Dim pind As Int32 = poly.iSurf + 1
            ' iSurf plus one is split into the red, green and blue bytes: iSurf 300 gives 301 =
            ' &H12D, so the colour is (&H2D, &H01, 0). That leaves zero for background and allows
            ' up to 2^24-1 surfaces.
            GL.glColor3ub(pind And &HFF, (pind >> 8) And &HFF, (pind >> 16) And &HFF)
            GL.glBegin(GL.GL_TRIANGLE_FAN)
            For index As Int32 = poly.iVertIndices To poly.iVertIndices + poly.NumVerts - 1
                Dim vert As Vector = Me.myForm.myMap.Verts(Me.myForm.myMap.VertIndices(index)).Position
                GL.glVertex3f(vert.X, vert.Y, vert.Z)
            Next
            GL.glEnd()
        Next
        GL.glFlush()

        Dim r(3) As Byte
        ' GL's window origin is bottom-left, so the row is flipped; the buffer holds four bytes
        ' and the read writes three.
        GL.glReadPixels(pos.X, Me.Height - 1 - pos.Y, 1, 1, GL.GL_RGB, GL.GL_UNSIGNED_BYTE, r)
        ' Reassembles the three bytes and removes the offset of one added when drawing.
        Return (r(0) Or (CInt(r(1)) << 8) Or (CInt(r(2)) << 16)) - 1
    End Function

    ''' <summary>
    ''' Frame order is grid, depth clear, cached level geometry, then entities, all from the camera
    ''' transform set up here.
    ''' </summary>
    Public Overrides Sub glDraw()
        GL.glDisable(GL.GL_BLEND)
        GL.glDepthMask(GL.GL_TRUE)

        ' Set up the clear color
        GL.glClearColor(0.5F, 0.5F, 0.5F, 1.0F)

        ' Clear back buffer and depth buffer
        GL.glClear(GL.GL_COLOR_BUFFER_BIT Or GL.GL_DEPTH_BUFFER_BIT)

        ' Initialize the model view matrix
        GL.glMatrixMode(GL.GL_MODELVIEW)
        GL.glLoadIdentity()
        GL.glRotatef(-Me.CameraRotationV, 1.0F, 0.0F, 0.0F)
        GL.glRotatef(-Me.CameraRotationH, 0.0F, 1.0F, 0.0F)
        GL.glTranslatef(Me.CameraPosition.X, -Me.CameraPosition.Y, -Me.CameraPosition.Z)
        GL.glScalef(-1.0F, 1.0F, 1.0F)

        ' Render the background grid
        Me.DrawBackgroundGrid()

        ' Clear the depth buffer so the level draws over the background grid
        GL.glClear(GL.GL_DEPTH_BUFFER_BIT)

        GL.glEnable(GL.GL_TEXTURE_2D)

        ' Render the level geometry
        GL.glColor3f(1.0F, 1.0F, 1.0F)
        GL.glFrontFace(GL.GL_CCW)
        ' Replays the texture-batched fans compiled by PrecacheGeometry.
        GL.glCallList(Me.LevelGeometryDisplayList)

        ' Render entities
        GL.glDisable(GL.GL_TEXTURE_2D)
        ' The clockwise front face applies to the entity cubes and zone boxes that follow; with
        ' culling on, this choice decides which of their faces are kept.
        GL.glFrontFace(GL.GL_CW)

        For Each ent As Entity In Me.myForm.myEntities.Items
            ' Entity types without a case keep whatever colour was last set.
            Select Case ent.Type
                Case Entity.EType.Sope
                    GL.glColor3f(0.5F, 0.25F, 0.0F)
                Case Entity.EType.LevelManager
                    GL.glColor3f(1.0F, 1.0F, 0.0F)
                Case Entity.EType.Zone
                    GL.glColor3f(1.0F, 0.0F, 1.0F)
                Case Entity.EType.LEVEL_MUSIC_SOURCE
                    GL.glColor3f(1.0F, 0.5F, 1.0F)
                Case Entity.EType.LEVEL_SPEECH_SOURCE
                    GL.glColor3f(0.0F, 0.0F, 1.0F)
                Case Entity.EType.LEVEL_TIMER
                    GL.glColor3f(0.5F, 0.5F, 1.0F)
                Case Entity.EType.Door
                    GL.glColor3f(1.0F, 1.0F, 1.0F)
                Case Entity.EType.Bulb
                    GL.glColor3f(0.75F, 0.75F, 0.75F)
                Case Entity.EType.Trash
                    GL.glColor3f(0.0F, 1.0F, 1.0F)
                Case Entity.EType.Switch
                    GL.glColor3f(0.972549F, 0.7882353F, 0.654902F)
                Case Entity.EType.QILF
                    GL.glColor3f(0.0F, 0.5F, 0.0F)
                Case Entity.EType.Elevator
                    GL.glColor3f(0.0F, 0.0F, 0.0F)
                Case Entity.EType.Scene
                    GL.glColor3f(0.5F, 0.75F, 1.0F)
                Case Entity.EType.Steam
                    GL.glColor3f(0.0F, 1.0F, 0.0F)
                Case Entity.EType.Part
                    GL.glColor3f(0.5F, 0.5F, 0.0F)
                Case Entity.EType.Rod
                    GL.glColor3f(0.0F, 1.0F, 0.5F)
            End Select

            GL.glPushMatrix()
            GL.glTranslatef(ent.Location.X, ent.Location.Y, ent.Location.Z)

            ' A 16-unit cube centred on the entity's location.
            GLUT.glutSolidCube(16)

            GL.glPopMatrix()

            ' Zones also outline each of their bounds as a wire box in a fixed colour.
            If ent.Type = Entity.EType.Zone Then
                Dim zoneEntity As Zone = DirectCast(ent, Zone)
                GL.glColor3f(0.0F, 1.0F, 0.5F)
                For Each zb As Zone.Bound In zoneEntity.Bounds
                    DrawWireBox(zb.Min, zb.Max)
                Next
            End If
        Next

        GL.glFlush()
    End Sub
End Class


''' <summary>
''' Collects immediate-mode-style polygon calls and replays them grouped by texture, so each texture
''' is bound once per batch. All state is shared, so calls must follow BeginDrawing, then
''' SetTexture, BeginPolygon, TexCoord and Vertex pairs and EndPolygon per polygon, then EndDrawing.
''' </summary>
Friend NotInheritable Class FastGL
    Private Sub New()
    End Sub

    Private Class Polygon
        Public Wedges As List(Of Wedge)
        Public Sub New()
            Wedges = New List(Of Wedge)()
        End Sub
    End Class

    ''' <summary>
    ''' One polygon corner with the texture coordinates that were current when it was added.
    ''' </summary>
    Private Structure Wedge
        Public U As Single, V As Single
        Public X As Single, Y As Single, Z As Single
    End Structure

    ''' <summary>
    ''' Polygons per texture; CurGroup points at the list that EndPolygon appends to.
    ''' </summary>
    Private Shared Groups As New Dictionary(Of OpenGLTexture2D, List(Of Polygon))
    Private Shared CurGroup As List(Of Polygon)
    Private Shared CurPoly As Polygon
    Private Shared CurU As Single, CurV As Single

    Public Shared Sub BeginDrawing()
        Groups.Clear()
        CurGroup = Nothing
        CurPoly = Nothing
    End Sub

    Public Shared Sub EndDrawing()
        ' Each texture is bound once, then every polygon in its group is emitted as a triangle
        ' fan.
        For Each layer As KeyValuePair(Of OpenGLTexture2D, List(Of Polygon)) In Groups
            layer.Key.Bind()
            For Each poly As Polygon In layer.Value
                GL.glBegin(GL.GL_TRIANGLE_FAN)
                For Each w As Wedge In poly.Wedges
                    GL.glTexCoord2f(w.U, w.V)
                    GL.glVertex3f(w.X, w.Y, w.Z)
                Next
                GL.glEnd()
            Next
        Next
        ' Reset so the next BeginDrawing starts from empty state.
        Groups.Clear()
        CurGroup = Nothing
        CurPoly = Nothing
    End Sub

    Public Shared Sub TexCoord(u As Single, v As Single)
        CurU = u
        CurV = v
    End Sub

    Public Shared Sub Vertex(x As Single, y As Single, z As Single)
        ' CurPoly is Nothing outside BeginPolygon and EndPolygon, so a call there throws.
        CurPoly.Wedges.Add(New Wedge() With {.U = CurU, .V = CurV, .X = x, .Y = y, .Z = z})
    End Sub

    Public Shared Sub BeginPolygon()
        CurPoly = New Polygon()
    End Sub

    Public Shared Sub EndPolygon()
        ' With no current group, the finished polygon is discarded, which is how untextured
        ' surfaces are left out.
        If CurGroup IsNot Nothing Then
            CurGroup.Add(CurPoly)
        End If
        CurPoly = Nothing
    End Sub

    ''' <summary>
    ''' A texture already seen reuses its group, so polygons sharing it end up batched together.
    ''' </summary>
    Public Shared Sub SetTexture(tex As OpenGLTexture2D)
        If tex Is Nothing Then
            CurGroup = Nothing
        ElseIf Groups.ContainsKey(tex) Then
            CurGroup = Groups(tex)
        Else
            Dim newGroup As New List(Of Polygon)()
            Groups.Add(tex, newGroup)
            CurGroup = newGroup
        End If
    End Sub
End Class
