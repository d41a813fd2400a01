Imports System.ComponentModel
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' Modal editor that picks the job a Run Job icon starts, using ServerFileOpenSave in Open mode.
''' The pick is stored with SetJobInfo; the grid keeps its fixed label.
''' </summary>
Public Class UITypeEditorSelectBatchJob
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is BATCHJobCRObjectIcon Then
            Dim theIcon As BATCHJobCRObjectIcon = DirectCast(context.Instance, BATCHJobCRObjectIcon)
            Dim theForm As New ServerFileOpenSave(theIcon.XDocument.ConnectionPointer, theIcon.XDocument.CurrentRoles)
            Dim theAppDomainPath As String = ""
            Dim i As Integer

            theForm.DialogType = ServerFileOpenSave.ServerFileDialogTypes.Open
            theForm.ShowFiles = True
            theForm.HeaderText = "Select the job to run"
            theForm.ShowDialog()
            If theForm.Status Then
                ' The application domain path comes from the document's list of domains; the
                ' first domain with the selected name is used.
                If theIcon.XDocument.CurrentAppDomains IsNot Nothing Then
                    For i = 0 To theIcon.XDocument.CurrentAppDomains.GetUpperBound(0)
                        If theIcon.XDocument.CurrentAppDomains(i).m_ApplicationDomainName = theForm.SelectedAppDomain Then
                            theAppDomainPath = theIcon.XDocument.CurrentAppDomains(i).m_FilePath
                            Exit For
                        End If
                    Next
                End If
                theIcon.SetJobInfo(theForm.SelectedDesignName, theForm.SelectedPath, theForm.SelectedAppDomain, theAppDomainPath)
            End If
            theForm.Dispose()
        End If
        Return "Select Job..."
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Modal editor for the jobs a Wait For Jobs icon waits on, using SelectJobsForm on the
''' document's application domain.
''' </summary>
Public Class UITypeEditorSelectJobs
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is BATCHWaitForJobsCRObjectIcon Then
            Dim theIcon As BATCHWaitForJobsCRObjectIcon = DirectCast(context.Instance, BATCHWaitForJobsCRObjectIcon)
            Dim theAppDomain As LanraTor.LanraTor.CRApplicationDomain = Nothing
            Dim i As Integer

            If theIcon.XDocument.CurrentAppDomains IsNot Nothing Then
                For i = 0 To theIcon.XDocument.CurrentAppDomains.GetUpperBound(0)
                    If theIcon.XDocument.CurrentAppDomains(i).m_ApplicationDomainName = theIcon.XDocument.AppDomain Then
                        theAppDomain = theIcon.XDocument.CurrentAppDomains(i)
                        Exit For
                    End If
                Next
            End If
            Dim theForm As New SelectJobsForm(theIcon.Connection, theAppDomain, theIcon.InternalSelectedJobs)
            theForm.ShowDialog()
            If theForm.Status Then
                theIcon.InternalSelectedJobs = theForm.SelectedJobs
            End If
            theForm.Dispose()
        End If
        Return "Jobs..."
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Modal editor that picks the job parameter a Folder Watch icon maps the found file path to,
''' using SelectParameterForm. Returns the parameter name, or the old value on cancel.
''' </summary>
Public Class UITypeEditorSelectParameter
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is BATCHFolderWatchCRObjectIcon Then
            Dim theIcon As BATCHFolderWatchCRObjectIcon = DirectCast(context.Instance, BATCHFolderWatchCRObjectIcon)
            Dim theJobWorld As LanraTor.LanraTor.CRJobWorld = UITypeParametersEditor.GetJobWorld(theIcon.XDocument)
            If theJobWorld Is Nothing Then
                MsgBox("Please save your job first before selecting parameters", MsgBoxStyle.Information, "Warning")
                Return value
            End If
            Using theForm As New SelectParameterForm(SelectParameterForm.ParameterListTypes.AllParameters, theJobWorld, theIcon.Connection, theIcon.WaitTime)
            theForm.ShowDialog()
            If theForm.Status Then
                Return theForm.SelectedParameter
            End If
            End Using
        End If
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Modal editor for the mail sent when a job aborts (Run Job and Wait For Jobs icons), or for the
''' status report mail, using visMailDialog.
''' </summary>
Public Class UITypeJobMailerOnAbort
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim theForm As visMailDialog = Nothing

        If TypeOf context.Instance Is BATCHJobCRObjectIcon Then
            theForm = New visMailDialog(DirectCast(context.Instance, BATCHJobCRObjectIcon).NotifyOnAbortInternal, DirectCast(context.Instance, BATCHJobCRObjectIcon).Name)
            ' Only the Run Job icon sends its job log with the mail.
            theForm.ShowJobLogOption(True)
        End If
        If TypeOf context.Instance Is BATCHWaitForJobsCRObjectIcon Then
            theForm = New visMailDialog(DirectCast(context.Instance, BATCHWaitForJobsCRObjectIcon).NotifyOnAbortInternal, DirectCast(context.Instance, BATCHWaitForJobsCRObjectIcon).Name)
            theForm.ShowJobLogOption(False)
        End If
        If TypeOf context.Instance Is BATCHStatusReportCRObjectIcon Then
            theForm = New visMailDialog(DirectCast(context.Instance, BATCHStatusReportCRObjectIcon).MailToInternal, DirectCast(context.Instance, BATCHStatusReportCRObjectIcon).Name)
            theForm.ShowJobLogOption(False)
        End If
        If theForm IsNot Nothing Then
            theForm.ShowDialog()
            If theForm.Status Then
                If TypeOf context.Instance Is BATCHJobCRObjectIcon Then
                    DirectCast(context.Instance, BATCHJobCRObjectIcon).NotifyOnAbortInternal = theForm.MailObject
                End If
                If TypeOf context.Instance Is BATCHWaitForJobsCRObjectIcon Then
                    DirectCast(context.Instance, BATCHWaitForJobsCRObjectIcon).NotifyOnAbortInternal = theForm.MailObject
                End If
                If TypeOf context.Instance Is BATCHStatusReportCRObjectIcon Then
                    DirectCast(context.Instance, BATCHStatusReportCRObjectIcon).MailToInternal = theForm.MailObject
                End If
            End If
            theForm.Dispose()
        End If
        Return "Email..."
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Modal editor for the mail sent when a Run Job icon's job completes, using visMailDialog.
''' </summary>
Public Class UITypeJobMailerOnCompletion
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is BATCHJobCRObjectIcon Then
            Dim theForm As New visMailDialog(DirectCast(context.Instance, BATCHJobCRObjectIcon).NotifyOnCompletionInternal, DirectCast(context.Instance, BATCHJobCRObjectIcon).Name)
            theForm.ShowJobLogOption(True)
            theForm.ShowDialog()
            If theForm.Status Then
                DirectCast(context.Instance, BATCHJobCRObjectIcon).NotifyOnCompletionInternal = theForm.MailObject
            End If
            theForm.Dispose()
        End If
        Return "Email..."
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
