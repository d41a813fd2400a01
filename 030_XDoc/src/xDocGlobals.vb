' Shared helpers that show a server error in a message box and append timestamped trace entries to
' text files. Trace files go either to a fixed folder under the user's Documents folder or to a
' full path the caller gives. GetMyDocumentsPath supplies that folder with a trailing backslash so
' plain concatenation forms the path. The writers open the file for create or append, and if that
' fails they delete the file and try once more. If no stream can be opened, the entry is dropped
' without an error.
#Region "   Includes"
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.Mail
Imports System.Security.Cryptography
Imports System.Drawing
Imports PelreTo.PririRia

#End Region

Public Module xDocGlobals

    ''' <summary>
    ''' Shows a modal, blocking message box only for a CRServerError; the error code is always
    ''' listed, and every other field appears on its own CR LF line only when it is not Nothing.
    ''' </summary>
    Public Sub BuildServerErrorMessage(ByVal obj As Object)
        Dim sOut As String
        Dim sCRLF As String = vbCr & vbLf

        sOut = ""
        ' TypeOf ... Is is False for Nothing and for any other type, so such input produces no
        ' output at all.
        If (obj IsNot Nothing) AndAlso TypeOf obj Is CRServerError Then
            Dim ServerError As CRServerError = CType(obj, CRServerError)

            'Did the object cast work out
            If (ServerError IsNot Nothing) Then

                ' Str adds a leading space to non-negative numbers, e.g. Str(42) gives " 42", so
                ' the line reads "Error Code:  42".
                sOut &= "Error Code: " & Str(ServerError.ErrorCode) & sCRLF

                If ServerError.ErrorMessage IsNot Nothing Then
                    sOut &= "Error Message: " & ServerError.ErrorMessage & sCRLF
                End If

                If ServerError.FromServerFunction IsNot Nothing Then
                    sOut &= "From Server Function: " & ServerError.FromServerFunction & sCRLF
                End If

                If ServerError.AttemptingWhat IsNot Nothing Then
                    sOut &= "Attempting: " & ServerError.AttemptingWhat & sCRLF
                End If

                If ServerError.OtherInfo IsNot Nothing Then
                    sOut &= "Other Info: " & ServerError.OtherInfo & sCRLF
                End If


                MsgBox(sOut, MsgBoxStyle.Critical, "Error occurred")

            End If

        End If

    End Sub


    ''' <summary>
    ''' The target folder is not created here, so if Documents\ELDENIA\Trace does not exist, every
    ''' open attempt fails and nothing is written.
    ''' </summary>
    Public Sub TraceLog(ByVal FileNameNoPath As String, ByVal sOutput As String)
        Dim sw As StreamWriter = Nothing
        Dim fs As FileStream = Nothing
        Dim sLine As String
        Dim sPathApp As String
        Dim iCounter As Integer
        Dim sCRLF As String = vbCr & vbLf
        Dim sFullPathAndFile As String

        Try
            sPathApp = GetMyDocumentsPath()
            sPathApp &= "ELDENIA\Trace\"

            iCounter = 0
            sFullPathAndFile = sPathApp & FileNameNoPath

            ' A new file is opened with Create and an existing one with Append;
            ' FileShare.ReadWrite lets other processes read or write the file while it is open.
            If Not File.Exists(sFullPathAndFile) Then
                Try
                    fs = New FileStream(sFullPathAndFile, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                Catch ex As Exception
                    fs = Nothing
                End Try

            Else

                Try
                    fs = New FileStream(sFullPathAndFile, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                Catch ex As Exception
                    fs = Nothing

                End Try


            End If

            ' Fallback when the first open failed, for example because the file was locked: delete
            ' it and create a fresh one, losing earlier entries, or append again if the delete
            ' itself failed.
            If fs Is Nothing Then
                Try
                    If File.Exists(sFullPathAndFile) Then
                        File.Delete(sFullPathAndFile)
                    End If
                Catch ex As Exception
                End Try
                If Not File.Exists(sFullPathAndFile) Then
                    Try
                        fs = New FileStream(sFullPathAndFile, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        fs = New FileStream(sFullPathAndFile, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                    Catch ex As Exception
                    End Try
                End If


            End If

            ' Still no stream means the entry is silently skipped instead of raising to the
            ' caller.
            If fs Is Nothing Then Exit Sub


            ' Entry format is "*Trace: " plus the short date, long time and " - ", in the current
            ' culture's formats. The two CR LFs plus WriteLine's own newline leave two blank lines
            ' after each entry.
            sLine = "*Trace: " & Now.ToShortDateString() & " " & Now.ToLongTimeString() & " - "
            sw = New StreamWriter(fs)
            sw.WriteLine(sLine & sOutput & sCRLF & sCRLF)

            'end file output

            sw.Flush()
            fs.Flush()

        Catch ex As Exception
            ' Failures while writing reach the caller, unlike failures to open, which were
            ' absorbed above.
            Throw ex
        Finally
            ' Closing the writer also closes fs, and closing fs a second time has no effect.
            If Not sw Is Nothing Then
                sw.Close()
                sw = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Any error, such as a locked file or a missing folder, is swallowed, so callers cannot tell
    ''' whether the delete happened.
    ''' </summary>
    Public Sub DeleteTraceLog(ByVal FileNameNoPath As String)
        Dim sPathApp As String
        Dim sFullPathAndFile As String

        Try
            sPathApp = GetMyDocumentsPath()
            sPathApp &= "ELDENIA\Trace\"

            sFullPathAndFile = sPathApp & FileNameNoPath

            If File.Exists(sFullPathAndFile) Then
                File.Delete(sFullPathAndFile)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same open, retry and write sequence as TraceLog, but the caller's string is used as the
    ''' complete path with nothing prepended.
    ''' </summary>
    Public Sub TraceLogServer(ByVal FullPathAndFile As String, ByVal sOutput As String)
        Dim sw As StreamWriter = Nothing
        Dim fs As FileStream = Nothing
        Dim sLine As String
        Dim sFullPathAndFile As String
        Dim sCRLF As String = vbCr & vbLf


        Try
            sFullPathAndFile = FullPathAndFile

            If Not File.Exists(sFullPathAndFile) Then
                Try
                    fs = New FileStream(sFullPathAndFile, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                Catch ex As Exception
                    fs = Nothing
                End Try

            Else

                Try
                    fs = New FileStream(sFullPathAndFile, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                Catch ex As Exception
                    fs = Nothing

                End Try


            End If

            If fs Is Nothing Then
                Try
                    If File.Exists(sFullPathAndFile) Then
                        File.Delete(sFullPathAndFile)
                    End If
                Catch ex As Exception
                End Try
                If Not File.Exists(sFullPathAndFile) Then
                    Try
                        fs = New FileStream(sFullPathAndFile, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        fs = New FileStream(sFullPathAndFile, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                    Catch ex As Exception
                    End Try
                End If


            End If

            If fs Is Nothing Then Exit Sub


            sLine = "*Trace: " & Now.ToShortDateString() & " " & Now.ToLongTimeString() & " - "
            sw = New StreamWriter(fs)
            sw.WriteLine(sLine & sOutput & sCRLF & sCRLF)

            'end file output

            sw.Flush()
            fs.Flush()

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

    End Sub


    ''' <summary>
    ''' Deletes the file at the given path if it exists and swallows any error.
    ''' </summary>
    Public Sub DeleteTraceLogServer(ByVal FullPathAndFile As String)
        Dim sFullPathAndFile As String


        Try
            sFullPathAndFile = FullPathAndFile

            If File.Exists(sFullPathAndFile) Then
                File.Delete(sFullPathAndFile)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the Personal folder with a trailing backslash, e.g. "C:\Docs" becomes "C:\Docs\". If
    ''' the lookup yields an empty string, the index -1 throws, the error is caught, and "" is
    ''' returned. The trace paths are then relative to the current directory.
    ''' </summary>
    Public Function GetMyDocumentsPath() As String
        Dim sOut As String = ""
        Dim sPathApp As String = ""

        Try

            sPathApp = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            If sPathApp(sPathApp.Length - 1) <> "\" Then
                sPathApp &= "\"
            End If

            sOut = sPathApp

        Catch ex As Exception
        End Try

        Return sOut
    End Function
End Module
