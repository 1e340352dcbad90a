' Stand-in for the CsGL library's OpenGLControl and OpenGLTexture2D: a UserControl that draws
' through a GLX context of Mesa on its own X window (Mono's X11 driver), and textures made from
' bitmaps. See README.md.
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace OpenGL
    Public Class OpenGLControl
        Inherits UserControl

        Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
        Private Declare Function XDefaultScreen Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
        Private Declare Function XFree Lib "libX11.so.6" (ByVal data As IntPtr) As Integer
        Private Declare Function glXCreateContext Lib "libGL.so.1" (ByVal display As IntPtr, ByVal visual As IntPtr, ByVal share As IntPtr, ByVal direct As Integer) As IntPtr
        Private Declare Function glXMakeCurrent Lib "libGL.so.1" (ByVal display As IntPtr, ByVal drawable As IntPtr, ByVal context As IntPtr) As Integer
        Private Declare Sub glXSwapBuffers Lib "libGL.so.1" (ByVal display As IntPtr, ByVal drawable As IntPtr)
        Private Declare Sub glXDestroyContext Lib "libGL.so.1" (ByVal display As IntPtr, ByVal context As IntPtr)

        <DllImport("libGL.so.1")>
        Private Shared Function glXChooseVisual(ByVal display As IntPtr, ByVal screen As Integer, ByVal attributes As Integer()) As IntPtr
        End Function

        ' RGBA, double-buffered, 8 bits a colour, 16 bits of depth.
        Private Shared ReadOnly VisualAttributes As Integer() = {4, 5, 8, 8, 9, 8, 10, 8, 12, 16, 0}
        Private Shared Display As IntPtr
        Private Context As IntPtr

        Public Sub New()
            ' Without these, Mono paints the background over the GL picture.
            SetStyle(ControlStyles.Opaque Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If Display = IntPtr.Zero Then
                ' Mono's own X connection, the one that made this control's window.
                Dim x11 As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11")
                Dim field As FieldInfo = If(x11 Is Nothing, Nothing, x11.GetField("DisplayHandle", BindingFlags.Static Or BindingFlags.NonPublic))
                Display = If(field Is Nothing, XOpenDisplay(IntPtr.Zero), CType(field.GetValue(Nothing), IntPtr))
            End If
            Dim visual As IntPtr = glXChooseVisual(Display, XDefaultScreen(Display), VisualAttributes)
            Context = glXCreateContext(Display, visual, IntPtr.Zero, 1)
            XFree(visual)
            glXMakeCurrent(Display, Handle, Context)
            ' Mesa's software path loses the first swap of a new window, so it is spent here.
            glXSwapBuffers(Display, Handle)
            InitGLContext()
            ' The first picture needs the viewport and the subclass's projection.
            OnSizeChanged(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnHandleDestroyed(ByVal e As EventArgs)
            If Context <> IntPtr.Zero Then
                glXMakeCurrent(Display, Handle, Context)
                DisposeContext()
                glXMakeCurrent(Display, IntPtr.Zero, IntPtr.Zero)
                glXDestroyContext(Display, Context)
                Context = IntPtr.Zero
            End If
            MyBase.OnHandleDestroyed(e)
        End Sub

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            If Context <> IntPtr.Zero Then
                glXMakeCurrent(Display, Handle, Context)
                GL.glViewport(0, 0, Width, Height)
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Context = IntPtr.Zero Then Return
            glXMakeCurrent(Display, Handle, Context)
            glDraw()
            glXSwapBuffers(Display, Handle)
        End Sub

        Protected Overridable Sub InitGLContext()
        End Sub

        Protected Overridable Sub DisposeContext()
        End Sub

        Public Overridable Sub glDraw()
        End Sub
    End Class

    ''' <summary>
    ''' A texture of the bitmap's pixels, with mipmaps. Rows go to GL bottom row first, as GL counts
    ''' texture rows from the bottom; both kinds take the pixels as LockBits gives them (BGRA).
    ''' </summary>
    Public Class OpenGLTexture2D
        Public Enum Tex2DType
            TGA
            RGBA
        End Enum

        Private Name As UInteger

        Public Sub New(ByVal bitmap As Bitmap, ByVal type As Tex2DType)
            Dim w As Integer = bitmap.Width, h As Integer = bitmap.Height
            Dim data As BitmapData = bitmap.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim pixels(w * h * 4 - 1) As Byte
            For y As Integer = 0 To h - 1
                Marshal.Copy(IntPtr.Add(data.Scan0, (h - 1 - y) * data.Stride), pixels, y * w * 4, w * 4)
            Next
            bitmap.UnlockBits(data)
            GL.glGenTextures(1, Name)
            Bind()
            GLU.gluBuild2DMipmaps(GL.GL_TEXTURE_2D, GL.GL_RGBA, w, h, GL.GL_BGRA, GL.GL_UNSIGNED_BYTE, pixels)
        End Sub

        Public Sub Bind()
            GL.glBindTexture(GL.GL_TEXTURE_2D, Name)
        End Sub
    End Class
End Namespace
