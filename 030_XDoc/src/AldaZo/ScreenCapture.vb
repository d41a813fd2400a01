Imports System.Drawing
Imports System.Windows.Forms

Namespace ScreenShot
    ''' <summary>
    ''' Takes a picture of part of a window as it shows on the screen: the rectangle is in the
    ''' window's client coordinates, as the job area of the designer is. The window is found from
    ''' its handle among the program's forms and controls; the part is copied from the screen, or,
    ''' where the screen cannot be read, drawn with DrawToBitmap.
    ''' </summary>
    Public Class ScreenCapture

        Public Function CaptureWindowRect(ByVal handle As IntPtr, ByVal rect As Rectangle) As Image
            Dim ctl As Control = Control.FromHandle(handle)
            If ctl Is Nothing Then
                Throw New ArgumentException("No window with this handle belongs to the program.")
            End If
            ' Only the part of the rectangle that lies inside the window is taken.
            Dim part As Rectangle = Rectangle.Intersect(rect, New Rectangle(Point.Empty, ctl.ClientSize))
            If part.Width <= 0 OrElse part.Height <= 0 Then part = New Rectangle(Point.Empty, ctl.ClientSize)
            If part.Width <= 0 OrElse part.Height <= 0 Then part = New Rectangle(0, 0, 1, 1)

            Dim img As New Bitmap(part.Width, part.Height)
            Try
                Using g As Graphics = Graphics.FromImage(img)
                    g.CopyFromScreen(ctl.PointToScreen(part.Location), Point.Empty, part.Size)
                End Using
            Catch ex As Exception
                Dim whole As New Bitmap(Math.Max(ctl.ClientSize.Width, 1), Math.Max(ctl.ClientSize.Height, 1))
                ctl.DrawToBitmap(whole, New Rectangle(0, 0, whole.Width, whole.Height))
                img.Dispose()
                img = whole.Clone(Rectangle.Intersect(part, New Rectangle(0, 0, whole.Width, whole.Height)), whole.PixelFormat)
                whole.Dispose()
            End Try
            Return img
        End Function

    End Class
End Namespace
