Imports System.Drawing.Design
Imports System.ComponentModel
Imports XDoc.AldaZoApplication

Namespace AldaZo
    ''' <summary>
    ''' Property-grid editor for a document's post-job Visual Basic code, edited in a modal
    ''' CodeWindow.
    ''' </summary>
    Public Class UITypePostJobCode
        Inherits System.Drawing.Design.UITypeEditor

        ''' <summary>
        ''' Holds the instance being edited so CodeStore_Click, which the window raises with no
        ''' arguments, can reach it. Each EditValue call overwrites it.
        ''' </summary>
        Private CallingObject As Object

        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function 'GetEditStyle

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                                            ByVal provider As System.IServiceProvider, _
                                            ByVal value As Object) As Object
            ' Set before the dialog opens, because the CodeStoreClick handler can fire while
            ' ShowDialog is blocking.
            CallingObject = context.Instance
            ' Only XDocument instances are edited. Any other instance gets "Code..." back without
            ' a window opening.
            If TypeOf (context.Instance) Is XDocument Then
                Dim PJC As String = CType(context.Instance, XDocument).InternalPostJobCode
                Dim DesName As String = CType(context.Instance, XDocument).DesignName
                Dim SC As PelreTo.PririRia.SmartConnection = CType(context.Instance, XDocument).ConnectionPointer
                Dim ServerWaitTime As Integer = CType(context.Instance, XDocument).ServerWaitTime
                Dim CE As CRJoin.CRJoiner.CodeWindow = New CRJoin.CRJoiner.CodeWindow(SC, ServerWaitTime, False)
                CE.GlobalVariables = CType(context.Instance, XDocument).GlobalVarCode
                CE.InitializeIntellisenseForVB()
                CE.CodeText = PJC
                CE.DesignName = DesName
                ' The header and footer wrap the user's text as the body of PostJobCode, so
                ' CodeText holds only the body, not the function lines.
                CE.HeaderText = "Public Function PostJobCode(ByRef le As CRLogEventFunctions) As ReturnStatusTypes"
                CE.FooterText = "End Function"
                CE.HeaderHelp = "Code Window"
                CE.DescriptiveHelp = "The following will execute after the job has run."
                CE.TreeVisible = False
                ' Any exception from registering "le" is swallowed, so the window still opens
                ' without that variable.
                Try
                    CE.CreateCodeVar("le", "CRLogEventFunctions(")
                Catch ex As Exception
                End Try
                ' A new CodeWindow is created on every call, so this handler is attached once per
                ' window.
                AddHandler CE.CodeStoreClick, New CRJoin.CRJoiner.CodeWindow.CodeStoreClickEventHandler(AddressOf CodeStore_Click)
                CE.ConfigureSyntaxEditorForVB()
                CE.ShowDialog()
                If CE.Status() = True Then
                    ' The code is stored only through InternalPostJobCode, and only when the dialog
                    ' reports success.
                    CType(context.Instance, XDocument).InternalPostJobCode = CE.CodeText()
                End If
                CE.Dispose()
            End If
            ' This is always a fixed display string, never the code itself.
            Return "Code..."
        End Function 'EditValue

        ''' <summary>
        ''' Forwards the window's code-store click to the document last edited. Does nothing if no
        ''' XDocument has been edited yet.
        ''' </summary>
        Public Sub CodeStore_Click()
            If TypeOf (CallingObject) Is XDocument Then
                CType(CallingObject, XDocument).CodeStore_Click()
            End If
        End Sub

        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function 'GetPaintValueSupported 

    End Class
End Namespace
