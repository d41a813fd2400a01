Imports LanraTor.LanraTor
Imports PelreTo.PririRia

Partial Class JobControlForm

    ''' <summary>
    ''' Asks the server to start the selected job: ADMIN_STARTPROCESS with the job's executable path
    ''' and no parameters (UDF1 empty). The reply PROCESSSTARTPROCESS goes to ProcessStartProcess,
    ''' which refreshes the list.
    ''' </summary>
    Private Sub RunJob()

        Dim PC As CRProcessCommand
        Dim JW As CRJobWorld
        Dim SM As CRSimpleMessage
        Dim GlobalFunctions As New CRGlobalFunctions
        Dim LI As ListViewItem
        Dim ir As Integer

        Try
            If m_CurAppDomain Is Nothing Then
                'Error
                MsgBox("Current Application Domain is null, please select a valid Application Domain", , "Error")
                Exit Sub
            End If

            If Me.JobsList.Items.Count > 0 Then
                If Me.JobsList.SelectedItems.Count > 0 Then
                    If Not (Me.JobsList.SelectedItems(0) Is Nothing) Then
                        LI = Me.JobsList.SelectedItems(0)
                        ir = LI.Index

                        If Not (m_SendAndWait Is Nothing) Then

                            PC = New CRProcessCommand("ADMIN_STARTPROCESS", CRProcessCommand.CRCommandState.NoState)

                            JW = New CRJobWorld(LI.Text, m_CurRelativePath, m_CurAppDomain.m_ApplicationDomainName, m_CurAppDomain.m_FilePath)

                            SM = New CRSimpleMessage(JW.JobPath)
                            SM.UDF1 = ""

                            PC.ObjectToProcess = SM

                            If GlobalFunctions.ValidateConnection(CRServerConnection, True) Then
                                m_SendAndWait.Send(PC)
                            End If

                            JW = Nothing

                        End If

                        Me.JobsList.Focus()
                        Me.JobsList.Items(ir).Selected = True
                        Me.JobsList.Items(ir).Focused = True
                        Me.JobsList.Items(ir).EnsureVisible()

                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ProcessException(ex, "RunJob"), MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

End Class
