''' <summary>
''' Holds an image ID and its width and height in pixels and EMU.
''' </summary>
Public Class DOCXImageData
  Public ImageID As String = ""
  Public WidthInPixels As Integer = 0
  Public HeightInPixels As Integer = 0
  Public WidthInEmu As Integer = 0
  Public HeightInEmu As Integer = 0

End Class
