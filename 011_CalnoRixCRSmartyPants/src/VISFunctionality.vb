' Keeps an in-memory table of on/off switches indexed by a key ID and a function ID, stored on
' disk as an encrypted VISFuncs.dat in the application base directory. ReadFile decrypts that file
' and refills the table. ImportFromFile refills it from a plain tab-separated file instead.
' WriteFile encrypts the current table and replaces the file. IsOn and GetFormattedText only read
' the table, and WriteFile writes whatever it holds, so an empty table gives an encrypted empty
' file.
Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports CREncryption

Public Class VISFunctionality

#Region " 'Instance Properties/Fields "
    ''' <summary>
    ''' ReadFile and WriteFile both pass this value to Crypto, so a file can only be read back with
    ''' the value it was written with.
    ''' </summary>
    Dim encPass As String = "<encryption-passphrase>"
    ''' <summary>
    ''' Each entry's key is trimmed KeyID followed directly by FuncID, and its value is the
    ''' comma-joined string "KeyID,FuncID,OnOff".
    ''' </summary>
    Dim VISFuncs As New Hashtable()
    Dim encPath As String
    Dim appDomainPath As String = AppDomain.CurrentDomain.BaseDirectory
#End Region

    Sub New()
        ' Adds a trailing backslash when it is missing, so that appending the file name gives a
        ' valid path.
        If appDomainPath(appDomainPath.Length - 1) <> "\" Then
            appDomainPath = appDomainPath & "\"
        End If
        encPath = appDomainPath & "VISFuncs.dat"
    End Sub

#Region " IsOn "
    Public Function IsOn(ByVal FunctionID As String, ByVal KeyID As String) As Boolean
        Dim VISItem As String
        Dim VISItemParts As String()
        Dim TargID As String
        Dim OnOff As String
        Try
            If VISFuncs Is Nothing Then ReadFile()
            ' Example: IsOn("FUNC", " K1 ") looks up "K1FUNC". A stored "K1,FUNC,1" splits into
            ' three parts, and part 2 is "1", so the result is True.
            TargID = KeyID.Trim() & FunctionID.Trim()
            VISItem = CType(VISFuncs(TargID), String)
            If VISItem Is Nothing Then Return False
            VISItemParts = VISItem.Split(",".ToCharArray())
            ' An entry must have exactly three comma fields. Anything else counts as off.
            If VISItemParts.GetUpperBound(0) <> 2 Then Return False
            OnOff = VISItemParts(2)
            ' Only "1" after trimming means on. "0", "yes" or an empty flag give False, as does
            ' any exception above.
            If OnOff.Trim() = "1" Then Return True
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region " GetFormattedText "

    Public Function GetFormattedText() As String
        Dim ReturnString As String
        Dim CRLF As String = vbCrLf
        Dim OnOff As String
        Dim FuncData As String
        Dim VISItemParts As String()
        Dim FuncID As String
        Dim KeyID As String
        Dim SingleItem As String
        Try
            If VISFuncs Is Nothing Then ReadFile()
            ' SortedList orders the rows by the second field followed by the first. Add throws on
            ' a duplicate, and the Catch then shows a message box and returns "".
            Dim sl As New SortedList
            For Each SingleItem In VISFuncs.Values
                VISItemParts = SingleItem.Split(",".ToCharArray())
                If VISItemParts.GetUpperBound(0) = 2 Then
                    FuncID = VISItemParts(0)
                    KeyID = VISItemParts(1)
                    OnOff = VISItemParts(2)
                    sl.Add(KeyID & FuncID, SingleItem)
                End If
            Next
            If sl Is Nothing = False Then
                ReturnString = ""
                SingleItem = ""
                For Each SingleItem In sl.Values
                    VISItemParts = SingleItem.Split(",".ToCharArray())
                    If VISItemParts.GetUpperBound(0) = 2 Then
                        FuncID = VISItemParts(0)
                        KeyID = VISItemParts(1)
                        OnOff = VISItemParts(2)
                        ' Each row has the first field padded to 20 characters, a tab, the second
                        ' field padded to 10, a tab, the flag and CRLF.
                        ReturnString = ReturnString & FuncID.PadRight(20) & vbTab & KeyID.PadRight(10) & vbTab & OnOff & CRLF
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return ""
        End Try
        Return ReturnString
    End Function

#End Region

#Region " ImportFromFile "
    Public Function ImportFromFile(ByVal path As String) As Boolean
        Dim ReturnBool As Boolean = True
        Dim VISItemParts As String()
        Dim FuncID As String
        Dim KeyID As String
        Dim OnOff As String
        Dim vFile As FileStream
        Dim vRead As StreamReader
        Dim encryptedVar As String
        Dim parsedVar As String()

        Dim appDomainPath As String = AppDomain.CurrentDomain.BaseDirectory
        If appDomainPath(appDomainPath.Length - 1) <> "\" Then
            appDomainPath = appDomainPath & "\"
        End If

        ' The table is replaced before the existence check, so a missing file leaves it empty and
        ' the function returns False.
        VISFuncs = New Hashtable

        If (File.Exists(path)) Then
            Try
                vFile = New FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
                vRead = New StreamReader(vFile)
                If vRead.Peek() >= 1 Then
                    encryptedVar = vRead.ReadToEnd()
                End If

                ' Splitting on CR alone leaves an LF at the start of each following line. Lines
                ' ending in CRLF still parse because the fields are trimmed before use.
                parsedVar = encryptedVar.Split(vbCr.ToCharArray())
                For Each vItem As String In parsedVar
                    VISItemParts = vItem.Split(vbTab.ToCharArray())

                    If VISItemParts.GetUpperBound(0) = 2 Then
                        FuncID = VISItemParts(0)
                        KeyID = VISItemParts(1)
                        OnOff = VISItemParts(2)
                        ' Because KeyID and FuncID are joined without a separator, pairs such as
                        ' A/BC and AB/C give the same key. Hashtable.Add then throws, which ends
                        ' the load with only the earlier entries kept and returns False.
                        VISFuncs.Add(KeyID.Trim() & FuncID.Trim(), KeyID.Trim() & "," & FuncID.Trim() & "," & OnOff.Trim())
                    End If
                Next
                ' True is returned only after every line has been processed. A missing file or any
                ' exception falls through to False.
                Return True
            Catch ex As Exception
                ReturnBool = False
            Finally
                If Not vRead Is Nothing Then
                    vRead.Close()
                    vRead = Nothing
                End If
                If Not vFile Is Nothing Then
                    vFile.Close()
                    vFile = Nothing
                End If
            End Try
        End If
        ReturnBool = False
        Return ReturnBool
    End Function
#End Region

#Region " ReadFile "
    Public Function ReadFile() As Object
        Dim ReturnBool As Boolean = True
        Dim VISItemParts As String()
        Dim FuncID As String
        Dim KeyID As String
        Dim OnOff As String
        Dim parsedStr As String
        Dim vFile As FileStream
        Dim vRead As StreamReader
        Dim encryptedVar As String
        Dim parsedVar As String()

        Dim appDomainPath As String = AppDomain.CurrentDomain.BaseDirectory
        If appDomainPath(appDomainPath.Length - 1) <> "\" Then
            appDomainPath = appDomainPath & "\"
        End If

        Dim encPass2 As String = encPass
        ' The old contents are discarded first, so a failed or partial load never merges with
        ' earlier entries.
        VISFuncs = New Hashtable
        If (File.Exists(encPath)) Then
            Try
                vFile = New FileStream(encPath, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
                vRead = New StreamReader(vFile)
                If vRead.Peek() >= 1 Then
                    encryptedVar = vRead.ReadToEnd()
                End If

                Dim iC As New CRCryptographyServices.Crypto(encPass2)
                ' The decrypted text is expected in WriteFile's layout: comma-separated rows, each
                ' ending in CRLF.
                parsedStr = iC.DecryptString(encryptedVar)

                parsedVar = parsedStr.Split(vbCr.ToCharArray())
                For Each vItem As String In parsedVar
                    VISItemParts = vItem.Split(",".ToCharArray())

                    If VISItemParts.GetUpperBound(0) = 2 Then
                        FuncID = VISItemParts(0)
                        KeyID = VISItemParts(1)
                        OnOff = VISItemParts(2)
                        VISFuncs.Add(KeyID.Trim() & FuncID.Trim(), KeyID.Trim() & "," & FuncID.Trim() & "," & OnOff.Trim())
                    End If
                Next
                ' The Finally block closes the reader and stream before this value reaches the
                ' caller.
                Return True
            Catch ex As Exception
                ReturnBool = False
            Finally
                If Not vRead Is Nothing Then
                    vRead.Close()
                    vRead = Nothing
                End If
                If Not vFile Is Nothing Then
                    vFile.Close()
                    vFile = Nothing
                End If
            End Try
        End If
        ReturnBool = False
        Return ReturnBool
    End Function
#End Region

#Region " WriteFile "
    Public Function WriteFile() As Object
        Dim myFile As FileStream
        Dim vWrite As StreamWriter

        Dim appDomainPath As String = AppDomain.CurrentDomain.BaseDirectory
        If appDomainPath(appDomainPath.Length - 1) <> "\" Then
            appDomainPath = appDomainPath & "\"
        End If

        Dim encPass2 As String = encPass
        Try
            If (File.Exists(encPath)) Then
                Try
                    ' A failed delete is ignored, because FileMode.Create below truncates an
                    ' existing file anyway.
                    File.Delete(encPath)
                Catch ex As Exception
                End Try
            End If
            myFile = New FileStream(encPath, FileMode.Create, FileAccess.Write, FileShare.None)
            vWrite = New StreamWriter(myFile)
            Dim sL As String
            sL = ""
            For Each vItem As String In VISFuncs.Values
                ' Each value is followed by CRLF. This matches ReadFile's CR split, and the
                ' leftover LF is removed by Trim.
                sL = sL & vItem & Chr(13) & Chr(10)
            Next
            'Encrypt secured var
            Dim iC As New CRCryptographyServices.Crypto(encPass2)
            Dim sLEncrypted As String = iC.EncryptString(sL)

            vWrite.Write(sLEncrypted)
            vWrite.Flush()
        Catch ex As Exception
            ' Errors go back to the caller after the Finally block closes the writer and the
            ' stream. On success the function has no Return, so callers get Nothing.
            Throw ex
        Finally
            If Not vWrite Is Nothing Then
                vWrite.Close()
                vWrite = Nothing
            End If
            If Not myFile Is Nothing Then
                myFile.Close()
                myFile = Nothing
            End If

        End Try
    End Function
#End Region

End Class
