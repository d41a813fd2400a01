Imports System
Imports System.IO
Imports System.Xml.Serialization
Imports ICSharpCode.SharpZipLib.Zip

Public Class MemoryDataSource
    Implements IStaticDataSource

    '  Pass in a byte array of data
    '  Results when the stream is requested
    Public StreamData() As Byte

    ' Implement method GetSource as required by IStaticDataSource
    Public Function GetSource() As System.IO.Stream Implements ICSharpCode.SharpZipLib.Zip.IStaticDataSource.GetSource

        ' Each call wraps the same array in a fresh stream, so every read starts at position zero.
        Return New MemoryStream(StreamData)

    End Function

    Sub New(ByVal Strdata() As Byte)
        MyBase.New()
        StreamData = Strdata
    End Sub

End Class
