Imports System.Runtime.InteropServices
Imports XDoc.AldaZo

' A link drawn with the line tool to an icon placed left of its source. The press and the release
' reach the pressed label as X events, with the coordinates relative to it that the X server gives.
Public Class LineToolTests

    <DllImport("libX11")> Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11")> Private Shared Function XSendEvent(ByVal d As IntPtr, ByVal w As IntPtr, ByVal propagate As Boolean, ByVal mask As IntPtr, ByVal ev As Long()) As Integer
    End Function
    <DllImport("libX11")> Private Shared Function XCloseDisplay(ByVal d As IntPtr) As Integer
    End Function

    ' An XButtonEvent of the given type (4 press, 5 release) at x,y, left button.
    Private Shared Sub SendButton(ByVal d As IntPtr, ByVal w As IntPtr, ByVal type As Integer, ByVal x As Integer, ByVal y As Integer, ByVal state As Integer)
        Dim ev(23) As Long
        ev(0) = type
        ev(4) = w.ToInt64()
        ev(8) = (CLng(y) << 32) Or (x And &HFFFFFFFFL)
        ev(10) = (1L << 32) Or state
        ev(11) = 1
        XSendEvent(d, w, False, IntPtr.Zero, ev)
    End Sub

    <Fact>
    Public Sub LinkDrawnToTheLeftIsMade()
        Using f As New Form, canvas As New UserControl
            f.StartPosition = FormStartPosition.Manual
            f.SetBounds(0, 0, 800, 300)
            canvas.Dock = DockStyle.Fill
            f.Controls.Add(canvas)
            f.Show()
            Dim doc As New XDocument("", canvas, Nothing, Nothing, 0, Nothing)
            doc.GridSize = 10
            doc.LineButtonStatus = True
            Dim p As Drawing.Point = canvas.PointToScreen(New Drawing.Point(40, 40))
            Dim text As CRObjectIcon = doc.AddCRObjectIcon(New ImageList, New ImageList, True, "Text", p.X, p.Y)
            Dim join As CRObjectIcon = doc.AddCRObjectIcon(New ImageList, New ImageList, True, "XFORM", p.X + 400, p.Y + 100)
            Application.DoEvents()
            Dim pressed As Label = join.CRObjectLabel
            Dim over As Drawing.Point = text.CRObjectLabel.PointToScreen(New Drawing.Point(5, 5))
            Cursor.Position = over
            Dim rel As Drawing.Point = pressed.PointToClient(over)
            Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
            SendButton(d, pressed.Handle, 4, 5, 5, 0)
            SendButton(d, pressed.Handle, 5, rel.X, rel.Y, 256)
            XCloseDisplay(d)
            Dim until As Date = Now.AddSeconds(10)
            While doc.ConnectionArray.Count = 0 AndAlso Now < until
                Application.DoEvents()
            End While
            Assert.Equal(1, doc.ConnectionArray.Count)
        End Using
    End Sub

End Class
