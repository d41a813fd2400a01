Imports System.ComponentModel
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' Modal editor for the Excludes of a DataBeacon icon, using DataBeaconExcludesWizard. The
''' accepted collection is assigned to ExcludesObject, whose setter resets the label and rebuilds
''' the command.
''' </summary>
Public Class UITypeDataBeaconExcludeWizard
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is DataBeaconCRObjectIcon Then
            Dim theForm As New DataBeaconExcludesWizard(DirectCast(context.Instance, DataBeaconCRObjectIcon).ExcludesObject)
            theForm.ShowDialog()
            If theForm.Status Then
                DirectCast(context.Instance, DataBeaconCRObjectIcon).ExcludesObject = theForm.ExcludeObject
            End If
            theForm.Dispose()
        End If
        ' Fixed label; the excludes themselves live in ExcludesObject.
        Return "Excludes..."
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Modal editor for the FTP settings of a DataBeacon icon, using DataBeaconFTPWizard.
''' </summary>
Public Class UITypeDataBeaconFTPWizard
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim theForm As New DataBeaconFTPWizard

        If TypeOf context.Instance Is DataBeaconCRObjectIcon Then
            theForm.Alias = DirectCast(context.Instance, DataBeaconCRObjectIcon).Alias
            theForm.CubeFile = DirectCast(context.Instance, DataBeaconCRObjectIcon).CubeLocation
            theForm.FTPServer = DirectCast(context.Instance, DataBeaconCRObjectIcon).FTPObject.FTPServer
            theForm.FTPServerPath = DirectCast(context.Instance, DataBeaconCRObjectIcon).FTPObject.FTPServerPath
            theForm.FTPUsername = DirectCast(context.Instance, DataBeaconCRObjectIcon).FTPObject.FTPUsername
            theForm.FTPPassword = DirectCast(context.Instance, DataBeaconCRObjectIcon).FTPObject.FTPPassword
            theForm.FTPScript = DirectCast(context.Instance, DataBeaconCRObjectIcon).FTPObject.FTPScript
            theForm.DoFTP = DirectCast(context.Instance, DataBeaconCRObjectIcon).FTPObject.DoFTP
        End If
        theForm.ShowDialog()
        If theForm.Status Then
            If TypeOf context.Instance Is DataBeaconCRObjectIcon Then
                DirectCast(context.Instance, DataBeaconCRObjectIcon).FTPObject = theForm.FTPInfoObject
            End If
        End If
        theForm.Dispose()
        Return "FTP Wizard..."
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Modal editor for the e-mail settings of a DataBeacon icon, using DataBeaconMailer.
''' </summary>
Public Class UITypeDataBeaconMailWizard
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is DataBeaconCRObjectIcon Then
            Dim theIcon As DataBeaconCRObjectIcon = DirectCast(context.Instance, DataBeaconCRObjectIcon)
            Dim theForm As New DataBeaconMailer(theIcon.MailObject, theIcon.CubeLocation, theIcon.Name)
            theForm.ShowDialog()
            If theForm.Status Then
                theIcon.MailObject = theForm.MailObject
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
''' Modal editor for the QBE parameters of a DataBeacon icon, using DataBeaconQBEWizard. The
''' accepted collection is assigned to QBEObject, whose setter rebuilds the command.
''' </summary>
Public Class UITypeDataBeaconQBEWizard
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is DataBeaconCRObjectIcon Then
            Dim theForm As New DataBeaconQBEWizard(DirectCast(context.Instance, DataBeaconCRObjectIcon).QBEObject)
            theForm.ShowDialog()
            If theForm.Status Then
                DirectCast(context.Instance, DataBeaconCRObjectIcon).QBEObject = theForm.QBEObject
            End If
            theForm.Dispose()
        End If
        Return "Parameters..."
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
