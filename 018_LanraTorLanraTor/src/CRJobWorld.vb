' Builds the set of file paths a single job uses: its folder, executable, DLL, VB and C# sources,
' log, stats, control and parameter files, and design file. It also builds the shared status and
' scheduler XML paths. The two constructors with arguments fill in the job name, relative sub
' path, app domain name and base path, and then call SetupPaths. The three-argument one first
' takes the name and relative path out of a full job file path. The parameterless constructor
' works everything out from the running AppDomain's base directory and friendly name instead.
' Setting a property stores the value as given and does not rebuild the other paths.
Imports System


<Serializable()> _
Public Class CRJobWorld
  Private m_JobPath As String
  Private m_JobPathAsDll As String
  Private m_PathOnly As String
  Private m_ExePathOnly As String
  Private m_JobDesignFile As String
  Private m_JobName As String
  Private m_StatusFilePath As String            ' Central location to JobStatus files
  Private m_LogFileName As String
  Private m_StatsFileName As String
  Private m_ControlFileName As String
  Private m_JobStatusFileName As String
  Private m_ParameterFileName As String
  ''' <summary>
  ''' Every constructor replaces this default. The three-argument constructor reads it only when the
  ''' job path it is given contains no "JOBS".
  ''' </summary>
  Private m_RelativePath As String = "\"        ' Appended to Jobs path specifies subdirectories within the main Jobs area
  Private m_AppDomainName As String             ' Name of the running appdomain
  Private m_AppDomainPath As String             ' High level path - passed on by CRScheduler or UI
  Private m_SchedulerPath As String             ' Path to the CRScheduler XML file used by CRScheduler

  ''' <summary>
  ''' Only the parameterless constructor sets this, to 30; the other constructors leave it at 0.
  ''' </summary>
  Private m_FileTimeout As Integer              ' # seconds a CRLogFile or CRStatsFile will wait for the retry

  Private m_VBFileName As String
  Private m_CSFileName As String

  Public Sub New(ByVal JobName As String, _
                 ByVal RelativePath As String, _
                 ByVal AppDomainName As String, _
                 ByVal AppDomainPath As String)

    m_AppDomainName = AppDomainName
    m_AppDomainPath = AppDomainPath
    m_RelativePath = RelativePath
    m_JobName = JobName

    SetupPaths()

  End Sub

  ''' <summary>
  ''' The order matters here: BuildRelativePathFromJobPath stores m_RelativePath itself, and
  ''' SetupPaths needs both that value and m_JobName to be set before it runs.
  ''' </summary>
  Public Sub New(ByVal JobFilename As String, _
                 ByVal AppDomainName As String, _
                 ByVal AppDomainPath As String)

    m_AppDomainName = AppDomainName
    m_AppDomainPath = AppDomainPath
    m_RelativePath = BuildRelativePathFromJobPath(JobFilename)
    m_JobName = ExtractJobName(JobFilename)

    SetupPaths()

  End Sub
  Public Sub New()

    m_AppDomainName = ""
    m_AppDomainPath = ""
    m_PathOnly = ""
    m_ExePathOnly = ""
    m_RelativePath = ""
    m_JobName = ""
    m_JobPath = ""
    m_JobPathAsDll = ""
    m_StatusFilePath = ""
    m_LogFileName = ""
    m_StatsFileName = ""
    m_ControlFileName = ""
    m_JobStatusFileName = ""
    m_ParameterFileName = ""
    m_JobDesignFile = ""
    m_VBFileName = ""
    m_CSFileName = ""

    SetupPathsBasedOnCurrentDirectory()

  End Sub
  Public Property JobPath() As String
    Get
      Return m_JobPath
    End Get
    Set(ByVal Value As String)
      m_JobPath = Value
    End Set
  End Property
  Public Property JobPathAsDll() As String
    Get
      Return m_JobPathAsDll
    End Get
    Set(ByVal Value As String)
      m_JobPathAsDll = Value
    End Set
  End Property
  Public Property FileTimeout() As Integer
    Get
      Return m_FileTimeout
    End Get
    Set(ByVal Value As Integer)
      m_FileTimeout = Value
    End Set
  End Property
  Public Property VBFileName() As String
    Get
      Return m_VBFileName
    End Get
    Set(ByVal Value As String)
      m_VBFileName = Value
    End Set
  End Property
  Public Property CSFileName() As String
    Get
      Return m_CSFileName
    End Get
    Set(ByVal Value As String)
      m_CSFileName = Value
    End Set
  End Property
  Public Property JobDesignFile() As String
    Get
      Return m_JobDesignFile
    End Get
    Set(ByVal Value As String)
      m_JobDesignFile = Value
    End Set
  End Property
  Public Property JobName() As String
    Get
      Return m_JobName
    End Get
    Set(ByVal Value As String)
      m_JobName = Value
    End Set
  End Property
  Public Property PathOnly() As String
    Get
      Return m_PathOnly
    End Get
    Set(ByVal Value As String)
      m_PathOnly = Value
    End Set
  End Property
  Public Property ExePathOnly() As String
    Get
      Return m_ExePathOnly
    End Get
    Set(ByVal Value As String)
      m_ExePathOnly = Value
    End Set
  End Property
  Public Property RelativePath() As String
    Get
      Return m_RelativePath
    End Get
    Set(ByVal Value As String)
      m_RelativePath = Value
    End Set
  End Property
  Public Property AppDomainName() As String
    Get
      Return m_AppDomainName
    End Get
    Set(ByVal Value As String)
      m_AppDomainName = Value
    End Set
  End Property
  Public Property AppDomainPath() As String
    Get
      Return m_AppDomainPath
    End Get
    Set(ByVal Value As String)
      m_AppDomainPath = Value
    End Set
  End Property
  Public Property StatusFilePath() As String
    Get
      Return m_StatusFilePath
    End Get
    Set(ByVal Value As String)
      m_StatusFilePath = Value
    End Set
  End Property
  Public Property SchedulerPath() As String
    Get
      Return m_SchedulerPath
    End Get
    Set(ByVal Value As String)
      m_SchedulerPath = Value
    End Set
  End Property
  Public Property LogFileName() As String
    Get
      Return m_LogFileName
    End Get
    Set(ByVal Value As String)
      m_LogFileName = Value
    End Set
  End Property
  Public Property StatsFileName() As String
    Get
      Return m_StatsFileName
    End Get
    Set(ByVal Value As String)
      m_StatsFileName = Value
    End Set
  End Property
  Public Property ControlFileName() As String
    Get
      Return m_ControlFileName
    End Get
    Set(ByVal Value As String)
      m_ControlFileName = Value
    End Set
  End Property
  Public Property JobStatusFileName() As String
    Get
      Return m_JobStatusFileName
    End Get
    Set(ByVal Value As String)
      m_JobStatusFileName = Value
    End Set
  End Property
  Public Property ParameterFileName() As String
    Get
      Return m_ParameterFileName
    End Get
    Set(ByVal Value As String)
      m_ParameterFileName = Value
    End Set
  End Property

  ''' <summary>
  ''' Example: with base path "C:\CR", domain "Dom", relative path "\Sub\" and job "J", the
  ''' executable becomes "C:\CR\Dom\Jobs\Sub\crj_J\J.exe". The design file becomes
  ''' "C:\CR\Dom\Jobs\Sub\J.xml" and the status file "C:\CR\Dom\CRJobStatus.xml". The relative path
  ''' has to start and end with "\" for the separators to line up.
  ''' </summary>
  Public Function SetupPaths()

    m_StatusFilePath = m_AppDomainPath

    ' An empty base path gets no backslash, so the paths then begin at the domain name.
    If m_StatusFilePath.Trim = "" Then
    Else
      If m_StatusFilePath.Chars(m_StatusFilePath.Length - 1) = "\" Then
      Else
        m_StatusFilePath = m_StatusFilePath & "\"
      End If
    End If

    Dim sDir As String
    ' The folder uses the trimmed job name, while the file names below use m_JobName as it stands.
    sDir = "crj_" & m_JobName.Trim & "\"

    ' StatusFilePath still holds only the base path at this point. Every path must be built before
    ' m_StatusFilePath is changed into the status file path further down.
    m_ControlFileName = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath & sDir & m_JobName & "Ctrl.crf"
    m_LogFileName = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath & sDir & m_JobName & "Log.crf"
    m_StatsFileName = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath & sDir & m_JobName & "Stats.crf"
    m_ParameterFileName = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath & sDir & m_JobName & "Param.crf"
    m_JobPath = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath & sDir & m_JobName & ".exe"
    m_JobPathAsDll = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath & sDir & m_JobName & "Job.dll"
    m_VBFileName = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath & sDir & m_JobName & ".vb"
    m_CSFileName = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath & sDir & m_JobName & ".cs"
    m_PathOnly = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath

    m_ExePathOnly = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath & sDir
    m_JobDesignFile = StatusFilePath & m_AppDomainName & "\Jobs" & RelativePath & m_JobName & ".xml"

    m_SchedulerPath = m_StatusFilePath & m_AppDomainName & "\CRScheduler.xml"
    ' From here on, StatusFilePath and JobStatusFileName both hold the full path to
    ' CRJobStatus.xml.
    m_StatusFilePath = m_StatusFilePath & m_AppDomainName & "\CRJobStatus.xml"
    Me.m_JobStatusFileName = m_StatusFilePath

  End Function
  ''' <summary>
  ''' The job name is the AppDomain friendly name up to its first dot, so "MyJob.exe" becomes
  ''' "MyJob". Its files go under the base directory plus "crj_MyJob\". JobPath, JobPathAsDll,
  ''' ExePathOnly, JobDesignFile, StatusFilePath and SchedulerPath are not set here and keep the ""
  ''' given by the constructor.
  ''' </summary>
  Private Function SetupPathsBasedOnCurrentDirectory()
    Dim sCurrentDirectory As String
    Dim sTempRelativePath As String
    Dim sTempTestPath As String
    Dim sJobName As String
    Dim sDir As String
    Dim iEndOfRelativePath As Integer
    Dim i As Integer

    m_FileTimeout = 30

    sCurrentDirectory = System.AppDomain.CurrentDomain.BaseDirectory
    If sCurrentDirectory.Chars(sCurrentDirectory.Length - 1) <> "\" Then
      sCurrentDirectory = sCurrentDirectory & "\"
    End If

    sJobName = System.AppDomain.CurrentDomain.FriendlyName
    ' The test is > 0 rather than >= 0, so a name that begins with a dot is kept whole.
    If sJobName.IndexOf(".") > 0 Then sJobName = sJobName.Substring(0, sJobName.IndexOf("."))

    If InStr(sCurrentDirectory.ToUpper, "JOBS") <> 0 Then      ' Called from UI where 'Jobs\' would be part of the path
      sTempTestPath = sCurrentDirectory & System.AppDomain.CurrentDomain.FriendlyName
      ' InStr returns the 1-based position p of "JOBS", and Substring(p + 3) begins just after
      ' those four letters. For example, "C:\X\Jobs\A\" gives "\A\", and the loop below keeps
      ' everything up to the last "\".
      sTempRelativePath = sCurrentDirectory.Substring(InStr(sTempTestPath.ToUpper, "JOBS") + 3)
      For i = sTempRelativePath.Length - 1 To 0 Step -1
        If sTempRelativePath.Chars(i) = "\" Then
          iEndOfRelativePath = i
          Exit For
        End If
      Next i
      m_RelativePath = sTempRelativePath.Substring(0, iEndOfRelativePath + 1)
    Else                                                      ' Called from CRScheduler
      m_RelativePath = sTempTestPath
    End If

    sDir = "crj_" & sJobName.Trim & "\"

    m_PathOnly = sCurrentDirectory
    m_JobName = sJobName
    m_VBFileName = sCurrentDirectory & sDir & sJobName.Trim & ".vb"
    m_CSFileName = sCurrentDirectory & sDir & sJobName.Trim & ".cs"
    m_LogFileName = sCurrentDirectory & sDir & sJobName.Trim & "Log.crf"
    m_StatsFileName = sCurrentDirectory & sDir & sJobName.Trim & "Stats.crf"
    m_ControlFileName = sCurrentDirectory & sDir & sJobName.Trim & "Ctrl.crf"
    m_ParameterFileName = sCurrentDirectory & sDir & sJobName.Trim & "Param.crf"
    ' This job status file is per job and sits in the job's folder, unlike the shared
    ' CRJobStatus.xml that SetupPaths uses.
    m_JobStatusFileName = sCurrentDirectory & sDir & sJobName.Trim & "Status.crf"

  End Function
  ''' <summary>
  ''' Stores its result in m_RelativePath as well as returning it. Example:
  ''' "C:\CR\Dom\Jobs\Sub\crj_J\J.exe" gives "\Sub\crj_J\" after the "JOBS" step. "CRJ_" is then
  ''' found at 1-based position 6, and Substring(0, 5) leaves "\Sub\".
  ''' </summary>
  Public Function BuildRelativePathFromJobPath(ByVal FullJobPathAndName As String) As String

    Dim sTempRelativePath As String
    Dim sFull As String
    Dim iEndOfRelative As Integer
    Dim i As Integer

    If FullJobPathAndName Is Nothing Then Return "\"
    If FullJobPathAndName Is "" Then Return "\"

    If InStr(FullJobPathAndName.ToUpper, "JOBS") <> 0 Then
      sFull = FullJobPathAndName
      sTempRelativePath = FullJobPathAndName.Substring(InStr(sFull.ToUpper, "JOBS") + 3)
      For i = sTempRelativePath.Length - 1 To 0 Step -1
        If sTempRelativePath.Chars(i) = "\" Then
          iEndOfRelative = i
          Exit For
        End If
      Next i
      m_RelativePath = sTempRelativePath.Substring(0, iEndOfRelative + 1)
    End If

    iEndOfRelative = -1
    ' Cuts the path at the job's own "crj_" folder, so only the subdirectories under Jobs remain.
    ' The match ignores case because of ToUpper.
    iEndOfRelative = InStr(m_RelativePath.ToUpper, "CRJ_")
    If iEndOfRelative > 0 Then
      m_RelativePath = m_RelativePath.Substring(0, iEndOfRelative - 1)
    End If

    Return m_RelativePath

  End Function
  ''' <summary>
  ''' Takes the file name between the last "\" or "/" and the next dot. For "C:\A\J.exe" the last
  ''' separator is at index 4 and InStr(6, ...) finds the dot at position 7. That gives a length of
  ''' 7 - 1 - 5 = 1, so the result is "J".
  ''' </summary>
  Public Function ExtractJobName(ByVal FullJobPathAndName As String) As String

    Dim sFull As String
    Dim sLen As String
    Dim iEndOfFilename As Integer = -1
    Dim i As Integer

    If FullJobPathAndName Is Nothing Then Return ""
    If FullJobPathAndName Is "" Then Return ""

    Try
      sFull = FullJobPathAndName
      For i = sFull.Length - 1 To 0 Step -1
        If sFull.Chars(i) = "\" Or sFull.Chars(i) = "/" Then
          iEndOfFilename = i
          Exit For
        End If
      Next i

      ' The first dot after the last separator of either kind, 1-based. With no dot there the
      ' length goes negative and the catch returns "".
      sLen = InStr(iEndOfFilename + 2, FullJobPathAndName, ".")

      ' sLen holds the dot's position as text, and CDbl turns it back into a number for the length
      ' sum.
      sFull = FullJobPathAndName.Substring(iEndOfFilename + 1, CDbl(sLen) - 1 - (iEndOfFilename + 1))

    Catch ex As Exception
      sFull = ""
    Finally
    End Try

    Return sFull
  End Function

End Class
