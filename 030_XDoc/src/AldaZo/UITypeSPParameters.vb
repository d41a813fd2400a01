' Property-grid editor for the parameter values of the TD, DB2 and NZ stored-procedure icons,
' opened as a modal dialog. EditValue first tries to build a CRJobWorld by matching the document's
' AppDomain name against its CurrentAppDomains list. It then passes that environment to
' SPParametersForm, together with the icon's connection, wait time, connect string, database and
' procedure name. When the form reports success, its Parameters collection is written back to the
' icon and returned. Otherwise the icon's current collection is returned unchanged, so the grid
' keeps the old value.
Imports LanraTor.LanraTor
Imports Microsoft.VisualBasic.FileIO.FileSystem

Namespace AldaZo
    Public Class UITypeSPParameters
        Inherits System.Drawing.Design.UITypeEditor

        ''' <summary>
        ''' Modal makes the property grid show an ellipsis button that opens the dialog from
        ''' EditValue, rather than a drop-down.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.Modal
        End Function

        ''' <summary>
        ''' Returns the SPParameterCollection the grid should store. It is Nothing when the instance
        ''' is none of the three icon types, because no form is created and the local keeps its
        ''' default.
        ''' </summary>
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Dim theCurrentSPParameterCollection As SPParameterCollection
            Dim theBlankDataName As String = ""
            Dim theProcedureFinal As String = ""
            Dim theSplitProcedure() As String
            Dim theEnvironment As LanraTor.LanraTor.CRJobWorld = Nothing
            Dim theAppDomain As LanraTor.LanraTor.CRApplicationDomain

            Dim theCounter As Integer

            'START - This was added 10/22/2009 to deal with install issues where the xdoc file directory was being accessed.
            ' Also note that after Framework 2.0 this error is no longer an issue and this should not be necessary.
            Try
                ' Any failure in this lookup, including an instance that is not a CRObjectIcon,
                ' lands in the Catch and leaves the environment as Nothing, so the form is still
                ' opened without one.
                If DirectCast(context.Instance, CRObjectIcon).XDocument IsNot Nothing Then
                    theAppDomain = Nothing
                    If DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains IsNot Nothing Then
                        ' Linear search over the document's application domains; the first entry
                        ' whose m_ApplicationDomainName equals XDocument.AppDomain wins and the
                        ' loop stops.
                        For theCounter = 0 To DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains.GetUpperBound(0)
                            If DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains(theCounter).m_ApplicationDomainName = DirectCast(context.Instance, CRObjectIcon).XDocument.AppDomain Then
                                theAppDomain = DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains(theCounter)
                                Exit For
                            End If
                        Next
                    End If
                    ' With no matching domain there is no file path to give CRJobWorld, so the
                    ' environment is left empty.
                    If theAppDomain IsNot Nothing Then
                        ' The environment combines the document's file name, its app domain name
                        ' and the matched domain's m_FilePath.
                        theEnvironment = New LanraTor.LanraTor.CRJobWorld(DirectCast(context.Instance, CRObjectIcon).XDocument.Filename, DirectCast(context.Instance, CRObjectIcon).XDocument.AppDomain, theAppDomain.m_FilePath)
                    Else
                        theEnvironment = Nothing
                    End If
                End If
            Catch ex As Exception
                theEnvironment = Nothing
            End Try
            'END - This was added 10/22/2009 to deal with install issues where the xdoc file directory was being accessed.

            Dim theForm As SPParametersForm

            ' TD and DB2 icons pass their Database and ProcedureName properties straight to the
            ' form.
            If TypeOf context.Instance Is TDSPCRObjectIcon Then
                theForm = New SPParametersForm(context.Instance, DirectCast(context.Instance, TDSPCRObjectIcon).ParameterValues, theEnvironment, DirectCast(context.Instance, TDSPCRObjectIcon).MyConnection, DirectCast(context.Instance, TDSPCRObjectIcon).WaitTime, DirectCast(context.Instance, TDSPCRObjectIcon).BuildConnectString, DirectCast(context.Instance, TDSPCRObjectIcon).Database, DirectCast(context.Instance, TDSPCRObjectIcon).ProcedureName)
            End If
            If TypeOf context.Instance Is DB2SPCRObjectIcon Then
                theForm = New SPParametersForm(context.Instance, DirectCast(context.Instance, DB2SPCRObjectIcon).ParameterValues, theEnvironment, DirectCast(context.Instance, DB2SPCRObjectIcon).MyConnection, DirectCast(context.Instance, DB2SPCRObjectIcon).WaitTime, DirectCast(context.Instance, DB2SPCRObjectIcon).BuildConnectString, DirectCast(context.Instance, DB2SPCRObjectIcon).Database, DirectCast(context.Instance, DB2SPCRObjectIcon).ProcedureName)
            End If
            ' NZ icons carry the data name inside ProcedureName, so it is split on the dot instead
            ' of reading Database. "SALES.LOAD_PROC" gives data name "SALES" and procedure
            ' "LOAD_PROC", "A.B.C" gives "A" and "B", and a name without a dot gives an empty data
            ' name.
            If TypeOf context.Instance Is NZSPCRObjectIcon Then
                ' Get Data Name and Procedure before starting
                If InStr(DirectCast(context.Instance, NZSPCRObjectIcon).ProcedureName, ".") > 0 Then
                    theSplitProcedure = DirectCast(context.Instance, NZSPCRObjectIcon).ProcedureName.Split("."c)
                    theBlankDataName = theSplitProcedure(0)
                    theProcedureFinal = theSplitProcedure(1)
                Else
                    theBlankDataName = ""
                    theProcedureFinal = DirectCast(context.Instance, NZSPCRObjectIcon).ProcedureName
                End If
                theForm = New SPParametersForm(context.Instance, DirectCast(context.Instance, NZSPCRObjectIcon).ParameterValues, theEnvironment, DirectCast(context.Instance, NZSPCRObjectIcon).MyConnection, DirectCast(context.Instance, NZSPCRObjectIcon).WaitTime, DirectCast(context.Instance, NZSPCRObjectIcon).BuildConnectString, theBlankDataName, theProcedureFinal)
            End If

            ' Parameters is read from the form before it is disposed below.
            If theForm IsNot Nothing Then
                theForm.ShowDialog()
                ' Status True means the user accepted the dialog; only then does the icon's
                ' ParameterValues change.
                If theForm.Status Then
                    If TypeOf context.Instance Is TDSPCRObjectIcon Then
                        DirectCast(context.Instance, TDSPCRObjectIcon).ParameterValues = theForm.Parameters
                        theCurrentSPParameterCollection = theForm.Parameters
                    End If
                    If TypeOf context.Instance Is DB2SPCRObjectIcon Then
                        DirectCast(context.Instance, DB2SPCRObjectIcon).ParameterValues = theForm.Parameters
                        theCurrentSPParameterCollection = theForm.Parameters
                    End If
                    If TypeOf context.Instance Is NZSPCRObjectIcon Then
                        DirectCast(context.Instance, NZSPCRObjectIcon).ParameterValues = theForm.Parameters
                        theCurrentSPParameterCollection = theForm.Parameters
                    End If
                Else
                    ' On cancel the icon's existing collection is returned, so the grid records no
                    ' change.
                    If TypeOf context.Instance Is TDSPCRObjectIcon Then
                        theCurrentSPParameterCollection = DirectCast(context.Instance, TDSPCRObjectIcon).ParameterValues
                    End If
                    If TypeOf context.Instance Is DB2SPCRObjectIcon Then
                        theCurrentSPParameterCollection = DirectCast(context.Instance, DB2SPCRObjectIcon).ParameterValues
                    End If
                    If TypeOf context.Instance Is NZSPCRObjectIcon Then
                        theCurrentSPParameterCollection = DirectCast(context.Instance, NZSPCRObjectIcon).ParameterValues
                    End If
                End If
                theForm.Dispose()
            End If

            Return theCurrentSPParameterCollection
        End Function

        ''' <summary>
        ''' False tells the grid not to paint a small preview of the value beside the property name.
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function

    End Class
End Namespace
