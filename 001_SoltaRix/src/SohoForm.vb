''' <summary>
''' The licence entry dialog. Read Status after it closes, True only when OK accepted and saved a
''' key.
''' </summary>
Public Class SohoForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' conf is kept and written only when OK accepts a key.
    ''' </summary>
    Public Sub New(ByVal conf As BradaVex.CR.CRConfigFile)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_ConfFile = conf
        ' While this is False, Cancel closes with Status False and leaves the global capability
        ' untouched. Callers set it before showing the form.
        Me.ForceEntryOrDie = False

    End Sub

#End Region

#Region "== Private Data =="
    Private m_Status As Boolean
    Private m_Key1 As String
    Private m_Key2 As String
    Private m_Key3 As String
    Private m_Key4 As String
    Private m_Key5 As String
    Private m_chk As CalnoRix.CRSmartyPants.CRxj91001001
    Private m_ConfFile As BradaVex.CR.CRConfigFile
    ' Force a valid key entry or just drop dead (Shut your big yap?)
    Public ForceEntryOrDie As Boolean
#End Region

#Region "== Form Events =="

    '***************************************************************************************
    ' Name: SohoForm_Load
    '       Setup for the form. Load resources.
    '
    Private Sub SohoForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Force a invalid state as we have to earn truth.
        m_Status = False
        ' The Piece properties must be set before the form loads, because they are read only here.
        If Not m_Key1 Is Nothing Then
            Key1.Text = m_Key1.ToString
        Else
            Key1.Text = ""
        End If
        If Not m_Key2 Is Nothing Then
            Key2.Text = m_Key2.ToString
        Else
            Key2.Text = ""
        End If
        If Not m_Key3 Is Nothing Then
            Key3.Text = m_Key3.ToString
        Else
            Key3.Text = ""
        End If
        If Not m_Key4 Is Nothing Then
            Key4.Text = m_Key4.ToString
        Else
            Key4.Text = ""
        End If
        If Not m_Key5 Is Nothing Then
            Key5.Text = m_Key5.ToString
        Else
            Key5.Text = ""
        End If

        Me.lblTRIAL.Visible = False
        ' The trial key is filled in only when all five boxes are empty. One filled piece
        ' suppresses it and keeps the label hidden.
        If Key1.Text = "" And Key2.Text = "" And Key3.Text = "" And Key4.Text = "" And Key5.Text = "" Then
            Key1.Text = "5028"
            Key2.Text = "0131"
            Key3.Text = "9456"
            Key4.Text = "4788"
            Key5.Text = "7445"
            Me.lblTRIAL.Visible = True
        End If

    End Sub
#End Region

#Region "== Button Events =="

    '***************************************************************************************
    ' Name: btnOK_Click
    '       On OK, the user has decided to exit.
    '       If the key is correct, the attempt was made by the user, or the data is a demo
    '       key.  It is in a couple of places is wrong, we just have to admit the mistake 
    '       and restart.  Note Demo key is the user key 5028-0131-9456-4788-7445.
    '
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim verified As Boolean

        Try
            ' Retrieve the key.
            m_Key1 = Key1.Text.Trim
            m_Key2 = Key2.Text.Trim
            m_Key3 = Key3.Text.Trim
            m_Key4 = Key4.Text.Trim
            m_Key5 = Key5.Text.Trim

            ' A second segment of "7570" is refused before the checker runs, so nothing is saved,
            ' Status stays False and the dialog stays open for another try.
            If m_Key2 = "7570" Then

                Dim newkey As String
                newkey = "Your key is no longer valid for this version." & Chr(13) & Chr(10)
                newkey = newkey & "Please e-mail sales@vendor.example to obtain your updated key" & Chr(13) & Chr(10)
                newkey = newkey + "Thank you!"
                MsgBox(newkey, MsgBoxStyle.Exclamation, "Invalid Serial Number")
                Exit Sub
            End If


            ' Try the new key
            m_chk = New CalnoRix.CRSmartyPants.CRxj91001001
            m_chk.Input1 = m_Key1
            m_chk.Input2 = m_Key2
            m_chk.Input3 = m_Key3
            m_chk.Input4 = m_Key4
            m_chk.Input5 = m_Key5

            ' DaysLeft, read in the "T" case, comes from this same checker instance, so it must be
            ' read before Finally drops it.
            verified = m_chk.Keis()  ' Validates key and sets properties

            If verified = False Then
                MsgBox("Invalid number", MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            End If

            ' Fool these bastards.
            Dim sAns As String
            Dim sPth As String
            sPth = System.AppDomain.CurrentDomain.BaseDirectory

            ' Adds a separator only if one is missing, so "C:\App" and "C:\App\" both give
            ' "C:\App\CRResources.dll".
            If (sPth.Chars(sPth.Length - 1) <> "\") Then sPth = sPth & "\"
            ' The key passed here comes from the text boxes. It holds the same trimmed pieces as
            ' the m_Key fields, joined with dashes.
            sAns = m_chk.XALATER(sPth & "CRResources.dll", BuildKey)
            ' Only "EXP", "INVALID" and answers containing "ERROR" leave before the save. Every
            ' other answer stores the key.
            Select Case sAns
                Case "E"
                    ClientCapability = Globals.CoreClientCaps.soltaRixCapEnterprise
                Case "PRO"
                    ClientCapability = Globals.CoreClientCaps.soltaRixCapProfessional
                Case "PERS"
                    ClientCapability = Globals.CoreClientCaps.soltaRixCapPersonal
                Case "HOME"
                    ClientCapability = Globals.CoreClientCaps.soltaRixCapHome


                Case "T"
                    ' We get here in the case of opening a shared resource tables that do not have a 
                    ' 4 digit serial number stored in them. Or..... a key one was entered that was wrong!
                    ClientCapability = Globals.CoreClientCaps.soltaRixCapInvalidSerialNumber
                    ' What days remain?
                    ClientTrialDaysLeft = CInt(m_chk.DaysLeft)

                ' This case must stay ahead of Case Else, or its "ERROR" text would show a message
                ' and block the save. Here the key is saved with the trial days at -1.
                Case "EXAMINEERROR"
                    ClientCapability = Globals.CoreClientCaps.soltaRixCapInvalidSerialNumber
                    ClientTrialDaysLeft = -1 ' Version Resource Not Found.


                Case "EXP"

                    MsgBox("The trial period has expired, please e-mail us at support@vendor.example to obtain a valid key", MsgBoxStyle.Information, "Warning")
                    ClientCapability = Globals.CoreClientCaps.soltaRixCapEvalExpired
                    ClientTrialDaysLeft = -1 ' Expired
                    Exit Sub
                Case "INVALID"
                    MsgBox("Invalid serial number", MsgBoxStyle.Information, "Warning")
                    ClientCapability = Globals.CoreClientCaps.soltaRixCapInvalid
                    Exit Sub
                Case Else
                    ' The match is case-sensitive. An answer with no upper-case "ERROR" falls
                    ' through and the key is saved with ClientCapability left as it was.
                    If InStr(sAns, "ERROR", CompareMethod.Binary) > 0 Then
                        MsgBox(sAns, MsgBoxStyle.Exclamation, "ValtaTec Integration Studio")
                        ' Major error. There is something wrong with the package.
                        ClientCapability = Globals.CoreClientCaps.soltaRixCapInvalid
                        Exit Sub
                    End If


            End Select

            ' Save the new data.
            m_ConfFile.ConfigSettings.Key1 = m_Key1
            m_ConfFile.ConfigSettings.Key2 = m_Key2
            m_ConfFile.ConfigSettings.Key3 = m_Key3
            m_ConfFile.ConfigSettings.Key4 = m_Key4
            m_ConfFile.ConfigSettings.Key5 = m_Key5
            m_ConfFile.WriteConfigFile()

        Catch ex As System.Exception
            ' Any exception leaves Status False and keeps the form open. If it is thrown before
            ' WriteConfigFile, nothing is stored.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Exit Sub
        Finally
            ' This also runs on every early Exit Sub, so each click builds a new checker.
            m_chk = Nothing
        End Try

        ' Success.
        m_Status = True
        Me.Close()
    End Sub

    '***************************************************************************************
    ' Name: btnCancel_Click
    '       Exit the form.
    '
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim verified As Boolean

        ' A forced Cancel only sets the global capability and trial days. It never writes the
        ' config file, and Status is still False. "EXP", "INVALID" and any unlisted answer all map
        ' to an expired evaluation with -1 days.
        If Me.ForceEntryOrDie Then
            Try

                ' Retrieve the key.
                m_Key1 = Key1.Text.Trim
                m_Key2 = Key2.Text.Trim
                m_Key3 = Key3.Text.Trim
                m_Key4 = Key4.Text.Trim
                m_Key5 = Key5.Text.Trim

                ' Try the new key
                m_chk = New CalnoRix.CRSmartyPants.CRxj91001001
                m_chk.Input1 = m_Key1
                m_chk.Input2 = m_Key2
                m_chk.Input3 = m_Key3
                m_chk.Input4 = m_Key4
                m_chk.Input5 = m_Key5

                verified = m_chk.Keis()  ' Validates key and sets properties

                If verified = False Then
                    m_Status = False
                    ClientCapability = Globals.CoreClientCaps.soltaRixCapEvalExpired
                    ClientTrialDaysLeft = -1
                    Me.Close()

                End If

                ' Fool these bastards.
                Dim sAns As String
                Dim sPth As String
                sPth = System.AppDomain.CurrentDomain.BaseDirectory

                If (sPth.Chars(sPth.Length - 1) <> "\") Then sPth = sPth & "\"
                sAns = m_chk.XALATER(sPth & "CRResources.dll", BuildKey)
                Select Case sAns
                    Case "E"
                        ClientCapability = Globals.CoreClientCaps.soltaRixCapEnterprise
                    Case "PRO"
                        ClientCapability = Globals.CoreClientCaps.soltaRixCapProfessional
                    Case "PERS"
                        ClientCapability = Globals.CoreClientCaps.soltaRixCapPersonal
                    Case "HOME"
                        ClientCapability = Globals.CoreClientCaps.soltaRixCapHome
                    Case "T"
                        ' We get here in the case of opening a shared resource tables that do not have a 
                        ' 4 digit serial number stored in them. Or..... a key one was entered that was wrong!
                        ClientCapability = Globals.CoreClientCaps.soltaRixCapInvalidSerialNumber
                        ' What days remain?
                        ClientTrialDaysLeft = CInt(m_chk.DaysLeft)
                    Case "EXAMINEERROR"
                        ClientCapability = Globals.CoreClientCaps.soltaRixCapInvalidSerialNumber
                        ClientTrialDaysLeft = -1
                    Case "EXP"
                        ClientCapability = Globals.CoreClientCaps.soltaRixCapEvalExpired
                        ClientTrialDaysLeft = -1
                    Case "INVALID"
                        ClientCapability = Globals.CoreClientCaps.soltaRixCapEvalExpired
                        ClientTrialDaysLeft = -1
                    Case Else
                        ClientCapability = Globals.CoreClientCaps.soltaRixCapEvalExpired
                        ClientTrialDaysLeft = -1
                End Select

            Catch ex As System.Exception
                ClientCapability = Globals.CoreClientCaps.soltaRixCapEvalExpired
                ClientTrialDaysLeft = -1
            Finally
                m_chk = Nothing
            End Try
        End If
        ' Fail
        m_Status = False
        Me.Close()
    End Sub

#End Region

#Region "== Public Interface =="

    ''' <summary>
    ''' This is False until OK succeeds and is reset on every load. Cancel always leaves it False.
    ''' </summary>
    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property
    ''' <summary>
    ''' Reflects the current box text, not the last saved pieces.
    ''' </summary>
    Public ReadOnly Property FullKey() As String
        Get
            Return BuildKey()
        End Get
    End Property
    ''' <summary>
    ''' Set before showing to prefill the box. After OK it holds the trimmed text.
    ''' </summary>
    Public Property Piece1() As String
        Set(ByVal Value As String)
            m_Key1 = Value
        End Set
        Get
            Return m_Key1
        End Get
    End Property

    Public Property Piece2() As String
        Set(ByVal Value As String)
            m_Key2 = Value
        End Set
        Get
            Return m_Key2
        End Get
    End Property

    Public Property Piece3() As String
        Set(ByVal Value As String)
            m_Key3 = Value
        End Set
        Get
            Return m_Key3
        End Get
    End Property

    Public Property Piece4() As String
        Set(ByVal Value As String)
            m_Key4 = Value
        End Set
        Get
            Return m_Key4
        End Get
    End Property

    Public Property Piece5() As String
        Set(ByVal Value As String)
            m_Key5 = Value
        End Set
        Get
            Return m_Key5
        End Get
    End Property


#End Region

#Region "== Private Helper Functions =="
    '   ***************************************************************************************
    ' Name: BuildKey
    '       Builds the full key from the key pieces.  Making it more human readable.
    '
    Public Function BuildKey() As String
        If Key1.Text Is Nothing Then Return ""
        If Key2.Text Is Nothing Then Return ""
        If Key3.Text Is Nothing Then Return ""
        If Key4.Text Is Nothing Then Return ""
        If Key5.Text Is Nothing Then Return ""

        ' For example, pieces " 5028", "0131", "9456", "4788", "7445 " give
        ' "5028-0131-9456-4788-7445".
        Return Key1.Text.Trim & "-" & Key2.Text.Trim & "-" & Key3.Text.Trim & "-" & Key4.Text.Trim & "-" & Key5.Text.Trim

    End Function
#End Region

End Class
