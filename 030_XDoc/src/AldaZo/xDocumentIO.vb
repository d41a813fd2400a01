' Moves XDocument job designs between XmlSerializer XML and files or memory, using ISO-8859-1 text
' throughout. Loading goes through ReadTextFromFile, back to bytes in a MemoryStream, then
' DeserializeDocFromMemoryStream. That method copies the bytes to a scratch file under the
' application's Temp folder (located by GetPaths), deserializes from that file and deletes it. The
' loaded document is then initialized and checked. SerializeDocToMemoryStream produces XML in
' memory, and DumpTextToFile writes text out in the same single-byte encoding.
Imports System.IO
Imports System.Xml.Serialization

Namespace AldaZo
Public Enum CacheWizardTypes
    Express = 0
    Custom = 1
End Enum

Public Class xDocumentIO

    '********************************************************************************************
    'SerializeDocToMemoryStream - serializes the current object to an In-Memory Stream
    '********************************************************************************************
    Public Function SerializeDocToMemoryStream(ByVal xDoc As XDocument) As System.IO.MemoryStream
        Dim ms As System.IO.MemoryStream
        Dim x As XmlSerializer
        Try

            ms = New System.IO.MemoryStream
            x = New XmlSerializer(GetType(XDocument))
            ' Serialize leaves the stream positioned at its end, so a caller reading the returned
            ' stream must seek to 0 first.
            x.Serialize(ms, xDoc)

            Return ms
        Catch ex As Exception
            ms = Nothing
            Throw ex
        Finally

            x = Nothing
        End Try
    End Function

    Private Function DeserializeDocFromMemoryStream(ByVal ms As MemoryStream) As XDocument

        Dim encoding As System.Text.Encoding
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim SaveToXMLFile As Boolean = False
        Dim myEncoding As String = "ISO-8859-1"
        Dim sTempPath As String
        Dim sSysPath As String
        Dim sTempXMLFile As String

        Try

            Call GetPaths(sSysPath, sTempPath)

            ' The scratch file has a fixed name in Temp; if an old copy cannot be deleted, the
            ' alternate name lastjobA.xml is used instead, and any old copy of it is deleted
            ' first.
            sTempXMLFile = sTempPath + "tmpjob.xml"
            If System.IO.File.Exists(sTempXMLFile) Then
                Try
                    System.IO.File.Delete(sTempXMLFile)

                Catch ex As Exception
                    sTempXMLFile = sTempPath + "lastjobA.xml"
                    If System.IO.File.Exists(sTempXMLFile) Then
                        Try
                            System.IO.File.Delete(sTempXMLFile)

                        Catch ex2 As Exception

                        End Try
                    End If
                End Try
            End If

            ' FileMode.Create makes or truncates the file; it throws if the chosen name is still
            ' locked, and the outer Catch rethrows.
            fs = New FileStream(sTempXMLFile, FileMode.Create)
            If Not fs Is Nothing Then
                ' WriteTo copies the whole buffer regardless of the stream's Position, so a stream
                ' left at its end by serialization is still written in full.
                ms.WriteTo(fs)
                fs.Flush()
                fs.Close()
                fs = Nothing
            End If

            Dim x As XmlSerializer = New XmlSerializer(GetType(XDocument))
            fs = New FileStream(sTempXMLFile, FileMode.Open)

            If myEncoding Is Nothing Then myEncoding = "ISO-8859-1"
            If (myEncoding.Trim = "") Then myEncoding = "ISO-8859-1"
            ' A numeric string is taken as a code page number and any other string as an encoding
            ' name; here the value is always ISO-8859-1.
            If IsNumeric(myEncoding) Then
                encoding = System.Text.Encoding.GetEncoding(CInt(myEncoding))
            Else
                encoding = System.Text.Encoding.GetEncoding(myEncoding)
            End If

            ' Decoding with the same single-byte encoding that produced the bytes gives back the
            ' original characters; the serializer receives already-decoded text, so the XML
            ' declaration's encoding is not used for decoding.
            sr = New StreamReader(fs, encoding)
            Dim xDoc As XDocument = CType(x.Deserialize(sr), XDocument)
            Return xDoc

        Catch ex As Exception

            Throw ex

        Finally

            If Not sr Is Nothing Then
                sr.Close()
                sr = Nothing
            End If

            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
            ' Guards against a failure that happened before the scratch name was built; the
            ' scratch file is deleted after both success and failure.
            If (sTempXMLFile Is Nothing) Then
                sTempXMLFile = ""
            End If
            If System.IO.File.Exists(sTempXMLFile) Then
                Try
                    System.IO.File.Delete(sTempXMLFile)

                Catch ex As Exception
                    'do nothing
                End Try
            End If

        End Try

    End Function

    ''' <summary>
    ''' Example: a base directory of C:\App gives SysPath C:\App\ and TempPath C:\App\Temp\. A
    ''' failure to create Temp is ignored here and only surfaces later, when the scratch file is
    ''' opened.
    ''' </summary>
    Private Sub GetPaths(ByRef SysPath As String, ByRef TempPath As String)

        SysPath = System.AppDomain.CurrentDomain.BaseDirectory()
        If SysPath.Substring(SysPath.Length - 1) <> "\" Then SysPath = SysPath + "\"

        TempPath = SysPath + "Temp\"
        If Not System.IO.Directory.Exists(TempPath) Then
            Try
                System.IO.Directory.CreateDirectory(TempPath)
            Catch exTempDir As Exception
                'ok
            End Try
        End If

    End Sub

    '********************************************************************************************
    'DeserializeDocFromFile - deserializes the specified job design to a passed object
    '********************************************************************************************
    Public Function DeserializeDocFromFile(ByVal XMLJobPath As String) As XDocument
        Dim s As String = ""
        Dim ms As MemoryStream

        Try

            ' The text is read as ISO-8859-1, then turned back into bytes as ISO-8859-1
            ' before parsing.
            s = ReadTextFromFile(XMLJobPath)
            ' ISO-8859-1 maps each byte from 0 to 255 to one character and back, so these bytes
            ' equal the file's bytes unless the reader switched encodings because of a byte order
            ' mark.
            ms = New MemoryStream(System.Text.Encoding.GetEncoding("ISO-8859-1").GetBytes(s))
            DeserializeDocFromFile = DeserializeDocFromMemoryStream(ms)
            ' The loaded document is initialized and checked before it is returned; an exception
            ' from either call clears the result and is rethrown.
            DeserializeDocFromFile.InitializeSerializedMembers()
            DeserializeDocFromFile.VerifyJobDesignIntegrity()

        Catch ex As Exception

            DeserializeDocFromFile = Nothing
            Throw ex
        Finally

        End Try
    End Function

    Public Function DumpTextToFile(ByVal sFile As String, ByVal OutputText As String) As Boolean
        Dim fs As FileStream
        Dim sw As StreamWriter

        Try

            ' Creates or overwrites sFile without sharing it; characters outside Latin-1 are
            ' written as question marks by the encoding's default fallback.
            fs = New FileStream(sFile, FileMode.Create, FileAccess.Write, FileShare.None)
            Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
            sw = New StreamWriter(fs, encoding)
            sw.Write(OutputText)
            sw.Flush()

        Catch ex As Exception

            Throw ex

        Finally

            If Not sw Is Nothing Then
                sw.Close()
                sw = Nothing
            End If

            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If

        End Try

        ' Reached only when nothing threw; failures surface as exceptions, never as a False
        ' result.
        Return True

    End Function

    Public Function ReadTextFromFile(ByVal sFile As String) As String
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim s As String = ""

        If Not System.IO.File.Exists(sFile) Then
            Throw New Exception("File not found")
        End If

        Try

            fs = New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
            ' This StreamReader constructor also detects byte order marks, so a file starting with
            ' one is decoded with the marked encoding instead of ISO-8859-1.
            sr = New StreamReader(fs, encoding)
            s = sr.ReadToEnd()
            Return s

        Catch ex As Exception

            Throw ex
        Finally

            If Not sr Is Nothing Then
                sr.Close()
                sr = Nothing
            End If

            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If

        End Try

    End Function


End Class
End Namespace
