' Lets the user edit the mail settings of one named object. Load copies a passed visMailObject
' into the controls and adds the object name to the caption. OK builds a new visMailObject from
' the controls and checks it. When the checks pass, OK sets Status to True and closes the form.
' The caller reads Status first, then MailObject.
Imports RTL

Namespace AldaZo
Public Class visMailDialog
    Inherits System.Windows.Forms.Form

    Dim m_MailInfo As visMailObject
    Dim m_ReturnedObject As visMailObject
    ''' <summary>
    ''' Reset to False on each Load; only an OK click that passes validation sets it to True.
    ''' </summary>
    Dim m_Status As Boolean
    Dim m_ObjectName As String


    Public Sub New(ByVal MailInfo As visMailObject, ByVal ObjName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.m_MailInfo = MailInfo
        m_ObjectName = ObjName
    End Sub

    Private Sub visMailDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Status = False
        ' When MailInfo is Nothing, the controls keep their designer defaults.
        If Not m_MailInfo Is Nothing Then
            txtTo.Text = m_MailInfo.m_To
            txtFrom.Text = m_MailInfo.m_From
            txtCC.Text = m_MailInfo.m_CC
            txtBCC.Text = m_MailInfo.m_BCC
            txtServer.Text = m_MailInfo.m_SmtpServer
            txtRe.Text = m_MailInfo.m_Re
            txtMemo.Text = m_MailInfo.m_Memo
            chkDoSendEmail.Checked = m_MailInfo.m_DoMail
            chkSendJobLog.Checked = m_MailInfo.m_SendJobLogInEmail
        End If
        ' The caption reads "<title> - [<name>]".
        Me.Text = Me.Text & " - [" & m_ObjectName & "]"
    End Sub

    Public Property Status() As Boolean
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until OK is clicked. It still holds the last built object after a failed validation
    ''' or a later Cancel, so check Status first.
    ''' </summary>
    Public ReadOnly Property MailObject() As visMailObject
        Get
            Return m_ReturnedObject
        End Get
    End Property

    ''' <summary>
    ''' Hiding the checkbox keeps its Checked value, which OK still copies.
    ''' </summary>
    Public Sub ShowJobLogOption(ByVal ShowOption As Boolean)
        chkSendJobLog.Visible = ShowOption
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Each OK click builds a new object, so values from an earlier rejected attempt don't
        ' carry over.
        If m_ReturnedObject Is Nothing Then
            m_ReturnedObject = New visMailObject
        Else
            m_ReturnedObject = Nothing
            m_ReturnedObject = New visMailObject
        End If


        ' Validate and required fields
        m_ReturnedObject.m_To = txtTo.Text
        m_ReturnedObject.m_From = txtFrom.Text
        m_ReturnedObject.m_CC = txtCC.Text
        m_ReturnedObject.m_BCC = txtBCC.Text
        m_ReturnedObject.m_SmtpServer = txtServer.Text
        m_ReturnedObject.m_Re = txtRe.Text
        m_ReturnedObject.m_Memo = txtMemo.Text
        m_ReturnedObject.m_DoMail = chkDoSendEmail.Checked
        m_ReturnedObject.m_SendJobLogInEmail = chkSendJobLog.Checked

        ' Default all to standard port 25
        m_ReturnedObject.m_SmtpPort = "25"

        ' The checks run only when sending is enabled. A blank or whitespace To or From field
        ' keeps the dialog open with Status False.
        If chkDoSendEmail.Checked Then
            If txtTo.Text.Trim = "" Then
                MsgBox("The To field is required to e-mail", MsgBoxStyle.Information, "Validation")
                Exit Sub
            End If
            If txtFrom.Text.Trim = "" Then
                MsgBox("The From field is required to e-mail", MsgBoxStyle.Information, "Validation")
                Exit Sub
            End If
        End If
        m_Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    Private Sub txtSMTPPort_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not IsNumeric(AscW(CStr(e.KeyValue))) Then e.Handled = True
    End Sub
End Class

<Serializable()> _
Public Class visMailObject
    ''' <summary>
    ''' A serializable holder of settings whose defaults are empty strings, mail off and port "25".
    ''' </summary>
    Public m_DoMail As Boolean = False
    Public m_SmtpServer As String = ""
    Public m_SmtpPort As String = "25"
    Public m_From As String = ""
    Public m_To As String = ""
    Public m_CC As String = ""
    Public m_BCC As String = ""
    Public m_Re As String = ""
    Public m_Memo As String = ""
    Public m_SendJobLogInEmail As Boolean = False
End Class
End Namespace
