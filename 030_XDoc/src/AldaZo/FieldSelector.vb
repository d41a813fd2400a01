Imports PelreTo.PririRia
Imports LanraTor.LanraTor

Namespace AldaZo
    ''' <summary>
    ''' Picks columns from a column layout kept in the server's metadata repository: the layout
    ''' chosen in the repository dialog is read from the server (ADMIN_GETFSMETADATA) and shown in
    ''' the column picker FieldSelectorFromFs. Status and SelectedFileStructure give the result.
    ''' </summary>
    Public Class FieldSelector
        Inherits FieldSelectorFromFs

        Public Sub New(ByVal item As String, ByVal itemPath As String, ByVal itemFullPath As String, ByVal conn As SmartConnection, ByVal waitTime As Integer)
            MyBase.New(ReadLayout(item, itemPath, itemFullPath, conn, waitTime))
        End Sub

        ''' <summary>
        ''' The repository layout, or an empty one when the server does not answer in time or
        ''' sends something else.
        ''' </summary>
        Private Shared Function ReadLayout(ByVal item As String, ByVal itemPath As String, ByVal itemFullPath As String, ByVal conn As SmartConnection, ByVal waitTime As Integer) As CRFs.CRStructure.CRFileStructure
            Dim fs As New CRFs.CRStructure.CRFileStructure
            Dim wait As CRSendAndWaitForm = Nothing
            Try
                wait = New CRSendAndWaitForm(conn, waitTime)
                Dim cmd As New CRProcessCommand("ADMIN_GETFSMETADATA", CRProcessCommand.CRCommandState.Pending)
                Dim msg As New CRSimpleMessage(item)
                msg.UDF1 = itemPath
                msg.UDF2 = itemFullPath
                cmd.ObjectToProcess = msg
                wait.SendObject = cmd
                wait.SendOnShowDialog = True
                wait.ExpectedReturnCommand = "PROCESSMETADATARETURN"
                wait.ShowDialog()
                If wait.TimedOutFlag Then
                    MsgBox("Timed out waiting for the server.", MsgBoxStyle.Exclamation, "Column Layout")
                ElseIf TypeOf wait.ReturnObject Is CRProcessCommand AndAlso TypeOf CType(wait.ReturnObject, CRProcessCommand).ObjectToProcess Is CRFileStructureMetaData Then
                    Dim md As CRFileStructureMetaData = CType(CType(wait.ReturnObject, CRProcessCommand).ObjectToProcess, CRFileStructureMetaData)
                    If Not md.GetFileStructureCollection Is Nothing Then
                        fs = md.GetFileStructureCollection
                    ElseIf Not md.Fs Is Nothing Then
                        For Each f As CRFs.CRStructure.FileStructure In md.Fs
                            fs.Add(f)
                        Next
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Column Layout")
            Finally
                If Not wait Is Nothing Then
                    wait.UnHookEvents()
                    wait.Dispose()
                End If
            End Try
            Return fs
        End Function

    End Class
End Namespace
