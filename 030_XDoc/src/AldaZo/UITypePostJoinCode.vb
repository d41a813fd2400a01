Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.ComponentModel.Design

Namespace AldaZo

Public Class UITypePostJoinCode

    Inherits UITypeEditor

    ''' <summary>
    ''' Holds the icon being edited so CodeStore_Click, raised from the dialog, can route back to
    ''' it. Each EditValue call overwrites it.
    ''' </summary>
    Private CallingObject As Object

    Public Overloads Overrides Function GetEditStyle( _
        ByVal Context As ITypeDescriptorContext) _
        As UITypeEditorEditStyle

        ' Modal style makes the grid show an ellipsis button, and clicking it calls EditValue.
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, _
        ByVal provider As IServiceProvider, ByVal value As Object) As Object

        ' This is set before the dialog opens because CodeStore_Click can fire while the modal
        ' dialog is still showing.
        CallingObject = context.Instance

        ' Only join icons get a code window. For any other instance, nothing is edited and the
        ' label below is still returned.
        If TypeOf context.Instance Is JoinCRObjectIcon Then
            Dim myCode As New CRJoin.CRJoiner.CodeWindow(DirectCast(context.Instance, JoinCRObjectIcon).Connection, DirectCast(context.Instance, JoinCRObjectIcon).WaitTime, False)
            myCode.GlobalVariables = DirectCast(context.Instance, JoinCRObjectIcon).XDocument.GlobalVarCode
            myCode.InitializeIntellisenseForVB()
            Dim TextArea As String = DirectCast(context.Instance, JoinCRObjectIcon).InternalPostJoinCode
            myCode.CodeText = TextArea
            myCode.DesignName = DirectCast(context.Instance, JoinCRObjectIcon).XDocument.DesignName
            ' The header and footer frame the text in the window. Only the body between them is
            ' read from and written to InternalPostJoinCode.
            myCode.HeaderText = "Public Function PostJoinCode(ByRef le As CRLogEventFunctions) As ReturnStatusTypes"
            myCode.FooterText = "End Function"
            myCode.HeaderHelp = "Code Window"
            myCode.DescriptiveHelp = "This code will be executed after this Join process has executed."
            myCode.TreeVisible = False
            Try
                myCode.CreateCodeVar("le", "CRLogEventFunctions")
            Catch e As Exception
                'do nothing at this time. this is mainly to catch that the code var may already be defined
            End Try

            ' The handler is attached before ShowDialog so that store clicks made during the modal
            ' session reach the icon.
            AddHandler myCode.CodeStoreClick, AddressOf CodeStore_Click
            myCode.ConfigureSyntaxEditorForVB()
            myCode.ShowDialog()
            ' The code is written back only when the dialog reports acceptance. Otherwise the
            ' stored code is left unchanged.
            If myCode.Status = True Then
                DirectCast(context.Instance, JoinCRObjectIcon).InternalPostJoinCode = myCode.CodeText
            End If
            myCode.Dispose()
        End If

        ' The returned text becomes the property's value, so the grid shows this fixed label while
        ' the code itself stays in InternalPostJoinCode.
        Return "Code..."

    End Function

    Public Sub CodeStore_Click()
        If TypeOf CallingObject Is JoinCRObjectIcon Then
            Dim ri As JoinCRObjectIcon = DirectCast(CallingObject, JoinCRObjectIcon)
            ri.CodeStore_Click()
        End If
    End Sub

    Public Overloads Overrides Function GetPaintValueSupported( _
        ByVal context As ITypeDescriptorContext) As Boolean
        ' No thumbnail is painted next to the value in the grid.
        Return False
    End Function
End Class
End Namespace
