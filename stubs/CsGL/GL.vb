' Stand-in for the CsGL library's GL, GLU and GLUT classes: only the members that PylReader's
' two GL views call, each handed on to Mesa (libGL.so.1, libGLU.so.1) and freeglut
' (libglut.so.3.12) by P/Invoke. Constants carry OpenGL's own values.
Imports System.Runtime.InteropServices

Namespace OpenGL
    Public Class GL
        Public Const GL_TRUE As UInteger = 1
        Public Const GL_LINES As UInteger = &H1
        Public Const GL_TRIANGLES As UInteger = &H4
        Public Const GL_TRIANGLE_FAN As UInteger = &H6
        Public Const GL_DEPTH_BUFFER_BIT As UInteger = &H100
        Public Const GL_LEQUAL As UInteger = &H203
        Public Const GL_CW As UInteger = &H900
        Public Const GL_CCW As UInteger = &H901
        Public Const GL_CULL_FACE As UInteger = &HB44
        Public Const GL_LIGHTING As UInteger = &HB50
        Public Const GL_FOG As UInteger = &HB60
        Public Const GL_DEPTH_TEST As UInteger = &HB71
        Public Const GL_DITHER As UInteger = &HBD0
        Public Const GL_BLEND As UInteger = &HBE2
        Public Const GL_PERSPECTIVE_CORRECTION_HINT As UInteger = &HC50
        Public Const GL_TEXTURE_1D As UInteger = &HDE0
        Public Const GL_TEXTURE_2D As UInteger = &HDE1
        Public Const GL_NICEST As UInteger = &H1102
        Public Const GL_COMPILE As UInteger = &H1300
        Public Const GL_UNSIGNED_BYTE As UInteger = &H1401
        Public Const GL_MODELVIEW As UInteger = &H1700
        Public Const GL_PROJECTION As UInteger = &H1701
        Public Const GL_RGB As UInteger = &H1907
        Public Const GL_FLAT As UInteger = &H1D00
        Public Const GL_SMOOTH As UInteger = &H1D01
        Public Const GL_LINEAR As UInteger = &H2601
        Public Const GL_LINEAR_MIPMAP_LINEAR As UInteger = &H2703
        Public Const GL_TEXTURE_MAG_FILTER As UInteger = &H2800
        Public Const GL_TEXTURE_MIN_FILTER As UInteger = &H2801
        Public Const GL_COLOR_BUFFER_BIT As UInteger = &H4000
        Public Const GL_TEXTURE_3D As UInteger = &H806F
        Friend Const GL_RGBA As UInteger = &H1908
        Friend Const GL_BGRA As UInteger = &H80E1

        Public Declare Sub glBegin Lib "libGL.so.1" (ByVal mode As UInteger)
        Public Declare Sub glEnd Lib "libGL.so.1" ()
        Public Declare Sub glBindTexture Lib "libGL.so.1" (ByVal target As UInteger, ByVal texture As UInteger)
        Public Declare Sub glCallList Lib "libGL.so.1" (ByVal list As UInteger)
        Public Declare Sub glClear Lib "libGL.so.1" (ByVal mask As UInteger)
        Public Declare Sub glClearColor Lib "libGL.so.1" (ByVal red As Single, ByVal green As Single, ByVal blue As Single, ByVal alpha As Single)
        Public Declare Sub glClearDepth Lib "libGL.so.1" (ByVal depth As Double)
        Public Declare Sub glColor3f Lib "libGL.so.1" (ByVal red As Single, ByVal green As Single, ByVal blue As Single)
        Public Declare Sub glColor3ub Lib "libGL.so.1" (ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)
        Public Declare Sub glDeleteLists Lib "libGL.so.1" (ByVal list As UInteger, ByVal range As Integer)
        Public Declare Sub glDepthFunc Lib "libGL.so.1" (ByVal func As UInteger)
        Public Declare Sub glDepthMask Lib "libGL.so.1" (ByVal flag As Byte)
        Public Declare Sub glDisable Lib "libGL.so.1" (ByVal cap As UInteger)
        Public Declare Sub glEnable Lib "libGL.so.1" (ByVal cap As UInteger)
        Public Declare Sub glEndList Lib "libGL.so.1" ()
        Public Declare Sub glFlush Lib "libGL.so.1" ()
        Public Declare Sub glFrontFace Lib "libGL.so.1" (ByVal mode As UInteger)
        Public Declare Function glGenLists Lib "libGL.so.1" (ByVal range As Integer) As UInteger
        Public Declare Sub glHint Lib "libGL.so.1" (ByVal target As UInteger, ByVal mode As UInteger)
        Public Declare Sub glLoadIdentity Lib "libGL.so.1" ()
        Public Declare Sub glMatrixMode Lib "libGL.so.1" (ByVal mode As UInteger)
        Public Declare Sub glNewList Lib "libGL.so.1" (ByVal list As UInteger, ByVal mode As UInteger)
        Public Declare Sub glPopMatrix Lib "libGL.so.1" ()
        Public Declare Sub glPushMatrix Lib "libGL.so.1" ()
        Public Declare Sub glRotatef Lib "libGL.so.1" (ByVal angle As Single, ByVal x As Single, ByVal y As Single, ByVal z As Single)
        Public Declare Sub glScalef Lib "libGL.so.1" (ByVal x As Single, ByVal y As Single, ByVal z As Single)
        Public Declare Sub glShadeModel Lib "libGL.so.1" (ByVal mode As UInteger)
        Public Declare Sub glTexCoord2f Lib "libGL.so.1" (ByVal s As Single, ByVal t As Single)
        Public Declare Sub glTexParameteri Lib "libGL.so.1" (ByVal target As UInteger, ByVal pname As UInteger, ByVal param As Integer)
        Public Declare Sub glTranslatef Lib "libGL.so.1" (ByVal x As Single, ByVal y As Single, ByVal z As Single)
        Public Declare Sub glVertex3f Lib "libGL.so.1" (ByVal x As Single, ByVal y As Single, ByVal z As Single)
        Friend Declare Sub glViewport Lib "libGL.so.1" (ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        Friend Declare Sub glGenTextures Lib "libGL.so.1" (ByVal n As Integer, ByRef textures As UInteger)

        <DllImport("libGL.so.1")>
        Public Shared Sub glMultMatrixf(ByVal m As Single())
        End Sub

        <DllImport("libGL.so.1")>
        Public Shared Sub glReadPixels(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal format As UInteger, ByVal type As UInteger, <Out> ByVal pixels As Byte())
        End Sub
    End Class

    Public Class GLU
        Inherits GL

        Public Declare Sub gluPerspective Lib "libGLU.so.1" (ByVal fovy As Double, ByVal aspect As Double, ByVal zNear As Double, ByVal zFar As Double)

        <DllImport("libGLU.so.1")>
        Friend Shared Function gluBuild2DMipmaps(ByVal target As UInteger, ByVal internalFormat As Integer, ByVal width As Integer, ByVal height As Integer, ByVal format As UInteger, ByVal type As UInteger, ByVal data As Byte()) As Integer
        End Function
    End Class

    ''' <summary>
    ''' freeglut wants glutInit once per process before it draws; a second call ends the process.
    ''' </summary>
    Public Class GLUT
        Inherits GLU

        Private Declare Sub glutInit Lib "libglut.so.3.12" (ByRef argc As Integer, ByVal argv As IntPtr)
        Private Declare Sub WireCube Lib "libglut.so.3.12" Alias "glutWireCube" (ByVal size As Double)
        Private Declare Sub SolidCube Lib "libglut.so.3.12" Alias "glutSolidCube" (ByVal size As Double)
        Private Shared Initialized As Boolean

        Private Shared Sub Init()
            If Initialized Then Return
            glutInit(0, IntPtr.Zero)
            Initialized = True
        End Sub

        Public Shared Sub glutWireCube(ByVal size As Double)
            Init()
            WireCube(size)
        End Sub

        Public Shared Sub glutSolidCube(ByVal size As Double)
            Init()
            SolidCube(size)
        End Sub
    End Class
End Namespace
