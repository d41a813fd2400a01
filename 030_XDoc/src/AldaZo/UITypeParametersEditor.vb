Imports System.ComponentModel
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' Modal editor for the job parameters of a document or of a parameter icon, using
''' ParametersInterface on the job's parameter file. The accepted collection is assigned to
''' ParameterCollection, which brings the parameter icons' layouts up to date.
''' </summary>
Public Class UITypeParametersEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim theDoc As XDocument = Nothing
        Dim theJobWorld As LanraTor.LanraTor.CRJobWorld

        If TypeOf context.Instance Is XDocument Then theDoc = DirectCast(context.Instance, XDocument)
        If TypeOf context.Instance Is ParamCRObjectIcon Then theDoc = DirectCast(context.Instance, ParamCRObjectIcon).XDocument
        If theDoc Is Nothing Then Return "Parameters ..."

        theJobWorld = GetJobWorld(theDoc)
        If theJobWorld Is Nothing OrElse theJobWorld.ParameterFileName Is Nothing OrElse theJobWorld.ParameterFileName.Trim = "" Then
            MsgBox("Please save your job first before editing parameters", MsgBoxStyle.Information, "Warning")
            Return "Parameters ..."
        End If

        Dim theForm As New ParametersInterface(theJobWorld.ParameterFileName, theJobWorld.ParameterFileName, theDoc.ConnectionPointer, theDoc.ServerWaitTime)
        theForm.SetInteractionStyle(ParametersInterface.InteractionStyle.ForEdit)
        theForm.AllowUpdate = True
        theForm.ShowDialog()
        If theForm.Status Then
            If TypeOf context.Instance Is XDocument Then
                DirectCast(context.Instance, XDocument).ParameterCollection = theForm.Parameters
            End If
            If TypeOf context.Instance Is ParamCRObjectIcon Then
                DirectCast(context.Instance, ParamCRObjectIcon).ParameterCollection = theForm.Parameters
            End If
        End If
        theForm.Dispose()
        Return "Parameters ..."
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The job world of a saved document: the first application domain whose name matches the
    ''' document's AppDomain, with the document's file name. Nothing for an unsaved document, when
    ''' no domain matches, or on any error.
    ''' </summary>
    Friend Shared Function GetJobWorld(ByVal theDoc As XDocument) As LanraTor.LanraTor.CRJobWorld
        Dim theAppDomain As LanraTor.LanraTor.CRApplicationDomain = Nothing
        Dim i As Integer
        Try
            If theDoc Is Nothing OrElse theDoc.Filename Is Nothing Then Return Nothing
            If theDoc.Filename.Trim = "" OrElse theDoc.Filename.Trim.ToUpper = "UNTITLED" Then Return Nothing
            If theDoc.CurrentAppDomains IsNot Nothing Then
                For i = 0 To theDoc.CurrentAppDomains.GetUpperBound(0)
                    If theDoc.CurrentAppDomains(i).m_ApplicationDomainName = theDoc.AppDomain Then
                        theAppDomain = theDoc.CurrentAppDomains(i)
                        Exit For
                    End If
                Next
            End If
            If theAppDomain Is Nothing Then Return Nothing
            Return New LanraTor.LanraTor.CRJobWorld(theDoc.Filename, theDoc.AppDomain, theAppDomain.m_FilePath)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class

''' <summary>
''' Modal editor for the global declarations and the Sub New body of a job, using
''' GlobalVariables.
''' </summary>
Public Class UITypeGlobalsCode
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is XDocument Then
            Dim theDoc As XDocument = DirectCast(context.Instance, XDocument)
            Dim theForm As New GlobalVariables
            theForm.VariablesCode = theDoc.GlobalVarCode
            theForm.NewCode = theDoc.GlobalNewCode
            theForm.InitializeIntellisenseForVB()
            theForm.ConfigureSyntaxEditorForVB()
            theForm.ShowDialog()
            If theForm.Status Then
                theDoc.GlobalVarCode = theForm.VariablesCode
                theDoc.GlobalNewCode = theForm.NewCode
            End If
            theForm.Dispose()
        End If
        Return "Code..."
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
