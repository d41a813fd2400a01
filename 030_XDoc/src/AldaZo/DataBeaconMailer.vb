' Edits the mail settings for one object in a modal-style dialog. On Load the fields are filled
' from the supplied DataBeaconMailInfo, if one was given. On OK a new DataBeaconMailInfo is built
' from the fields and checked. If the checks pass, the form closes with Status set to True.
' Callers should read Status before trusting MailObject, since Cancel closes the form with Status
' False.
Namespace AldaZo
Partial Public Class DataBeaconMailer
    Inherits System.Windows.Forms.Form

#Region " Member Variables "

    Private m_MailInfo As DataBeaconMailInfo
    ''' <summary>
    ''' Settings built from the form on OK. It is Nothing until OK is first pressed, and the
    ''' incoming m_MailInfo is never changed.
    ''' </summary>
    Private m_ReturnedObject As DataBeaconMailInfo
    Private m_CubeFileName As String
    Private m_Status As Boolean
    Private m_ObjectName As String

#End Region

#Region " Constructor "

    Public Sub New(ByVal MailInfo As DataBeaconMailInfo, ByVal CubeName As String, ByVal ObjName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_MailInfo = MailInfo
        m_CubeFileName = CubeName
        m_ObjectName = ObjName
    End Sub

#End Region

    Private Sub DataBeaconMailer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Status is reset on every Load, so only a later successful OK can make it True.
        m_Status = False
        If m_MailInfo IsNot Nothing Then
            txtTo.Text = m_MailInfo.m_To
            txtFrom.Text = m_MailInfo.m_From
            txtCC.Text = m_MailInfo.m_CC
            txtBCC.Text = m_MailInfo.m_BCC
            txtServer.Text = m_MailInfo.m_SmtpServer
            txtRe.Text = m_MailInfo.m_Re
            txtMemo.Text = m_MailInfo.m_Memo
            ' m_DoMail keeps the flag as text, such as "True" from CStr(True), so CBool turns it
            ' back into a Boolean here.
            chkDoMailCube.Checked = CBool(m_MailInfo.m_DoMail)
        End If

        ' For an object named Sales, the title becomes "<caption> - [Sales]".
        Me.Text = Me.Text + " - [" + m_ObjectName + "]"

    End Sub

#Region " Properties "

    Public Property Status() As Boolean
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set
    End Property

    Public ReadOnly Property MailObject() As DataBeaconMailInfo
        Get
            Return m_ReturnedObject
        End Get
    End Property

#End Region

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Each OK press starts from a fresh object, so values from an earlier rejected attempt do
        ' not carry over.
        If m_ReturnedObject Is Nothing Then
            m_ReturnedObject = New DataBeaconMailInfo
        Else
            m_ReturnedObject = Nothing
            m_ReturnedObject = New DataBeaconMailInfo
        End If

        m_ReturnedObject.m_To = txtTo.Text
        m_ReturnedObject.m_From = txtFrom.Text
        m_ReturnedObject.m_CC = txtCC.Text
        m_ReturnedObject.m_BCC = txtBCC.Text
        m_ReturnedObject.m_SmtpServer = txtServer.Text
        m_ReturnedObject.m_Re = txtRe.Text
        m_ReturnedObject.m_Memo = txtMemo.Text
        m_ReturnedObject.m_DoMail = CStr(chkDoMailCube.Checked)

        ' These checks run only when mailing is on. On failure the form stays open and Status is
        ' unchanged, but MailObject already holds the entered values.
        If chkDoMailCube.Checked Then
            If txtTo.Text.Trim = "" Then
                MsgBox("The To field is required to e-mail", MsgBoxStyle.Information, "Validation")
                Exit Sub
            End If

            If txtFrom.Text.Trim = "" Then
                MsgBox("The From field is required to e-mail", MsgBoxStyle.Information, "Validation")
                Exit Sub
            End If

            If txtServer.Text.Trim = "" Then
                MsgBox("The SMTP Server field is required to e-mail", MsgBoxStyle.Information, "Validation")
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

End Class

<Serializable()> _
Public Class DataBeaconMailInfo
    Public m_DoMail As String
    Public m_SmtpServer As String
    Public m_From As String
    Public m_To As String
    Public m_CC As String
    Public m_BCC As String
    Public m_Re As String
    Public m_Memo As String

    Public Sub New()
        ' Defaults are mailing off, stored as the text of False, and empty strings elsewhere, so
        ' Load never assigns Nothing to a text box.
        m_DoMail = CStr(False)
        m_SmtpServer = ""
        m_From = ""
        m_To = ""
        m_CC = ""
        m_BCC = ""
        m_Re = ""
        m_Memo = ""
    End Sub
End Class
End Namespace
