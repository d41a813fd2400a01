Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' <summary>
''' Takes a picture of one of this program's windows (the design canvas for the job documentation).
''' The picture is taken from the screen by XDoc's ScreenCapture (Mono's DrawToBitmap leaves out the
''' child controls, the icons), so another window lying over it is in the picture too.
''' </summary>
Public Class ScreenshotGenerator

    Private m_Window As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' Handle of the window to capture; it must belong to a control of this program.
    ''' </summary>
    Public Property Window() As IntPtr
        Get
            Return m_Window
        End Get
        Set(ByVal Value As IntPtr)
            m_Window = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the client area of Window. Throws when the handle belongs to no control of this
    ''' program.
    ''' </summary>
    Public Function Capture() As Bitmap
        Dim ctl As Control = Control.FromHandle(m_Window)
        If ctl Is Nothing Then
            Throw New ArgumentException("The window to capture is not a window of this program.")
        End If

        ' A menu just closed over the window stays on the screen until the window has repainted.
        ctl.FindForm().Refresh()
        Application.DoEvents()
        Return CType(New XDoc.ScreenShot.ScreenCapture().CaptureWindowRect(m_Window, New Rectangle(Point.Empty, ctl.ClientSize)), Bitmap)
    End Function

    ''' <summary>
    ''' Returns a 640 x 480 copy of Source, stretched to fit.
    ''' </summary>
    Public Function ResizeBitmap640480(ByVal Source As Bitmap) As Bitmap
        Dim bmp As New Bitmap(640, 480)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.DrawImage(Source, 0, 0, 640, 480)
        End Using
        Return bmp
    End Function

End Class
