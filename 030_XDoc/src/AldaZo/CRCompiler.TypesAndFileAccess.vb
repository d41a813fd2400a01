' The partial CRCompiler class declares enums for output kind and instance location, a text-file
' reader, and a retrying helper that opens a file exclusively into the class-level file_stream
' field. ReadTextFile returns a fixed message for a missing file; otherwise it decodes the whole
' file and closes both streams in Finally. GetLockedFileHandle retries once a second and reports
' success as a Boolean, and callers then use file_stream. CRCompilerFeedback carries a percentage
' and message to FeedbackEventHandler delegates.
#Region "Imports"
Imports System.IO
#End Region

Namespace AldaZo

    Partial Public Class CRCompiler

        Public Enum CodeTypes As Int32
            AsEXE = 0
            AsDLL = 1
            ''' <summary>
            ''' Exe and Dll share the values of AsEXE and AsDLL, so either spelling compares equal.
            ''' </summary>
            Exe = AsEXE
            Dll = AsDLL
        End Enum

        Public Enum InstanceLocations As Int32
            Local = 0
            Server = 1
        End Enum

        'The index that CRFs FileStructure.MapDataTypeToIndex gives to text columns.
        Public Enum eDataTypeIndex As Int32
            iStringDataType = 0
        End Enum

        '##########################################################################
        Public Function ReadTextFile(ByVal sFile As String) As String

            Dim ssText As String

            Dim ts As FileStream = Nothing
            Dim m_Encoding As System.Text.Encoding
            Dim m_Encode As String
            Dim sr As StreamReader = Nothing

            ssText = ""
            m_Encode = Nothing

            ssText = ""
            If System.IO.File.Exists(sFile) = False Then
                ' A missing file produces this text instead of an exception, and callers receive
                ' it as ordinary content.
                Return "No output found"
            Else

            End If

            Try
                ' m_Encode is always Nothing here, so every call decodes as ISO-8859-1; the
                ' numeric branch would treat a digit string as a code page number.
                If (m_Encode Is Nothing) Then
                    m_Encode = "ISO-8859-1"
                End If
                If (m_Encode.Trim() = "") Then
                    m_Encode = "ISO-8859-1"
                End If

                If (IsNumeric(m_Encode)) Then
                    m_Encoding = System.Text.Encoding.GetEncoding(CType(m_Encode, Integer))
                Else
                    m_Encoding = System.Text.Encoding.GetEncoding(m_Encode)
                End If


                ' FileShare.Read lets other processes read the file meanwhile but refuses writers.
                ts = New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                sr = New StreamReader(ts, m_Encoding)
                ssText = sr.ReadToEnd()

            Catch ex As Exception
                ' Rethrowing with a bare Throw keeps the original stack trace, while Finally still
                ' closes the streams.
                Throw

            Finally

                '###################################################################
                If Not (sr Is Nothing) Then
                    ' Any error while opening or reading still closes the reader here before it is rethrown.
                    sr.Close()
                    sr = Nothing
                End If
                If Not (ts Is Nothing) Then
                    ts.Close()
                    ts = Nothing
                End If

            End Try

            Return ssText

        End Function


        ''' <summary>
        ''' Each failed attempt counts and sleeps one second, including the last one. With
        ''' m_FileTimeout = 3, failures raise lngCount to 1, 2, 3 and 4, and the loop stops once 4
        ''' &gt; 3. That gives four attempts and about four seconds before returning False.
        ''' </summary>
        Private Function GetLockedFileHandle(ByVal m_FileName As String, ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean

            Dim notKeepTrying As Boolean = True
            Dim lngCount As Int32
            Dim blnSuccess As Boolean = False

            lngCount = 0
            Do While notKeepTrying
                Try
                    ' FileShare.None keeps the file locked against all other opens. On success the
                    ' stream stays open in file_stream for the caller to use and close.
                    file_stream = New System.IO.FileStream(m_FileName, fm, fa, FileShare.None)
                    blnSuccess = True
                    notKeepTrying = False
                Catch ex As Exception
                    file_stream = Nothing
                    notKeepTrying = True
                Finally
                    If blnSuccess = False Then
                        lngCount += 1
                        Threading.Thread.Sleep(1000)
                        If lngCount > m_FileTimeout Then
                            notKeepTrying = False
                        End If
                    Else
                        notKeepTrying = False
                    End If
                End Try
            Loop

            ' file_stream is set only on the success path, so this check agrees with blnSuccess.
            If (file_stream Is Nothing) Then
                blnSuccess = False
            Else
            End If

            '#################################################################
            Return blnSuccess
            '#################################################################

        End Function
        '###################################################################

#Region "Delegates"

        Public Delegate Sub FeedbackEventHandler(ByVal e As CRCompilerFeedback)
#End Region

    End Class

    ''' <summary>
    '''   Class used to send feedback information back to the UI
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CRCompilerFeedback

#Region "Members/Properties"
        ''' <summary>
        ''' No range is enforced here; the value is passed to handlers as given.
        ''' </summary>
        Public PctComplete As Decimal
        Public Message As String
#End Region


#Region "Constructor"
        ''' <summary>
        '''   Required Constructor for our object
        ''' </summary>
        ''' <param name="PctComp">      The Percent complete for the given event</param>
        ''' <param name="Msg">    The Status message for the given event</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal PctComp As Decimal, ByVal Msg As String)
            PctComplete = PctComp
            Message = Msg
        End Sub
#End Region

    End Class
End Namespace
