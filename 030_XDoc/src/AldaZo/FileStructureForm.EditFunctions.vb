' Lets the file structure form edit the column list shown in m_FsGrid and ask the server for a
' job's parameters. Each editing routine reads the grid's FileStructure, changes it, and assigns
' it back so the grid shows the result. Column brackets and imported fields come from modal
' dialogs, and an edit is applied only when the dialog's Status is True. Server requests go
' through a CRSendAndWaitForm built on MyConnection and ServerWaitTime, which is torn down once
' each request ends.
Namespace AldaZo
Partial Public Class FileStructureForm
    Inherits Form

#Region "FsGridEvents"
#End Region

    ''' <summary>
    ''' Sends an ADMIN_REQUESTALLPARAMETERS command for the job's parameter file, with its
    ''' AppDomainName in UDF1, and blocks in a modal wait form until a reply arrives or the wait
    ''' times out.
    ''' </summary>
    Private Function GetJobParameters(ByVal jw As LanraTor.LanraTor.CRJobWorld) As LanraTor.LanraTor.CRParametersCollection
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim rc As LanraTor.LanraTor.CRParametersCollection
        Dim cWait As PelreTo.PririRia.CRSendAndWaitForm = Nothing
        rc = Nothing

        Try
            cWait = New PelreTo.PririRia.CRSendAndWaitForm(MyConnection, ServerWaitTime)

            'need to get the jobDetail object for the job being processed that resides on the server.

            cmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTALLPARAMETERS", _
                                                                PelreTo.PririRia.CRProcessCommand.CRCommandState.NoAnswerRequested)
            Dim cm As New PelreTo.PririRia.CRSimpleMessage(jw.ParameterFileName)
            cm.UDF1 = jw.AppDomainName
            cmd.ObjectToProcess = cm
            cWait.SendObject = cmd
            ' With SendOnShowDialog set, the command is sent when ShowDialog runs, so SendObject
            ' and ExpectedReturnCommand must be set before it.
            cWait.SendOnShowDialog = True
            cWait.ExpectedReturnCommand = "PROCESSALLJOBPARAMETERS"
            cWait.ShowDialog()
            ' On a timeout, or on a reply that is not a CRProcessCommand carrying a
            ' CRParametersCollection, rc stays Nothing, so callers must check for Nothing.
            If cWait.TimedOutFlag = False Then
                If cWait.ReturnObject IsNot Nothing AndAlso TypeOf cWait.ReturnObject Is PelreTo.PririRia.CRProcessCommand AndAlso _
                        TypeOf CType(cWait.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is LanraTor.LanraTor.CRParametersCollection Then
                    rc = _
                        CType(CType(cWait.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRParametersCollection)
                End If
            End If

        Catch ex As Exception
            Throw ex

        Finally
            ' Runs whether or not an exception occurred: the wait form is reset, its events are
            ' unhooked and then it is disposed.
            If cWait IsNot Nothing Then
                cWait.Reset(MyConnection, ServerWaitTime)
                cWait.UnHookEvents()
                cWait.Dispose()
                cWait = Nothing
            End If
        End Try

        Return rc

    End Function

    Private Sub btnColumnWrapper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

#Region "End Editing Functions"

    ''' <summary>
    ''' Shows the bracket wizard and, only if it ends with Status True, inserts its front and back
    ''' strings as column layout brackets.
    ''' </summary>
    Private Sub ColumnWrapperUtility()
        Dim ColWrapper As ColLayoutBracketWizard

        Try

            ColWrapper = New ColLayoutBracketWizard
            ColWrapper.ShowDialog()
            If ColWrapper.Status = True Then
                Dim fs As CRFs.CRStructure.CRFileStructure
                Dim backstr As String
                Dim frontstr As String = ColWrapper.FrontStr
                backstr = ColWrapper.BackStr
                m_FsGrid.GotoLastRow()
                m_FsGrid.GotoFirstRow()
                fs = Me.m_FsGrid.FileStructure
                fs.InsertColumnLayoutBrackets(frontstr, backstr)
                m_FsGrid.FileStructure = fs
            End If
        Catch ex As Exception
            ' Errors are shown to the user and not passed to the caller.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            ColWrapper = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the last row and then to the first, reads the structure, upper-cases its columns
    ''' and assigns it back to refresh the grid.
    ''' </summary>
    Private Sub ToUpper()
        m_FsGrid.GotoLastRow()
        m_FsGrid.GotoFirstRow()
        Dim fs As CRFs.CRStructure.CRFileStructure = Me.m_FsGrid.FileStructure
        fs.UpperCaseColumns()
        m_FsGrid.FileStructure = fs
    End Sub

    ''' <summary>
    ''' Same steps as ToUpper, but lower-cases the columns.
    ''' </summary>
    Private Sub ToLower()
        m_FsGrid.GotoLastRow()
        m_FsGrid.GotoFirstRow()
        Dim fs As CRFs.CRStructure.CRFileStructure = Me.m_FsGrid.FileStructure
        fs.LowerCaseColumns()
        m_FsGrid.FileStructure = fs
    End Sub

    ''' <summary>
    ''' Same steps as ToUpper, but calls RefactorAllStrings on the structure.
    ''' </summary>
    Private Sub RefactorAll()
        m_FsGrid.GotoLastRow()
        m_FsGrid.GotoFirstRow()
        Dim fs As CRFs.CRStructure.CRFileStructure = Me.m_FsGrid.FileStructure
        fs.RefactorAllStrings()
        m_FsGrid.FileStructure = fs
    End Sub

#End Region

#Region "FsGridEvents And Related Functiuons"

    ''' <summary>
    ''' Lets the user choose a document object and then its fields, and appends the chosen fields to
    ''' the grid's structure.
    ''' </summary>
    Private Sub LoadFromObject()
        Dim replaceSpacesMessage As Boolean = False
        Dim f As CRFs.CRStructure.FileStructure
        Try
            Dim DoList As New DocumentsObjectList(CType(ptrCRObjectIcon, CRObjectIcon).XDocument, CType(ptrCRObjectIcon, CRObjectIcon))
            DoList.ShowDialog()
            If DoList.Status = True AndAlso DoList.SelectedColumnLayout IsNot Nothing Then
                If DoList.SelectedColumnLayout.Count > 0 Then
                    Dim FieldSelect As New FieldSelectorFromFs(DoList.SelectedColumnLayout)
                    FieldSelect.ShowDialog()
                    If FieldSelect.Status = True Then
                        ' If no fields were chosen, the method returns and the grid is left
                        ' unchanged.
                        If FieldSelect.SelectedFileStructure.Count = 0 Then
                            Exit Sub
                        End If
                        ' Grid validation is switched off before the new fields are appended.
                        m_FsGrid.Validation(False)
                        Dim fs As CRFs.CRStructure.CRFileStructure = Me.m_FsGrid.FileStructure
                        For Each f In FieldSelect.SelectedFileStructure
                            ' The space test uses the trimmed alias, but Replace runs on the full
                            ' value: "Cust Name" becomes "Cust_Name", while "Name " with only a
                            ' trailing space is left as it is.
                            If (InStr(f.AliasColumnName.Trim, " ") > 0) Then
                                f.AliasColumnName = f.AliasColumnName.Replace(" ", "_")
                                replaceSpacesMessage = True
                            End If

                            fs.Add(f)
                        Next
                        m_FsGrid.FileStructure = fs
                        f = Nothing
                        ' A single notice is shown after the loop, however many aliases were
                        ' changed.
                        If replaceSpacesMessage Then
                            MsgBox("Spaces in Alias column name have been converted to underscores", MsgBoxStyle.Information, "Information")
                        End If
                    End If
                    FieldSelect = Nothing
                Else
                    ' Reached when the selected object's column layout exists but has no entries.
                    MsgBox("The selected object has no columns defined.", MsgBoxStyle.Information, "Information")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

#End Region

End Class
End Namespace
