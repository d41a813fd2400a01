' Works out and checks execution order numbers for the four runnable icon types in a document:
' pre/post jobs, beacons, FTP and SQL icons. Both methods walk xDoc.CRObjectArray and only look at
' icons whose Execute value, as a string, equals the PrePost argument, so each phase keeps its own
' numbering. GetNextExecutionOrder suggests a value one past the highest already used, and
' DoesExecutionOrderExist tells whether a chosen value is taken. Neither method changes the
' document.
Namespace AldaZo
Public Class ExecutionOrder
    Public Sub New()
        MyBase.New()

    End Sub
    ''' <summary>
    ''' Returns the highest matching ExecutionOrder plus one, so orders 0, 2 and 5 give 6 and gaps
    ''' are never reused. With no matching icon, highestorder stays -1 and the result is 0.
    ''' </summary>
    Public Function GetNextExecutionOrder(ByVal xDoc As XDocument, ByVal PrePost As String) As Integer
        Dim highestorder As Integer = -1

        ' Each cast below relies on DataType agreeing with the icon's real class, since CType
        ' throws InvalidCastException on a mismatch.
        For Each CRIcon As CRObjectIcon In xDoc.CRObjectArray
            'Execute prepostjob  PRE / POST / PREPOST 
            If CRIcon.DataType = CRObjectIcon.DataTypes.PrePostJob Then
                ' The phase test is a string comparison against Execute.ToString(), so PrePost
                ' must be spelled exactly as that enum value prints.
                If CType(CRIcon, ExecCRObjectIcon).Execute.ToString() = PrePost Then
                    If CType(CRIcon, ExecCRObjectIcon).ExecutionOrder > highestorder Then
                        highestorder = CType(CRIcon, ExecCRObjectIcon).ExecutionOrder
                    End If
                End If
            End If
            ' The four blocks are the same test for different icon classes; an icon of any other
            ' DataType is ignored.
            If CRIcon.DataType = CRObjectIcon.DataTypes.BEACON Then
                If CType(CRIcon, DataBeaconCRObjectIcon).Execute.ToString() = PrePost Then
                    If CType(CRIcon, DataBeaconCRObjectIcon).ExecutionOrder > highestorder Then
                        highestorder = CType(CRIcon, DataBeaconCRObjectIcon).ExecutionOrder
                    End If
                End If
            End If

            If CRIcon.DataType = CRObjectIcon.DataTypes.FTP Then
                If CType(CRIcon, FTPCRObjectIcon).Execute.ToString() = PrePost Then
                    If CType(CRIcon, FTPCRObjectIcon).ExecutionOrder > highestorder Then
                        highestorder = CType(CRIcon, FTPCRObjectIcon).ExecutionOrder
                    End If
                End If
            End If

            If CRIcon.DataType = CRObjectIcon.DataTypes.RUNSQL Then
                If CType(CRIcon, RunSQLCRObjectIcon).Execute.ToString() = PrePost Then
                    If CType(CRIcon, RunSQLCRObjectIcon).ExecutionOrder > highestorder Then
                        highestorder = CType(CRIcon, RunSQLCRObjectIcon).ExecutionOrder
                    End If
                End If
            End If

        Next

        Return highestorder + 1
    End Function
#Region "Is the execution order unique"
    ''' <summary>
    ''' Returns True when any icon of the same phase already uses NewValue. The loop does not stop
    ''' at the first match, so every icon is still visited.
    ''' </summary>
    Public Function DoesExecutionOrderExist(ByVal xDoc As XDocument, ByVal PrePost As String, ByVal NewValue As Integer) As Boolean
        Dim ExecutionOrderExists As Boolean = False

        ' Icons of other phases may share NewValue without counting as a clash.
        For Each CRIcon As CRObjectIcon In xDoc.CRObjectArray
            'Execute prepostjob  PRE / POST / PREPOST 
            If CRIcon.DataType = CRObjectIcon.DataTypes.PrePostJob Then
                If CType(CRIcon, ExecCRObjectIcon).Execute.ToString() = PrePost Then
                    If CType(CRIcon, ExecCRObjectIcon).ExecutionOrder = NewValue Then
                        ExecutionOrderExists = True
                    End If
                End If
            End If
            If CRIcon.DataType = CRObjectIcon.DataTypes.BEACON Then
                If CType(CRIcon, DataBeaconCRObjectIcon).Execute.ToString() = PrePost Then
                    If CType(CRIcon, DataBeaconCRObjectIcon).ExecutionOrder = NewValue Then
                        ExecutionOrderExists = True
                    End If
                End If
            End If

            If CRIcon.DataType = CRObjectIcon.DataTypes.FTP Then
                If CType(CRIcon, FTPCRObjectIcon).Execute.ToString() = PrePost Then
                    If CType(CRIcon, FTPCRObjectIcon).ExecutionOrder = NewValue Then
                        ExecutionOrderExists = True
                    End If
                End If
            End If

            If CRIcon.DataType = CRObjectIcon.DataTypes.RUNSQL Then
                If CType(CRIcon, RunSQLCRObjectIcon).Execute.ToString() = PrePost Then
                    If CType(CRIcon, RunSQLCRObjectIcon).ExecutionOrder = NewValue Then
                        ExecutionOrderExists = True
                    End If
                End If
            End If
        Next

        Return ExecutionOrderExists
    End Function
#End Region
End Class
End Namespace
