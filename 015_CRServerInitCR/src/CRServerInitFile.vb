' Keeps the CRInit settings in an XML file named CRServerInit.xml in the application's base
' directory, creating it with defaults on first use. Reading and writing both close any open
' stream through Cleanup and then call GetLockedFileHandle. That method opens the file with
' FileShare.None, retrying once a second, and leaves the handle in infile_stream for
' XmlSerializer. ReadConfigfile always leaves ConfigSettings set, to defaults on failure, but
' keeps the file open after a successful read until Cleanup or the next read or write runs.
Imports System.IO
Imports System.Xml.Serialization

Public Class CRServerInitFile


#Region "Private Members"
    Private m_ConfigSettings As CRInit
    Private infile_stream As FileStream
    Private m_Filename As String
    ''' <summary>
    ''' Maximum count of failed one-second open attempts; a value of 30 allows up to 31 tries.
    ''' </summary>
    Private m_Filetimeout As Integer
#End Region

#Region "Properties"
    Public Sub New()
        Dim strTarget As String
        strTarget = System.AppDomain.CurrentDomain.BaseDirectory
        If strTarget.Chars(strTarget.Length - 1) <> "\" Then strTarget = strTarget & "\"
        m_Filename = strTarget & "CRServerInit.xml"
        m_Filetimeout = 30

        ' The write result is ignored, so the defaults stay in memory even if the file cannot be
        ' created.
        If Not File.Exists(m_Filename) Then
            'write new file
            m_ConfigSettings = New CRInit
            WriteConfigFile()
        Else
            ReadConfigfile()
        End If

    End Sub

    ''' <summary>
    ''' Errors from Close are swallowed and the field is cleared either way, so a second call does
    ''' nothing.
    ''' </summary>
    Public Sub Cleanup()

        If Not (infile_stream Is Nothing) Then
            Try
                infile_stream.Close()
            Catch
            Finally
                infile_stream = Nothing
            End Try

        End If
    End Sub

    Public Property ConfigSettings() As CRInit
        Get
            Return m_ConfigSettings
        End Get
        Set(ByVal Value As CRInit)
            m_ConfigSettings = Value
        End Set
    End Property
#End Region

#Region "Private Functions"
    Public Function ReadConfigfile() As Boolean
        Dim retval As Boolean = True

        ' Cleared first so the Finally block can tell whether this read produced settings.
        m_ConfigSettings = Nothing

        'close the file stream if it is open
        Cleanup()

        'serialize the configsettings object
        Try
            ' When no handle could be obtained, neither branch runs and m_ConfigSettings stays
            ' Nothing, so the Finally block substitutes defaults.
            If GetLockedFileHandle(FileMode.Open, FileAccess.Read) Then
                If Not infile_stream Is Nothing Then
                    Dim cfgSerializer As New XmlSerializer(GetType(CRInit))
                    m_ConfigSettings = DirectCast(cfgSerializer.Deserialize(infile_stream), CRInit)
                    retval = True
                Else
                    retval = False
                End If
            End If
        Catch ex As Exception
            'some error happened with the serialization
            retval = False 'just return an empty initfile
            m_ConfigSettings = Nothing
            Cleanup()
        Finally
            ' Decides the result for every path. No settings gives a fresh CRInit, a closed stream
            ' and False; a successful deserialize returns True with the stream still open.
            If m_ConfigSettings Is Nothing Then
                m_ConfigSettings = New CRInit
                retval = False
                Cleanup()
            Else
                retval = True
            End If
        End Try

        Return retval
    End Function

    Public Function WriteConfigFile() As Boolean

        Dim retval As Boolean = False
        Try
            'close the file stream if it is open
            Cleanup()

            ' FileMode.Create truncates an existing file, and the Finally below closes the stream
            ' whatever happens.
            If GetLockedFileHandle(FileMode.Create, FileAccess.Write) Then
                'serialize the configsettings object
                Dim cfgSerializer As New XmlSerializer(GetType(CRInit))
                cfgSerializer.Serialize(infile_stream, m_ConfigSettings)
                retval = True
            Else
                retval = False
            End If
        Catch ex As Exception
            retval = False
        Finally
            'close the file stream if it is open
            Cleanup()
        End Try

        Return retval


    End Function
#End Region

#Region "Helper Functions"
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
        Dim bRepeat As Boolean
        bRepeat = True
        Dim filetimeoutinc As Integer
        Dim processedFile As Boolean
        processedFile = False
        filetimeoutinc = 0
        While bRepeat
            Try
                ' FileShare.None makes the open fail while any other handle is open on the file,
                ' and that failure is what drives the retry.
                infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)
                processedFile = True
                bRepeat = False
            Catch ex As Exception
                infile_stream = Nothing
                bRepeat = True
            Finally
                If Not processedFile Then
                    filetimeoutinc = filetimeoutinc + 1
                    System.Threading.Thread.Sleep(1000)
                    ' Example: with m_Filetimeout at 30, the 31st failure raises the count to 31,
                    ' which exceeds 30 and ends the loop after about 31 seconds of sleep.
                    If filetimeoutinc > m_Filetimeout Then bRepeat = False
                Else
                    bRepeat = False
                End If
            End Try
        End While

        If infile_stream Is Nothing Then processedFile = False

        Return processedFile
    End Function
#End Region

End Class
