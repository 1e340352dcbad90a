' Renders an animated bone mesh over a reference grid in an OpenGL control. InitGLContext sets
' fixed render state and OnSizeChanged rebuilds the projection. Each glDraw builds the view from
' CameraPosition and the two rotation angles, mirrors X, and draws the grid. It then poses every
' animation bone for the current slider frame and draws the mesh bone of the same name. myForm
' supplies the mesh, animation, texture list, frame slider and checkboxes, so it must be set
' before glDraw runs; Textures keeps each uploaded texture for reuse across frames.
Imports CsGL.OpenGL
Imports CsGL.OpenGL.GL

Public Class MeshGLViewControl
    Inherits OpenGLControl

    Protected Overrides Sub InitGLContext()
        ' Culling depends on glFrontFace(GL_CW) in glDraw, which compensates for the X mirror
        ' reversing triangle winding.
        glEnable(GL_CULL_FACE)
        glShadeModel(GL_SMOOTH)                      ' Enable Smooth Shading
        glClearColor(0.5F, 0.5F, 0.5F, 0.5F)                 ' Grey Background
        glClearDepth(1.0)                                      ' Depth Buffer Setup
        glEnable(GL_DEPTH_TEST)                         ' Enables Depth Testing
        glDepthFunc(GL_LEQUAL)                ' The Type Of Depth Testing To Use
        glHint(GL_PERSPECTIVE_CORRECTION_HINT, GL_NICEST)
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        Dim s As Size = Size
        glMatrixMode(GL_PROJECTION)
        glLoadIdentity()
        ' Vertical field of view is 90 degrees. The far plane of 65536 equals the edge length of
        ' the wire cube drawn around the grid.
        GLU.gluPerspective(90.0, s.Width / s.Height, 1.0, 1024 * 64)
        glMatrixMode(GL_MODELVIEW)
        glLoadIdentity()
    End Sub

    Friend myForm As MeshView3D

    Friend Textures As New Dictionary(Of CHTTexture, OpenGLTexture2D)

    Friend CameraPosition As Vector
    Friend CameraRotationH As Single
    Friend CameraRotationV As Single

    ''' <summary>
    ''' Nothing binds texture 0 so the polygon draws untextured. A texture seen for the first time
    ''' is uploaded, bound and cached. Its filter settings are stored with the texture object, so
    ''' they are set only at creation.
    ''' </summary>
    Private Sub SetTexture(ByVal tex As CHTTexture)
        If (tex Is Nothing) Then
            glBindTexture(GL_TEXTURE_2D, 0)
            Return
        End If
        If (Textures.ContainsKey(tex)) Then
            Textures(tex).Bind()
        Else
            Dim NewTex As New OpenGLTexture2D(tex.Bitmap, OpenGLTexture2D.Tex2DType.TGA)
            NewTex.Bind()
            glTexParameteri(GL_TEXTURE_2D, GL_TEXTURE_MIN_FILTER, GL_LINEAR_MIPMAP_LINEAR)
            glTexParameteri(GL_TEXTURE_2D, GL_TEXTURE_MAG_FILTER, GL_LINEAR)
            Textures.Add(tex, NewTex)
        End If

    End Sub

    Private Sub DrawLine3D(ByVal x1 As Single, ByVal y1 As Single, ByVal z1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal z2 As Single, ByVal col As Drawing.Color)
        glBegin(GL_LINES)
        glColor3ub(col.R, col.G, col.B)
        glVertex3f(x1, y1, z1)
        glVertex3f(x2, y2, z2)
        glEnd()
    End Sub

    Private Sub DrawLine3D(ByVal v1 As Vector, ByVal v2 As Vector, ByVal col As Drawing.Color)
        DrawLine3D(v1.X, v1.Y, v1.Z, v2.X, v2.Y, v2.Z, col)
    End Sub

    Private Sub DrawBackgroundGrid()
        Dim Color1 As Color = Color.FromArgb(48, 48, 48)
        Dim Color2 As Color = Color.FromArgb(96, 96, 96)
        Dim v1 As Vector
        Dim v2 As Vector
        glBindTexture(GL_TEXTURE_2D, 0)
        glColor3ub(96, 96, 96)
        GLUT.glutWireCube(1024.0 * 64)
        ' Runs from -32768 to 32768 in steps of 1024, which gives 65 lines along each axis. The Y
        ' fields stay 0, so the grid lies in the Y=0 plane. The i=0 lines use the darker Color1 to
        ' mark the axes.
        For i As Integer = -1024 * 32 To 1024 * 32 Step 1024
            v1.X = i
            v2.X = i
            v1.Z = -1024 * 32
            v2.Z = 1024 * 32
            DrawLine3D(v1, v2, If(i = 0, Color1, Color2))
            v1.X = -1024 * 32
            v2.X = 1024 * 32
            v1.Z = i
            v2.Z = i
            DrawLine3D(v1, v2, If(i = 0, Color1, Color2))
        Next i

    End Sub

    Private Sub DrawBone(ByVal bone As CHMBone)

        Dim BoneTexname As String
        Dim includeUntextured As Boolean = myForm.cbIncludeUntexturedPolys.Checked
        Dim SimUnreal As Boolean = myForm.cbSimulateUnreal.Checked
        For Each p As CHMPoly In bone.Polys
            BoneTexname = bone.Textures(p.iTexture)
            ' Polygons whose texture name is empty are skipped unless the untextured checkbox is
            ' ticked.
            If (BoneTexname = "" And includeUntextured = False) Then
                Continue For
            End If
            ' If no loaded texture has this name, t is Nothing and SetTexture leaves the polygon
            ' untextured.
            Dim t As CHTTexture = myForm.MyTextures.Find(Function(x) x.Name = BoneTexname)

            SetTexture(t)
            glColor3f(1.0F, 1.0F, 1.0F)
            glBegin(GL_TRIANGLES)

            Dim v1 As Vector = bone.Vertices(p.iVert1).Position
            Dim v2 As Vector = bone.Vertices(p.iVert2).Position
            Dim v3 As Vector = bone.Vertices(p.iVert3).Position

            ' U and V are divided by 256 and by the bitmap size to normalise them. For example,
            ' width 256 and U=32768 give 0.5. V is flipped with 1 - v.
            Dim u_scale As Single = 1.0F / 256.0F
            Dim v_scale As Single = 1.0F / 256.0F
            If (Not t Is Nothing) Then
                u_scale = 1.0F / t.Bitmap.Width / 256.0F
                v_scale = 1.0F / t.Bitmap.Height / 256.0F
            End If
            If SimUnreal Then
                glTexCoord2f(CramUV(p.U1 * u_scale), CramUV(1.0F - p.V1 * v_scale))
                glVertex3f(v1.X, v1.Y, v1.Z)
                glTexCoord2f(CramUV(p.U2 * u_scale), CramUV(1.0F - p.V2 * v_scale))
                glVertex3f(v2.X, v2.Y, v2.Z)
                glTexCoord2f(CramUV(p.U3 * u_scale), CramUV(1.0F - p.V3 * v_scale))
                glVertex3f(v3.X, v3.Y, v3.Z)
            Else
                glTexCoord2f(p.U1 * u_scale, 1.0F - p.V1 * v_scale)
                glVertex3f(v1.X, v1.Y, v1.Z)
                glTexCoord2f(p.U2 * u_scale, 1.0F - p.V2 * v_scale)
                glVertex3f(v2.X, v2.Y, v2.Z)
                glTexCoord2f(p.U3 * u_scale, 1.0F - p.V3 * v_scale)
                glVertex3f(v3.X, v3.Y, v3.Z)

            End If
            glEnd()
        Next
    End Sub

    ''' <summary>
    ''' Wraps a coordinate with period 256/255 instead of 1. Values in 0..1 map to themselves, for
    ''' example 0.5 stays 0.5, while 1.5 becomes about 0.496.
    ''' </summary>
    Private Shared Function CramUV(ByVal a As Single) As Single
        a = a * (255.0 / 256.0)
        a = (a - Math.Floor(a)) * 256.0 / 255.0
        Return a

    End Function

    Public Overrides Sub glDraw()
        glDisable(GL_BLEND)
        glDepthMask(GL_TRUE)
        glClearColor(0.5F, 0.5F, 0.5F, 1.0F)
        glClear(GL_COLOR_BUFFER_BIT Or GL_DEPTH_BUFFER_BIT)
        glMatrixMode(GL_MODELVIEW)
        glLoadIdentity()
        ' Applying the negated angles in reverse order, then the negated position, gives the
        ' inverse of the camera transform.
        glRotatef(-CameraRotationV, 1, 0, 0)
        glRotatef(-CameraRotationH, 0, 1, 0)
        glTranslatef(-CameraPosition.X, -CameraPosition.Y, -CameraPosition.Z)
        ' The X mirror converts handedness and reverses winding, which is why the front face is
        ' set to clockwise.
        glScalef(-1.0F, 1.0F, 1.0F)
        glFrontFace(GL_CW)
        DrawBackgroundGrid()
        glEnable(GL_TEXTURE_2D)

        If (Not myForm.MyMesh Is Nothing And Not myForm.MyAnim Is Nothing) Then
            ' The slider value is used directly as an index into each bone's Frames.
            Dim frame As Integer = myForm.trbFrame.Value

            For Each b As CHSBone In myForm.MyAnim.Bones
                ' An animation bone that the mesh lacks draws as an empty bone.
                Dim cb As CHMBone = If(myForm.MyMesh.Bones.Find(Function(x) x.Name = b.Name), New CHMBone)
                ' Push and pop give each bone a fresh copy of the view matrix, so bone transforms
                ' do not accumulate.
                glPushMatrix()
                Dim cf As CHSFrame = b.Frames(frame)

                Dim pos As Vector = cf.Position
                glTranslatef(pos.X, pos.Y, pos.Z)
                Dim mat As Matrix3x3 = cf.Matrix
                ' OpenGL reads the matrix column by column, so elements 0-2 hold where the X axis
                ' maps to. The translation slots stay zero because glTranslatef already applied
                ' the position.
                Dim m(15) As Single
                ' make matrix
                m(0) = mat.XfromX
                m(1) = mat.YfromX
                m(2) = mat.ZfromX
                m(3) = 0
                m(4) = mat.XfromY
                m(5) = mat.YfromY
                m(6) = mat.ZfromY
                m(7) = 0
                m(8) = mat.XfromZ
                m(9) = mat.YfromZ
                m(10) = mat.ZfromZ
                m(11) = 0
                m(12) = 0
                m(13) = 0
                m(14) = 0
                m(15) = 1
                ' apply matrix
                GL.glMultMatrixf(m)
                DrawBone(cb)
                glPopMatrix()
            Next
        End If

        ' Pushes the queued commands to the driver once all bones are drawn.
        glFlush()

    End Sub
End Class
