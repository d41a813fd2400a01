Namespace VISSys
''' <summary>
''' Decides whether the application may run, based on the license record read through RSIUserInfo
''' and on files in the application base directory. ValidateSystem calls GetInfo to sort the record
''' into a States value. Depending on that state it may show the LicenseWizard dialog or a warning
''' box, then calls GetInfo again so the later decisions see whatever the wizard changed. If the
''' result is not fatal, it sets a capability level and a scheme set from the serial number and
''' checks the recorded MAC against this machine's network adapters. Every result is kept in
''' instance fields, so callers should read KillApp, ClientCapability, Schemes and DaysLeft only
''' after ValidateSystem returns.
''' </summary>
Public Class VISCtrl

    ''' <summary>
    ''' Starts at the trial level (40) and changes only when the serial check returns one of the
    ''' recognised codes.
    ''' </summary>
    Private m_ClientCapability As String = CShort(40)
    Private m_Key As String = ""
    ''' <summary>
    ''' A value of -1 means no countdown applies. It holds the remaining days only for an
    ''' unactivated record with a usable kill date, and 99999 once the record is activated.
    ''' </summary>
    Private m_DaysLeft As Integer = -1
    Private m_KillApp As Boolean = False
    Private m_Activated As Boolean = False
    Private m_State As States = States.NoFile
    Private m_KeyFunctionalityIndicator As String = ""
    Private m_Schemes As CalnoRix.CRSmartyPants.VISSchemes
    Private m_MACAddress As String = ""
    Private m_IsMACValid As Boolean
    ''' <summary>
    ''' Compared with the recorded MAC in ValidateMAC; a match is accepted without querying any
    ''' adapter.
    ''' </summary>
    Private VISSystemFile As String = "VISSYS.DLL"
    Private m_AlreadyActivated As Boolean = False
    Private m_ForceEntry As Boolean = False

    ''' <summary>
    ''' These are the levels exposed through ClientCapability; the serial check chooses among ENT,
    ''' PRO and TRIAL.
    ''' </summary>
    Private Const ENT_VERSION As Short = 10
    Private Const PRO_VERSION As Short = 20
    Private Const PERS_VERSION As Short = 30
    Private Const TRIAL_VERSION As Short = 40
    Private Const EXPIRED_VERSION As Short = 50
    Private Const INVALID_VERSION As Short = 60

    ''' <summary>
    ''' GetInfo produces every state except ForcedActivation, which _ValidateSystem sets only when
    ''' ForceEntry is on.
    ''' </summary>
    Public Enum States
        NoFile = 0
        FileActivated = 1
        FileTrialExpired = 2
        FileActivateExpired = 3
        FileTrialDaysLeft = 4
        FileNotActivatedDaysLeft = 5
        ForcedActivation = 6
    End Enum

    Public ReadOnly Property ClientCapability() As Short
        Get
            Return m_ClientCapability
        End Get
    End Property

    ''' <summary>
    ''' If this is set before ValidateSystem, an expired or counting-down trial or unactivated
    ''' record opens the wizard instead of only showing a warning.
    ''' </summary>
    Public Property ForceEntry() As Boolean
        Get
            Return m_ForceEntry
        End Get
        Set(ByVal Value As Boolean)
            m_ForceEntry = Value
        End Set
    End Property

    ''' <summary>
    ''' Becomes True for a missing or unusable record, an expired trial or activation period, the
    ''' already-active marker, or a MAC that matches no local adapter.
    ''' </summary>
    Public ReadOnly Property KillApp() As Boolean
        Get
            Return m_KillApp
        End Get
    End Property

    Public ReadOnly Property Activated() As Boolean
        Get
            Return m_Activated
        End Get
    End Property

    Public ReadOnly Property AlreadyActivated() As Boolean
        Get
            Return m_AlreadyActivated
        End Get
    End Property

    Public ReadOnly Property KeyString() As String
        Get
            Return m_Key
        End Get
    End Property

    Public ReadOnly Property DaysLeft() As Integer
        Get
            Return m_DaysLeft
        End Get
    End Property

    Public ReadOnly Property Schemes() As CalnoRix.CRSmartyPants.VISSchemes
        Get
            Return m_Schemes
        End Get
    End Property

    Public ReadOnly Property MACAddress() As String
        Get
            Return m_MACAddress
        End Get
    End Property

    Public ReadOnly Property IsMACValid() As Boolean
        Get
            Return m_IsMACValid
        End Get
    End Property

    ''' <summary>
    ''' UserInitiated only controls whether a success message appears at the end of a passing check.
    ''' </summary>
    Public Sub ValidateSystem(ByVal UserInitiated As Boolean)
        _ValidateSystem(UserInitiated)
    End Sub

    Private Sub _ValidateSystem(ByVal UserInitiated As Boolean)
        Dim RegCode As CalnoRix.CRSmartyPants.CRxj91001001
        Dim RetCode As String
        Dim RealSerNDemoUser As Boolean
        Dim frmLic As LicenseWizard
        Dim lsf As CalnoRix.CRSmartyPants.LicenseSchemeFunctions
        Dim PathToFile As String

        ' The base directory may or may not end in a backslash, so one is added when needed before
        ' file names are appended.
        PathToFile = System.AppDomain.CurrentDomain.BaseDirectory
        If PathToFile(PathToFile.Length - 1) <> "\" Then
            PathToFile = PathToFile & "\"
        End If
        RealSerNDemoUser = False

        GetInfo()

        ' Turns the four trial or unactivated states into ForcedActivation, so the branch below
        ' opens the wizard for them as well.
        If m_ForceEntry = True Then
            If m_State = States.FileTrialExpired Then
                m_State = States.ForcedActivation
            ElseIf m_State = States.FileTrialDaysLeft Then
                m_State = States.ForcedActivation
            ElseIf m_State = States.FileNotActivatedDaysLeft Then
                m_State = States.ForcedActivation
            ElseIf m_State = States.FileActivateExpired Then
                m_State = States.ForcedActivation
            End If
        End If

        ' Each wizard branch re-reads the record afterwards, so the KillApp checks further down
        ' act on the state after the wizard closes, not the state that opened it.
        If m_State = States.NoFile Then
            frmLic = New LicenseWizard
            frmLic.CurrentState = m_State
            frmLic.ShowDialog()
            GetInfo()
        ElseIf m_State = States.FileTrialExpired Then
            frmLic = New LicenseWizard
            frmLic.CurrentState = m_State
            frmLic.ShowDialog()
            GetInfo()
        ElseIf m_State = States.ForcedActivation Then
            frmLic = New LicenseWizard
            frmLic.CurrentState = m_State
            frmLic.DaysLeft = m_DaysLeft
            frmLic.ShowDialog()
            GetInfo()
        ElseIf m_State = States.FileTrialDaysLeft Then
            ' For example, 3 days left shows the "Only 3 days left" warning, while 6 or more shows
            ' the general trial notice.
            If m_DaysLeft <= 5 Then
                MsgBox("Only " & CStr(m_DaysLeft).Trim() & " days left on your trial license!  E-mail us at vis@software-vendor.example to purchase a license.  Thank you!", MsgBoxStyle.Exclamation, "ValtaTec Integration Studio")
            Else
                MsgBox("ValtaTec Integration Studio - Trial version" & vbCrLf & "E-mail us at vis@software-vendor.example today to purchase your copy today!", MsgBoxStyle.Exclamation, "ValtaTec Integration Studio")
            End If
        ElseIf m_State = States.FileNotActivatedDaysLeft Then
            ' Two to five days get the plural warning and one day gets the final-day warning; 0 or
            ' more than 5 shows nothing.
            If m_DaysLeft > 1 And m_DaysLeft <= 5 Then
                MsgBox("Only " & CStr(m_DaysLeft).Trim() & " days left on your valid, but non-activated license!  Please activate your license today.  Thank you!", MsgBoxStyle.Exclamation, "ValtaTec Integration Studio")
            End If
            If m_DaysLeft = 1 Then
                MsgBox("Only 1 day left on your valid, but non-activated license!" & vbCrLf & "This software will not work after tomorrow" & vbCrLf & "Please activate your license today.  Thank you!", MsgBoxStyle.Exclamation, "ValtaTec Integration Studio")
            End If
        ElseIf m_State = States.FileActivateExpired Then
            MsgBox("Activation period has expired. Please activate your license today.  Thank you!", MsgBoxStyle.Exclamation, "ValtaTec Integration Studio")
            frmLic = New LicenseWizard
            frmLic.CurrentState = m_State
            frmLic.ShowDialog()
            GetInfo()
        ElseIf m_State = States.FileActivated Then
            ' Set only when the first read already reports activation, so a record activated
            ' through the wizard during this call leaves it False.
            m_AlreadyActivated = True
        End If

        ' These checks run on the state after any wizard run. Nothing here clears a True that
        ' GetInfo set earlier, for example from the already-active marker.
        If m_State = States.FileActivateExpired Then m_KillApp = True
        If m_State = States.FileTrialExpired Then m_KillApp = True
        If m_State = States.NoFile Then m_KillApp = True

        If Not m_KillApp Then
            If Not (RegCode Is Nothing) Then
                RegCode = Nothing
            End If

            RegCode = New CalnoRix.CRSmartyPants.CRxj91001001()
            ' The returned code picks the capability level; any other value keeps the current
            ' m_ClientCapability.
            RetCode = RegCode.XALATER(PathToFile & "CRResources.dll", m_Key)

            Select Case RetCode
                Case "E"
                    RealSerNDemoUser = False
                    m_ClientCapability = CShort(ENT_VERSION)
                Case "PRO"
                    RealSerNDemoUser = False
                    m_ClientCapability = CShort(PRO_VERSION)
                Case "T"
                    m_ClientCapability = CShort(TRIAL_VERSION)
            End Select
            m_KeyFunctionalityIndicator = RegCode.Input2
            If Not RegCode Is Nothing AndAlso Not RegCode.Input2 Is Nothing Then
                m_KeyFunctionalityIndicator = RegCode.Input2
            End If
            lsf = New CalnoRix.CRSmartyPants.LicenseSchemeFunctions()
            ' LoadSchemes must run before GetSchemes. The indicator taken from the serial check
            ' then selects which scheme set is kept.
            lsf.LoadSchemes()

            m_Schemes = lsf.Schemes.GetSchemes(m_KeyFunctionalityIndicator)

            lsf = Nothing
            RegCode = Nothing

            ' Runs only when the application has not already been stopped. A mismatch stops it
            ' even though the capability and schemes were already set.
            m_IsMACValid = ValidateMAC(m_MACAddress)
            If m_IsMACValid = False Then
                m_KillApp = True
                MsgBox("This software/serial number has already been activated on a different machine" & vbCrLf & "E-mail us at vis@software-vendor.example today to purchase your copy today!", MsgBoxStyle.Exclamation, "ValtaTec Integration Studio")
            End If
            If m_IsMACValid Then
                If UserInitiated Then
                    MsgBox("System has been activated, thank you!", MsgBoxStyle.Exclamation, "ValtaTec Integration Studio")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reads the license record and sets m_Key, m_MACAddress, m_Activated, m_DaysLeft, m_KillApp
    ''' and m_State. Every early exit falls back to NoFile, and any exception is logged and also
    ''' ends in NoFile.
    ''' </summary>
    Private Sub GetInfo()
        Try
            Dim PathToFile As String
            PathToFile = System.AppDomain.CurrentDomain.BaseDirectory
            If PathToFile(PathToFile.Length - 1) <> "\" Then
                PathToFile = PathToFile & "\"
            End If


            Dim bIsTrial As Boolean
            bIsTrial = True
            Dim strKillMonth As Integer
            Dim strKillDay As Integer
            Dim dtKillDate As Date
            Dim dtNow As Date
            Dim dtDiff As TimeSpan
            ' Reset first so that each early Exit Sub below leaves the state at NoFile unless a
            ' branch sets it otherwise.
            m_State = States.NoFile
            Dim ri As New CalnoRix.CRSmartyPants.RSIUserInfo()
            If ri.ReadFile Then
                If Not ri.SerialNumber Is Nothing Then
                    m_Key = ri.SerialNumber
                Else
                    m_Key = ""
                End If
                If Not ri.PickedMAC Is Nothing Then
                    m_MACAddress = ri.PickedMAC
                Else
                    m_MACAddress = ""
                End If
                ' The marker deletes VIS.LIC and ignores any deletion failure; the Finally block
                ' still forces NoFile and KillApp.
                If m_MACAddress = "ALREADYACTIVE" Then
                    Try
                        If System.IO.File.Exists(PathToFile & "VIS.LIC") Then
                            System.IO.File.Delete(PathToFile & "VIS.LIC")
                        End If
                    Catch exDelete As Exception

                    Finally
                        m_State = States.NoFile
                        m_KillApp = True
                        m_Key = ""
                    End Try
                    Exit Sub
                End If

                If m_Key.Trim() = "" Then
                    m_State = States.NoFile
                    m_Key = ""
                    Exit Sub
                End If
                ' A key made only of dashes and spaces, such as "- - - -", reduces to "----" and
                ' counts as having no serial.
                If m_Key.Replace(" ", "") = "----" Then
                    m_State = States.NoFile
                    m_Key = ""
                    Exit Sub
                End If

                If m_Key.Trim() <> "" Then
                    ' For example, "AB-131-XY" splits into three segments, and a second segment of
                    ' 131 keeps bIsTrial True. A key with fewer than three segments also stays
                    ' trial. A non-numeric second segment makes CInt throw, which ends in NoFile
                    ' through the outer catch.
                    Dim Segs() As String = m_Key.Split("-")
                    If Not Segs Is Nothing Then
                        If Segs.GetUpperBound(0) > 1 Then
                            If Not Segs(1) Is Nothing Then
                                If (CInt(Segs(1).Trim) <> 131) Then ' 131 = Trial
                                    bIsTrial = False
                                End If
                            End If
                        End If
                    End If
                End If

                If Not ri.Activated Is Nothing Then

                    If ri.Activated = "True" Then m_Activated = True Else m_Activated = False
                Else
                    m_Activated = False
                End If
                ' Only unactivated records depend on the kill date; activated records skip the
                ' date logic entirely.
                If Not m_Activated Then
                    Dim strKillDate As String
                    strKillDate = ""
                    If Not ri.KillDate Is Nothing Then
                        strKillDate = ri.KillDate.Trim()
                    End If
                    If strKillDate <> "" Then
                        Dim iRC As Integer
                        iRC = 0
                        ' iRC receives the parsed year. It stays 0 when the text is not exactly
                        ' three slash-separated parts, and ParseDate's catch sets it to 0 when the
                        ' numbers don't form a valid date, so 0 means the date is unusable.
                        dtKillDate = ParseDate(strKillDate, strKillMonth, strKillDay, iRC)
                        If iRC = 0 Then ' bad date
                            m_Key = ""
                            m_Activated = False
                            m_DaysLeft = -1
                            m_KillApp = False
                            m_State = States.NoFile
                            Exit Sub
                        End If
                        dtNow = Now()
                        dtDiff = dtKillDate.Subtract(dtNow)
                        ' CInt rounds TotalDays to the nearest whole number, with ties going to
                        ' even. The kill date has no time part, so it is midnight. For example,
                        ' 10.25 days gives 10, and -0.4 gives 0, which still counts as not
                        ' expired; only values below -0.5 become negative.
                        m_DaysLeft = CInt(dtDiff.TotalDays())

                        If m_DaysLeft < 0 Then
                            m_KillApp = True
                            ' The key's second segment, not the record, decides whether the record
                            ' is treated as a trial or as an unactivated full license.
                            If bIsTrial Then
                                m_State = States.FileTrialExpired
                                m_KillApp = True
                                m_DaysLeft = -1
                            Else
                                m_State = States.FileActivateExpired
                                m_KillApp = True
                                m_DaysLeft = -1
                            End If
                        ElseIf bIsTrial Then
                            m_State = States.FileTrialDaysLeft
                            m_KillApp = False
                        Else
                            m_State = States.FileNotActivatedDaysLeft
                            m_KillApp = False
                        End If
                        Exit Sub
                    Else
                        ' An unactivated record with no kill date is treated the same as having no
                        ' license at all.
                        m_Key = ""
                        m_Activated = False
                        m_DaysLeft = -1
                        m_KillApp = False
                        m_State = States.NoFile

                    End If
                Else
                    m_DaysLeft = 99999 ' just ridiculous number here so the user should not be bothered with it
                    m_KillApp = False
                    m_State = States.FileActivated
                End If
            Else
                m_Key = ""
                m_Activated = False
                m_DaysLeft = -1
                m_KillApp = False
                m_State = States.NoFile
            End If
        Catch exGetInfo As Exception
            SpewValidateError(exGetInfo, "GetInfo")
            m_Key = ""
            m_Activated = False
            m_DaysLeft = -1
            m_KillApp = False
            m_State = States.NoFile
        End Try
    End Sub

    ''' <summary>
    ''' Recreates ValError.log on each call, so only the most recent error is kept. Every failure is
    ''' swallowed, so logging never throws back into GetInfo.
    ''' </summary>
    Private Function SpewValidateError(ByVal ex As Exception, ByVal funcName As String)
        Dim fs As System.IO.FileStream
        Dim sw As System.IO.StreamWriter


        Try
            Dim strFilename As String
            Dim strHdr As String
            Dim strPathToFile As String

            strPathToFile = System.AppDomain.CurrentDomain.BaseDirectory
            If strPathToFile(strPathToFile.Length - 1) <> "\" Then
                strPathToFile = strPathToFile & "\"
            End If

            strPathToFile = strPathToFile & "ValError.log"

            strFilename = strPathToFile

            ' The header is the current date as MM/dd/yyyy followed by CR LF, then the text built
            ' by ProcessException.
            strHdr = Format(Now(), "MM/dd/yyyy").ToUpper() & vbCr & vbLf
            strHdr = strHdr & ProcessException(ex, funcName)

            If System.IO.File.Exists(strFilename) Then
                Try
                    System.IO.File.Delete(strFilename)
                Catch exD As Exception

                End Try

            End If
            fs = New System.IO.FileStream(strFilename, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
            sw = New System.IO.StreamWriter(fs)

            sw.Write(strHdr)
            sw.Flush()

        Catch exA As Exception

        Finally
            ' Closing the writer also closes its stream, so the later fs.Close just repeats that
            ' close.
            If sw IsNot Nothing Then
                sw.Close()
                sw = Nothing
            End If
            If fs IsNot Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Builds the text in this order: the message, the inner message in brackets, the function
    ''' name, a blank line, then the stack trace. If Ex is Nothing, Msg is never assigned and
    ''' Nothing is returned.
    ''' </summary>
    Private Function ProcessException(ByVal Ex As System.Exception, ByVal udf As String) As String
        Dim Msg As String
        Dim NL As String
        NL = vbCrLf
        If Not Ex Is Nothing Then

            Msg = Ex.Message
            If Not Ex.InnerException Is Nothing Then
                Msg = Msg & NL & " [" & Ex.InnerException.Message & "]"
            End If
            If Not udf Is Nothing Then
                Msg = Msg & NL & udf
            End If
            If Not Ex.StackTrace Is Nothing Then
                Msg = Msg & NL & NL & Ex.StackTrace
            End If
        End If

        Return Msg

    End Function


    ''' <summary>
    ''' Reads month, day and year in that order from slash-separated text. It returns the default
    ''' Date when the text is empty, has other than three parts, or fails to convert. The out values
    ''' are left untouched in the first two cases and zeroed in the last.
    ''' </summary>
    Private Function ParseDate(ByVal d As String, ByRef iMonth As Integer, ByRef iDay As Integer, ByRef iYear As Integer) As Date
        Dim Segs() As String
        Dim std As Date
        Try
            std = Nothing
            If Not d Is Nothing Then
                If d.Trim() <> "" Then
                    Segs = d.Split("/")
                    If Segs.GetUpperBound(0) = 2 Then
                        iMonth = CInt(Segs(0).Trim)
                        iDay = CInt(Segs(1).Trim)
                        iYear = CInt(Segs(2).Trim)
                        Dim dd As New Date(iYear, iMonth, iDay)
                        std = dd
                    End If
                End If
            End If
        Catch exA As Exception

            std = Nothing
            iMonth = 0
            iDay = 0
            iYear = 0
        End Try
        Return std
    End Function


    ''' <summary>
    ''' Returns True if the picked MAC equals the sentinel file name, or equals, ignoring case and
    ''' surrounding spaces, the MACAddress of any adapter that WMI reports.
    ''' </summary>
    Private Function ValidateMAC(ByVal PickedMAC As String) As Boolean

        Dim MACAddress As String
        Dim IsMatchFound As Boolean = False

        If PickedMAC Is Nothing Then
            PickedMAC = ""
        End If
        If VISSystemFile Is Nothing Then
            VISSystemFile = ""
        End If
        If PickedMAC.ToUpper.Trim() = VISSystemFile.ToUpper() Then
            Return True
        End If

        Try

            Dim query3 As New Management.ManagementObjectSearcher("SELECT * FROM win32_networkadapter")
            If query3 Is Nothing Then
                Return False
            End If
            Dim queryCollection3 As Management.ManagementObjectCollection = query3.Get()
            Dim m3 As Management.ManagementObject
            ' Adapters without a MAC are read as an empty string before the comparison.
            For Each m3 In queryCollection3
                MACAddress = m3("MACAddress")
                If MACAddress Is Nothing Then
                    MACAddress = ""
                End If
                If PickedMAC.ToUpper().Trim() = MACAddress.ToUpper().Trim() Then
                    IsMatchFound = True
                    Exit For
                End If
            Next

        Catch exM As Exception
            ' Any WMI failure counts as no match, which makes _ValidateSystem stop the
            ' application.
            IsMatchFound = False
        End Try

        Return IsMatchFound
    End Function

End Class
End Namespace
