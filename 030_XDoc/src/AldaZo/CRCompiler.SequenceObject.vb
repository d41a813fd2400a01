' Generates the code for a single sequence icon. It picks a builder method by the icon's data type
' and returns that builder's text unchanged. Every builder gets the same job name, icon, code item
' collection and parameter functions. The beacon and wait-for-jobs builders also get a literal
' zero as a fifth argument. Comment icons, and any data type without a matching Case, produce an
' empty string, because no Case Else exists.
Option Strict Off
Imports LanraTor.LanraTor
Imports Infragistics.Win.UltraWinGrid
Imports RSIDataAccess.RSIDatabaseAccess
Imports PelreTo.PelreToQue
Imports System.Data.SqlDbType
Imports System.Web.HttpUtility
Imports CRHash
Imports Encryption = CREncryption.Encrypt

Namespace AldaZo
    Partial Public Class CRCompiler

        ''' <summary>
        ''' Returns the text from exactly one builder, or an empty string. Nothing is added around
        ''' the builder's output here, so any joining or separation between icons has to happen
        ''' outside this method.
        ''' </summary>
        Private Function BuildSequenceObjectCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

            ' This starting value is the result whenever no builder runs. For example, an icon
            ' whose DataType matches none of the listed Case values returns "" rather than
            ' Nothing.
            Dim sReturn As String = ""

            ' Comment icons are filtered out before the Select Case, so they never reach a builder
            ' and add no code to the job.
            If s.DataType <> CRObjectIcon.DataTypes.COMMENT Then

                ' New sequence control code.
                Select Case s.DataType

                    ' Called batch job
                    Case CRObjectIcon.DataTypes.BATCHJOB
                        sReturn = BuildBATCHJobCode(JobName, s, cs, pf)

                    Case CRObjectIcon.DataTypes.STOPNOW
                        sReturn = BuildBATCHStopCode(JobName, s, cs, pf)

                        ' IF logic function - handles arithmetic compare, =, <>, Etc.
                    Case CRObjectIcon.DataTypes.IF_LOGIC
                        ' IF, ELSEIF, ELSE and ENDIF icons are each built on their own from just
                        ' the current icon. This method does not pair an IF with its ENDIF or
                        ' check how blocks nest.
                        sReturn = BuildBATCHIFCode(JobName, s, cs, pf)

                        ' ELSE IF logic function - handles arithmetic compare, =, <>, Etc.
                    Case CRObjectIcon.DataTypes.ELSEIF_LOGIC
                        sReturn = BuildBATCHELSEIFCode(JobName, s, cs, pf)

                        ' ELSE logic
                    Case CRObjectIcon.DataTypes.ELSE_LOGIC
                        sReturn = BuildBATCHELSECode(JobName, s, cs, pf)

                        ' END IF logic function
                    Case CRObjectIcon.DataTypes.ENDIF_LOGIC
                        sReturn = BuildBATCHENDIFCode(JobName, s, cs, pf)

                        ' FolderWatch
                    Case CRObjectIcon.DataTypes.FOLDERWATCH
                        sReturn = BuildBATCHFolderWatchCode(JobName, s, cs, pf)

                        ' Loop logic - Loops until conditional resolves as false.
                    Case CRObjectIcon.DataTypes.LOOP_LOGIC
                        ' The loop icon gets its own builder, separate from the IF family, even
                        ' though the text next to it says it also evaluates a conditional.
                        sReturn = BuildBATCHLoopLogicCode(JobName, s, cs, pf)

                        ' Batch
                    Case CRObjectIcon.DataTypes.BATCH
                        sReturn = BuildBATCHCode(JobName, s, cs, pf)

                        ' PrePostJob
                    Case CRObjectIcon.DataTypes.PrePostJob
                        sReturn = BuildBATCHExecCode(JobName, s, cs, pf)

                        ' FTP
                    Case CRObjectIcon.DataTypes.FTP
                        sReturn = BuildBATCHFTPCode(JobName, s, cs, pf)

                        ' Mail
                    Case CRObjectIcon.DataTypes.MAIL
                        sReturn = BuildBATCHMailCode(JobName, s, cs, pf)

                        ' DataBeacon
                    Case CRObjectIcon.DataTypes.BEACON
                        ' Passes a literal 0 as the extra fifth argument, the same value that
                        ' WAITFORJOBS passes below.
                        sReturn = BuildBATCHDataBeaconCode(JobName, s, cs, pf, 0)

                    Case CRObjectIcon.DataTypes.WAITFORJOBS
                        sReturn = BuildBATCHWaitForJobsCode(JobName, s, cs, pf, 0)

                        ' Status Report
                    Case CRObjectIcon.DataTypes.STATUSRPT
                        sReturn = BuildBATCHStatusReportCode(JobName, s, cs, pf)

                        ' Retail Link
                    Case CRObjectIcon.DataTypes.RETAILLINK
                        sReturn = BuildBATCHRetailLinkCode(JobName, s, cs, pf)

                        ' RunSQL
                    Case CRObjectIcon.DataTypes.RUNSQL
                        sReturn = BuildBATCHRunSQLCode(JobName, s, cs, pf)

                        ' Stored procedures
                    Case CRObjectIcon.DataTypes.DB2PROC
                        ' Each stored procedure icon type has its own builder, so adding a new
                        ' database type means adding a new Case here.
                        sReturn = BuildBATCHDB2SPCode(JobName, s, cs, pf)
                    Case CRObjectIcon.DataTypes.NZSP
                        sReturn = BuildBATCHNZSPCode(JobName, s, cs, pf)
                    Case CRObjectIcon.DataTypes.TDSP
                        sReturn = BuildBATCHTDSPCode(JobName, s, cs, pf)

                        'TDFLSA -- TD Form Level Security Administration
                    Case CRObjectIcon.DataTypes.TDFLSA
                        sReturn = BuildBATCHTDFLSACode(JobName, s, cs, pf)

                        'TDMLSA -- TD Menu Level Security Administration
                    Case CRObjectIcon.DataTypes.TDMLSA
                        sReturn = BuildBATCHTDMLSACode(JobName, s, cs, pf)

                        'NZBULKSA -- bulk add users, groups, org security or org security restrictions
                    Case CRObjectIcon.DataTypes.NZBULKSA
                        sReturn = BuildBATCHNZBULKSACode(JobName, s, cs, pf)

                End Select
            End If

            ' This is the single exit point, so the value from whichever branch ran is returned as
            ' is.
            Return sReturn

        End Function

    End Class
End Namespace
