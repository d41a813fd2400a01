' Property-grid editor that opens SQLEditorDialog modally to edit the SQL behind the TD, DB2 and
' NZ stored-procedure icons and the MemoryTableCRObjectIcon. EditValue resolves a CRJobWorld from
' the document's matching application domain and builds the dialog from the icon's connect string,
' connection and wait time. It fills the dialog with the current SQL, database and procedure name,
' then sets up intellisense and SQL syntax highlighting before showing it. When the user accepts,
' the SQL and names are copied back to the icon and the new SQL is returned; on cancel the icon's
' stored SQL is returned. Memory tables also get a single-line, quote-doubled copy in
' QueryForCompiler.
Imports LanraTor.LanraTor
Imports Microsoft.VisualBasic.FileIO.FileSystem

Namespace AldaZo
    Public Class UITypeSQLEditorDialog
        Inherits System.Drawing.Design.UITypeEditor

        ''' <summary>
        ''' Modal gives the grid an ellipsis button that runs EditValue.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Dim theReturnValue As String = ""
            Dim theChangedManually As String
            Dim theAppDomain As LanraTor.LanraTor.CRApplicationDomain

            Dim theEnvironment As LanraTor.LanraTor.CRJobWorld = Nothing
            Dim theCounter As Integer


            'START - This was added 10/22/2009 to deal with install issues where the xdoc file directory was being accessed.
            ' Also note that after Framework 2.0 this error is no longer an issue and this should not be necessary.
            Try
                ' This is the same domain lookup as the stored-procedure parameter editor: a match
                ' by name on XDocument.AppDomain yields a CRJobWorld. Any exception, such as an
                ' instance that is not a CRObjectIcon, leaves the environment as Nothing, so the
                ' dialog opens without it.
                If DirectCast(context.Instance, CRObjectIcon).XDocument IsNot Nothing Then
                    theAppDomain = Nothing
                    If DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains IsNot Nothing Then
                        ' The first matching m_ApplicationDomainName ends the search.
                        For theCounter = 0 To DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains.GetUpperBound(0)
                            If DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains(theCounter).m_ApplicationDomainName = DirectCast(context.Instance, CRObjectIcon).XDocument.AppDomain Then
                                theAppDomain = DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains(theCounter)
                                Exit For
                            End If
                        Next
                    End If
                    If theAppDomain IsNot Nothing Then
                        theEnvironment = New LanraTor.LanraTor.CRJobWorld(DirectCast(context.Instance, CRObjectIcon).XDocument.Filename, DirectCast(context.Instance, CRObjectIcon).XDocument.AppDomain, theAppDomain.m_FilePath)
                    Else
                        theEnvironment = Nothing
                    End If
                End If
            Catch ex As Exception
                theEnvironment = Nothing
            End Try
            'END - This was added 10/22/2009 to deal with install issues where the xdoc file directory was being accessed.

            Dim theForm As SQLEditorDialog

            ' The stored-procedure icons seed the editor with ProcedureBuilder as the SQL text,
            ' and pass their Database and ProcedureName so both can be edited alongside it.
            If TypeOf context.Instance Is TDSPCRObjectIcon Then
                theForm = New SQLEditorDialog(context.Instance, DirectCast(context.Instance, TDSPCRObjectIcon).BuildConnectString(), theEnvironment, DirectCast(context.Instance, TDSPCRObjectIcon).MyConnection, DirectCast(context.Instance, TDSPCRObjectIcon).WaitTime)
                theForm.SQLCode = DirectCast(context.Instance, TDSPCRObjectIcon).ProcedureBuilder
                theForm.Database = DirectCast(context.Instance, TDSPCRObjectIcon).Database
                theForm.ProcedureName = DirectCast(context.Instance, TDSPCRObjectIcon).ProcedureName

            End If

            If TypeOf context.Instance Is DB2SPCRObjectIcon Then
                theForm = New SQLEditorDialog(context.Instance, DirectCast(context.Instance, DB2SPCRObjectIcon).BuildConnectString(), theEnvironment, DirectCast(context.Instance, DB2SPCRObjectIcon).MyConnection, DirectCast(context.Instance, DB2SPCRObjectIcon).WaitTime)
                theForm.SQLCode = DirectCast(context.Instance, DB2SPCRObjectIcon).ProcedureBuilder
                theForm.Database = DirectCast(context.Instance, DB2SPCRObjectIcon).Database
                theForm.ProcedureName = DirectCast(context.Instance, DB2SPCRObjectIcon).ProcedureName

            End If

            If TypeOf context.Instance Is NZSPCRObjectIcon Then
                theForm = New SQLEditorDialog(context.Instance, DirectCast(context.Instance, NZSPCRObjectIcon).BuildConnectString(), theEnvironment, DirectCast(context.Instance, NZSPCRObjectIcon).MyConnection, DirectCast(context.Instance, NZSPCRObjectIcon).WaitTime)
                theForm.SQLCode = DirectCast(context.Instance, NZSPCRObjectIcon).ProcedureBuilder
                theForm.Database = DirectCast(context.Instance, NZSPCRObjectIcon).Database
                theForm.ProcedureName = DirectCast(context.Instance, NZSPCRObjectIcon).ProcedureName
            End If


            ' Memory tables pass ServerWaitTime rather than WaitTime, switch the dialog into
            ' SQL-only mode and edit CustomSQL, with an empty database and procedure name.
            If TypeOf context.Instance Is MemoryTableCRObjectIcon Then
                theForm = New SQLEditorDialog(context.Instance, DirectCast(context.Instance, MemoryTableCRObjectIcon).BuildConnectString(), theEnvironment, DirectCast(context.Instance, MemoryTableCRObjectIcon).MyConnection, DirectCast(context.Instance, MemoryTableCRObjectIcon).ServerWaitTime)
                theForm.SetupForSQLOnlyEditing()
                theForm.SQLCode = DirectCast(context.Instance, MemoryTableCRObjectIcon).CustomSQL
                theForm.Database = ""
                theForm.ProcedureName = ""
            End If

            ' These run after SQLCode, Database and ProcedureName are assigned and before the
            ' dialog is shown.
            theForm.InitializeIntellisense()
            theForm.ConfigureSyntaxEditorForSQL()
            theForm.ShowDialog()

            ' Status True means the user accepted; only this branch writes to the icon.
            If theForm.Status Then
                theReturnValue = theForm.SQLCode

                If TypeOf context.Instance Is TDSPCRObjectIcon Then
                    DirectCast(context.Instance, TDSPCRObjectIcon).ProcedureBuilder = theForm.SQLCode
                    DirectCast(context.Instance, TDSPCRObjectIcon).ProcedureName = theForm.ProcedureName
                    ' InStr returns 0 when "<CRP>" is absent, so a Database such as "<CRP>Sales"
                    ' is kept while a plain "Sales" is replaced by the dialog's value.
                    ' ProcedureBuilder and ProcedureName are updated either way.
                    If InStr(DirectCast(context.Instance, TDSPCRObjectIcon).Database, "<CRP>") = 0 Then
                        DirectCast(context.Instance, TDSPCRObjectIcon).Database = theForm.Database
                    End If
                End If

                If TypeOf context.Instance Is DB2SPCRObjectIcon Then
                    DirectCast(context.Instance, DB2SPCRObjectIcon).ProcedureBuilder = theForm.SQLCode
                    DirectCast(context.Instance, DB2SPCRObjectIcon).ProcedureName = theForm.ProcedureName
                    ' Same "<CRP>" rule as for TD icons.
                    If InStr(DirectCast(context.Instance, DB2SPCRObjectIcon).Database, "<CRP>") = 0 Then
                        DirectCast(context.Instance, DB2SPCRObjectIcon).Database = theForm.Database
                    End If
                End If

                If TypeOf context.Instance Is NZSPCRObjectIcon Then
                    DirectCast(context.Instance, NZSPCRObjectIcon).ProcedureBuilder = theForm.SQLCode
                    DirectCast(context.Instance, NZSPCRObjectIcon).ProcedureName = theForm.ProcedureName
                    If InStr(DirectCast(context.Instance, NZSPCRObjectIcon).Database, "<CRP>") = 0 Then
                        DirectCast(context.Instance, NZSPCRObjectIcon).Database = theForm.Database
                    End If
                End If

                If TypeOf context.Instance Is MemoryTableCRObjectIcon Then
                    ' CustomSQL keeps the text exactly as typed, while QueryForCompiler receives
                    ' the flattened copy built below.
                    DirectCast(context.Instance, MemoryTableCRObjectIcon).CustomSQL = theForm.SQLCode
                    theChangedManually = theForm.SQLCode

                    'Put the query on one line and double all quotes inside of it in order to be handled by the compiler.
                    theChangedManually = theChangedManually.Replace(vbCrLf, " ")
                    ' CRLF pairs are replaced first so each becomes one space; any remaining lone
                    ' LFs are then replaced, and lone CRs are left as they are. For example,
                    ' SELECT "a" followed by CRLF and FROM t becomes SELECT ""a"" FROM t.
                    theChangedManually = theChangedManually.Replace(vbLf, " ")
                    theChangedManually = theChangedManually.Replace("""", """""")

                    DirectCast(context.Instance, MemoryTableCRObjectIcon).QueryForCompiler = theChangedManually

                End If

            Else
                ' On cancel the icon's stored SQL is returned unchanged, so the grid records no
                ' edit.
                If TypeOf context.Instance Is TDSPCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, TDSPCRObjectIcon).ProcedureBuilder
                End If

                If TypeOf context.Instance Is DB2SPCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, DB2SPCRObjectIcon).ProcedureBuilder
                End If

                If TypeOf context.Instance Is NZSPCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, NZSPCRObjectIcon).ProcedureBuilder
                End If

                If TypeOf context.Instance Is MemoryTableCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, MemoryTableCRObjectIcon).CustomSQL
                End If

            End If
            ' The dialog is disposed only after SQLCode has been read.
            theForm.Dispose()
            Return theReturnValue

        End Function

        ''' <summary>
        ''' False stops the grid painting a value preview.
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function
    End Class
End Namespace
