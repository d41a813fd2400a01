Namespace AldaZo
''' <summary>
''' Edits the key cache of a database icon: whether it is on, and with the custom wizard type the
''' WHERE clause that limits the keys read and the body of the function that decides at run time
''' whether the cache is used.
''' </summary>
Public Class CacheWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only by OK. Cancel, or closing the window any other way, leaves it False.
    ''' </summary>
    Dim m_Status As Boolean = False
    Dim m_CacheObject As CacheObject

    ''' <summary>
    ''' Works on a copy, so the icon's cache object changes only when the caller takes
    ''' CacheObj after OK.
    ''' </summary>
    Public Sub New(ByVal InitCache As CacheObject)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        If InitCache Is Nothing Then
            m_CacheObject = New CacheObject
        Else
            m_CacheObject = InitCache.Clone()
        End If
        chkEnabled.Checked = m_CacheObject.Enabled
        optCustom.Checked = (m_CacheObject.CacheWizardType = CacheWizardTypes.Custom)
        optExpress.Checked = Not optCustom.Checked
        txtWhereClause.Text = m_CacheObject.WHEREClause
        txtUseCacheCode.Text = m_CacheObject.UseCacheCode
        SetControlStates()

    End Sub

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Public ReadOnly Property CacheObj() As CacheObject
        Get
            Return m_CacheObject
        End Get
    End Property

    ''' <summary>
    ''' The WHERE clause and the code only count for an enabled custom cache.
    ''' </summary>
    Private Sub SetControlStates()
        optExpress.Enabled = chkEnabled.Checked
        optCustom.Enabled = chkEnabled.Checked
        txtWhereClause.Enabled = chkEnabled.Checked And optCustom.Checked
        txtUseCacheCode.Enabled = chkEnabled.Checked And optCustom.Checked
    End Sub

    Private Sub chkEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnabled.CheckedChanged, optCustom.CheckedChanged
        SetControlStates()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_CacheObject.Enabled = chkEnabled.Checked
        If optCustom.Checked Then
            m_CacheObject.CacheWizardType = CacheWizardTypes.Custom
        Else
            m_CacheObject.CacheWizardType = CacheWizardTypes.Express
        End If
        m_CacheObject.WHEREClause = txtWhereClause.Text
        m_CacheObject.UseCacheCode = txtUseCacheCode.Text
        m_Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

End Class
End Namespace
