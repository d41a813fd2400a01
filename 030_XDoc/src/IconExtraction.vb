Imports System.Runtime.InteropServices

''' <summary>
''' Turns a shell icon handle (the hIcon that SHGetFileInfo fills) into a Bitmap for an image list.
''' </summary>
Public Class IconExtraction

    Private Declare Auto Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Returns Nothing for a zero handle. The bitmap is a copy, so the handle, which SHGetFileInfo
    ''' leaves to its caller, is released here.
    ''' </summary>
    Public Shared Function ConvertToBitmap(ByVal hIcon As IntPtr) As Bitmap
        Dim bmp As Bitmap = Nothing
        If hIcon = IntPtr.Zero Then Return Nothing
        Try
            Using ico As Icon = Icon.FromHandle(hIcon)
                bmp = ico.ToBitmap()
            End Using
        Finally
            Try
                DestroyIcon(hIcon)
            Catch ex As Exception
                ' No user32 (Mono on Linux): nothing to release.
            End Try
        End Try
        Return bmp
    End Function

End Class
