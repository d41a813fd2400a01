#Region " Imports "

Imports System.IO
Imports EDIDesign
Imports XDoc.AldaZo.cGlobals
Imports System.Xml.Serialization
Imports PelreTo.CommPackets

#End Region

#Region " CRDoc Class "

Namespace AldaZo

    Partial Public Class XDocument
        Implements System.Runtime.Serialization.ISerializable

#Region " Memeber Variables "

#Region " JobType - Holds the Job Type "

        ' The Type of Job this object is working with. 0 = ETL Job, 1 = Sequence Job

#End Region

#Region " Doc changed flag member variable "

        '********************************************************
        '* Private member variable to flag document as modified
        '* or not modified.

#End Region

#End Region

#Region " Public Procedures "

#Region " ValidateConnection - Validates a connection to be made in the document "

        ''' <summary>
        ''' ETL rules are checked one after another without returning early, so a single attempt can
        ''' show several messages. The result is False if any rule fails. IOType is ByRef and is set
        ''' only when one end is a transformer in an ETL job; otherwise the caller's value comes
        ''' back unchanged.
        ''' </summary>
        Private Function ValidateConnection(ByVal FromCRObject As CRObjectIcon, _
                                ByVal ToCRObject As CRObjectIcon, _
                                ByVal ConnectionKey As String, _
                                ByRef IOType As cLine.cIOTypes) As Boolean
            '************************************************************************
            '* Procedure used to validate a connection that is trying to be made in 
            '* the document.
            '************************************************************************
            '* Returns: True - Connection is valid.  False - Cannot make connection
            '************************************************************************

            Dim ConnectionObjectPtr As Connections
            ' This flag is set in the scan below when ToCRObject already has a PrimaryInput
            ' connection. It decides between PrimaryInput and Reference further down.
            Dim PrimaryInputExists As Boolean = False
            Dim RetVal As Boolean = True

            '********************************************************
            '* Connecting objects on a ETL Job
            '********************************************************
            If m_JobType = JobTypes.ETLJob Then

                '********************************************************
                '* 1) Make sure that the connection string is not only a 
                '*    transformer
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.Transfomer And ToCRObject.DataType = CRObjectIcon.DataTypes.Transfomer) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect one Transformation Object to another Transformation Object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    ' Failing a rule only clears RetVal. Later rules still run and may add their
                    ' own message.
                    RetVal = False

                End If

                '********************************************************
                '* 2) Data object to Data object must go through a transformer
                '********************************************************
                If Not FromCRObject.DataType = CRObjectIcon.DataTypes.Transfomer And Not ToCRObject.DataType = CRObjectIcon.DataTypes.Transfomer Then
                    ' Job Parameter to DataBeacon is the only data-object pair allowed without a
                    ' transformer in between.
                    If Not (FromCRObject.DataType = CRObjectIcon.DataTypes.PARAM And ToCRObject.DataType = CRObjectIcon.DataTypes.BEACON) Then
                        '*****************************************
                        '* Message that the objects connect is not
                        '* valid
                        '*****************************************
                        MsgBox("Cannot connect Data Object to Data Object, you must go through a Transformer", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                        RetVal = False
                    End If
                End If
                '********************************************************
                '* 3) Remove connections to/from the Comment CRObject
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.COMMENT Or ToCRObject.DataType = CRObjectIcon.DataTypes.COMMENT) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect Comment Objects", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If
                '********************************************************
                '* 4) Remove connections to/from Map Drive Objects
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.MAPDRIVE Or ToCRObject.DataType = CRObjectIcon.DataTypes.MAPDRIVE) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect drive mapping objects, they are stand alone objects", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If
                '********************************************************
                '* 5) Remove connections to/from Mail Objects
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.MAIL Or ToCRObject.DataType = CRObjectIcon.DataTypes.MAIL) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect Mail Objects", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If
                '********************************************************
                '* 6) Remove connections to/from FastCopy Objects
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.FASTCOPY Or ToCRObject.DataType = CRObjectIcon.DataTypes.FASTCOPY) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect Fast Copy Objects", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If
                '********************************************************
                '* 7) Remove connections to/from Batch Objects
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.BATCH Or ToCRObject.DataType = CRObjectIcon.DataTypes.BATCH) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect Batch Objects", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If
                '********************************************************
                '* 8) Remove connections to/from FTP Objects
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.FTP Or ToCRObject.DataType = CRObjectIcon.DataTypes.FTP) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect FTP Objects", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If


                '********************************************************
                '* 10) Remove connections to/from Data Beacon Objects
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.BEACON) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("The DataBeacon object cannot be an input object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If
                ' Together with the check above, a DataBeacon can only be the target of a
                ' connection, and only from a Job Parameter object.
                If (ToCRObject.DataType = CRObjectIcon.DataTypes.BEACON) Then

                    '********************************************************
                    '* 11) Remove connections to/from Database Object unless it 
                    '*     is a Job Parameters Database
                    '********************************************************
                    If FromCRObject.DataType <> CRObjectIcon.DataTypes.PARAM Then

                        '*****************************************
                        '* Message that the objects connect is not
                        '* valid
                        '*****************************************
                        MsgBox("The DataBeacon object cannot be an output object, unless it is from a Job Parameter object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                        RetVal = False
                    Else
                        '*****************************************
                        '* Set this CRObject's StandAlone property
                        '* to be false
                        '*****************************************
                        CType(ToCRObject, DataBeaconCRObjectIcon).IsStandAlone = False
                    End If

                End If
                '********************************************************
                '* 11) Remove connections to/from XtremeData Bulk Copy
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.XTREMEBULK) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("XtremeData Bulk Copy cannot be an input object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If

                '********************************************************
                '* 11) Remove connections to/from PosgresSQL Bulk Copy
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.POSTGRESQLBULK) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("PostgreSQL Bulk Copy cannot be an input object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If

                '********************************************************
                '* 12) Remove connections to/from Oracle Bulk Loader
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.OraBulk) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("ORCL Bulk Loader cannot be an input object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If

                '********************************************************
                '* 13) Remove connections to/from Teradata Fastload Bulk Loader
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.TDFL) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Teradata Fastload cannot be an input object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If

                '********************************************************
                '* 14) Remove connections to/from Teradata Multiload Bulk Loader
                '   Note also need to check for TDMLSA data type in case of Stand-alone
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.TDML) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Teradata MultiLoad cannot be an input object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If

                '********************************************************
                '* 15) Remove connections to/from SQL Server Bulk Loader
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.SQLBULK) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("MSSQL Bulk Insert cannot be an input object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If

                '********************************************************
                '* 16) Status Check
                '********************************************************
                If (ToCRObject.DataType = CRObjectIcon.DataTypes.EDI) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("EDI Parser cannot be an output object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If

                '********************************************************
                '* 17) Status Check
                '********************************************************
                If (ToCRObject.DataType = CRObjectIcon.DataTypes.ABAP) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("SAP BAPI cannot be an output object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If

                '********************************************************
                '* 18) Status Check
                '********************************************************
                If (ToCRObject.DataType = CRObjectIcon.DataTypes.MEMORYTABLE) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Memory Table cannot be an output object, use the Wizard property instead." & vbCrLf & vbCrLf & "The Memory Table object is used to import data into memory to be used as an input source, or a reference lookup source only", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False

                End If

                '********************************************************
                '* 19) Remove connections to/from Netezza bulk load stand-alone object
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.NZBULKSA Or ToCRObject.DataType = CRObjectIcon.DataTypes.NZBULKSA) Then
                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect Netezza Bulk Stand-alone Objects. Use the regular Netezza Bulk Load object instead.", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False
                End If

                '********************************************************
                '* 20) Remove connections to/from Teradata fastload bulk load stand-alone object
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.TDFLSA Or ToCRObject.DataType = CRObjectIcon.DataTypes.TDFLSA) Then
                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect Teradata Fastload Stand-alone Objects. Use the regular Teradata Fastload object instead.", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False
                End If

                '********************************************************
                '* 21) Remove connections to/from Teradata Multiload bulk load stand-alone object
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.TDMLSA Or ToCRObject.DataType = CRObjectIcon.DataTypes.TDMLSA) Then
                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect Teradata Multiload Stand-alone Objects. Use the regular Teradata Multiload object instead.", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False
                End If

                '********************************************************
                '* 22) Remove connection between Pre/Post Job and Ftp objects
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.PrePostJob Or ToCRObject.DataType = CRObjectIcon.DataTypes.PrePostJob) Then
                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect Execution Objects", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False
                End If


                '********************************************************
                '* 23) Remove connection no Retail Link Objects
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.RETAILLINK Or ToCRObject.DataType = CRObjectIcon.DataTypes.RETAILLINK) Then
                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect Retail Link Objects. This object runs stand-alone either at the start of a job, or after a job is finished", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False
                End If

                '********************************************************
                '* 23) Remove connection between Teradata Stored Procs and Exec objects
                '********************************************************
                If (TypeOf (FromCRObject) Is TDSPCRObjectIcon Or TypeOf (ToCRObject) Is TDSPCRObjectIcon) Then
                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Cannot connect Teradata Stored Procedure Objects", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    RetVal = False
                End If

                '********************************************************
                '* 9) Remove connection if the connection is already made
                '*    from a specific primary input
                '********************************************************
                '********************************************************
                '* Loop through all existing connections
                '********************************************************
                For Each ConnectionObjectPtr In ConnectionArray

                    '*******************************************
                    '* Does this connection key exists already
                    '*******************************************
                    If ConnectionObjectPtr.ConnectionKey = ConnectionKey Then
                        '********************************************
                        '* Message that the object already has a 
                        '* existing primary input connected to it
                        '********************************************
                        MsgBox("Connection Object already exists", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                        ' Exit For ends the scan with RetVal already False, so PrimaryInputExists
                        ' may be left unset; the connection is rejected either way.
                        RetVal = False
                        Exit For
                    End If
                    '*******************************************
                    '* Is this a transformer object only?
                    '*******************************************
                    If Not ToCRObject.DataType = CRObjectIcon.DataTypes.Transfomer Then
                        '*******************************************
                        '* Is the ToCRObject already the output from a
                        '* existing connection
                        '*******************************************
                        If ConnectionObjectPtr.ToCRObject = ToCRObject.Tag Then
                            If ConnectionObjectPtr.ConnectionKey <> ConnectionKey Then
                                '*******************************************
                                '* Message that the object already has a 
                                '* existing primary input connected to it
                                '*******************************************
                                MsgBox("This object is already being output to, an object can only be output to once.", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                                ' Transformers may receive any number of inputs. Any other object
                                ' may be the target of only one connection.
                                RetVal = False
                                Exit For
                            End If
                        End If
                    End If
                    '*******************************************
                    '* Is the Primary Input already being utilized
                    '*******************************************
                    If ConnectionObjectPtr.ToCRObject = ToCRObject.Tag Then
                        ' Only connections into this same target count toward its primary input.
                        If ConnectionObjectPtr.IOType = cLine.cIOTypes.PrimaryInput Then
                            PrimaryInputExists = True
                        End If
                    End If
                Next

                '********************************************************
                '* Now asign a lile type.  If the FromObject is a trans and the
                '* ToCRObject is the primary source, make it type Output.
                '* Now if the there is already a primary source for the ToCRObject
                '* make this a reference line
                '********************************************************
                If FromCRObject.DataType = CRObjectIcon.DataTypes.Transfomer Then
                    ' A transformer source makes this an Output line unless the To side below
                    ' overrides it.
                    IOType = cLine.cIOTypes.Output
                End If

                ' The To side is assigned after the From side, so a transformer target decides the
                ' type even when the source is also a transformer. For example, the first line
                ' into a transformer becomes PrimaryInput. A second line into it, with that
                ' PrimaryInput already in ConnectionArray, becomes Reference. When neither end is
                ' a transformer, IOType keeps the value the caller passed in.
                If ToCRObject.DataType = CRObjectIcon.DataTypes.Transfomer Then
                    If PrimaryInputExists = True Then
                        IOType = cLine.cIOTypes.Reference
                    Else
                        IOType = cLine.cIOTypes.PrimaryInput
                    End If
                End If

                '********************************************************
                '* 9) Remove connection if FromCRObject is a Text Source
                '********************************************************
                If (FromCRObject.DataType = CRObjectIcon.DataTypes.Text And IOType = cLine.cIOTypes.Reference) Then

                    '*****************************************
                    '* Message that the objects connect is not
                    '* valid
                    '*****************************************
                    MsgBox("Text objects cannot be used as a reference lookup, use Text->Join->Hash first and use the Hash table for the reference", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, MsgBoxStyle), "Validation")
                    RetVal = False

                End If
            Else
                ' Any job type other than ETLJob uses the sequence-job rules, which never assign
                ' IOType.
                RetVal = ValidateConnectionForSequenceJob(FromCRObject, ToCRObject, ConnectionKey, IOType)
            End If

            '********************************************************
            '* Exit Procedure
            '********************************************************
            Return RetVal

        End Function

        ''' <summary>
        ''' Validates a connection in a sequence job. Each end that is one of the runnable object
        ''' types below is first switched to run within the sequence. This happens before any check,
        ''' so it also happens when the function returns False.
        ''' </summary>
        Function ValidateConnectionForSequenceJob(ByVal FromCRObject As CRObjectIcon, _
                                ByVal ToCRObject As CRObjectIcon, _
                                ByVal ConnectionKey As String, _
                                ByRef IOType As cLine.cIOTypes) As Boolean

            Dim ConnectionObjectPtr As Connections
            Dim retVal As Boolean = True

            ' Each type is cast and set on its own. An object of a type not listed here keeps its
            ' current run setting.
            If TypeOf (FromCRObject) Is BatchCRObjectIcon Then
                CType(FromCRObject, BatchCRObjectIcon).SetRunWhen = BatchCRObjectIcon.BatchSendWhenTypes.WithinSequence
            End If
            If TypeOf (ToCRObject) Is BatchCRObjectIcon Then
                CType(ToCRObject, BatchCRObjectIcon).SetRunWhen = BatchCRObjectIcon.BatchSendWhenTypes.WithinSequence
            End If
            If TypeOf (FromCRObject) Is ExecCRObjectIcon Then
                CType(FromCRObject, ExecCRObjectIcon).SetRunWhen = ExecCRObjectIcon.ExecRuntimes.WithinSequence
            End If
            If TypeOf (ToCRObject) Is ExecCRObjectIcon Then
                CType(ToCRObject, ExecCRObjectIcon).SetRunWhen = ExecCRObjectIcon.ExecRuntimes.WithinSequence
            End If
            If TypeOf (FromCRObject) Is RunSQLCRObjectIcon Then
                CType(FromCRObject, RunSQLCRObjectIcon).SetRunWhen = RunSQLCRObjectIcon.RunSQLRuntimes.WithinSequence
            End If
            If TypeOf (ToCRObject) Is RunSQLCRObjectIcon Then
                CType(ToCRObject, RunSQLCRObjectIcon).SetRunWhen = RunSQLCRObjectIcon.RunSQLRuntimes.WithinSequence
            End If
            If TypeOf (FromCRObject) Is WRLCRObjectIcon Then
                CType(FromCRObject, WRLCRObjectIcon).SetRunWhen = WRLCRObjectIcon.WRLRuntimes.WithinSequence
            End If
            If TypeOf (ToCRObject) Is WRLCRObjectIcon Then
                CType(ToCRObject, WRLCRObjectIcon).SetRunWhen = WRLCRObjectIcon.WRLRuntimes.WithinSequence
            End If
            If TypeOf (FromCRObject) Is TDSPCRObjectIcon Then
                CType(FromCRObject, TDSPCRObjectIcon).SetRunWhen = TDSPCRObjectIcon.TDSPExecute.WithinSequence
            End If
            If TypeOf (ToCRObject) Is TDSPCRObjectIcon Then
                CType(ToCRObject, TDSPCRObjectIcon).SetRunWhen = TDSPCRObjectIcon.TDSPExecute.WithinSequence
            End If
            If TypeOf (FromCRObject) Is DB2SPCRObjectIcon Then
                CType(FromCRObject, DB2SPCRObjectIcon).SetRunWhen = DB2SPCRObjectIcon.DB2SPExecute.WithinSequence
            End If
            If TypeOf (ToCRObject) Is DB2SPCRObjectIcon Then
                CType(ToCRObject, DB2SPCRObjectIcon).SetRunWhen = DB2SPCRObjectIcon.DB2SPExecute.WithinSequence
            End If
            If TypeOf (FromCRObject) Is NZSPCRObjectIcon Then
                CType(FromCRObject, NZSPCRObjectIcon).SetRunWhen = NZSPCRObjectIcon.NZSPExecute.WithinSequence
            End If
            If TypeOf (ToCRObject) Is NZSPCRObjectIcon Then
                CType(ToCRObject, NZSPCRObjectIcon).SetRunWhen = NZSPCRObjectIcon.NZSPExecute.WithinSequence
            End If
            If TypeOf (FromCRObject) Is FTPCRObjectIcon Then
                CType(FromCRObject, FTPCRObjectIcon).SetRunWhen = FTPCRObjectIcon.FTPRuntimes.WithinSequence
            End If
            If TypeOf (ToCRObject) Is FTPCRObjectIcon Then
                CType(ToCRObject, FTPCRObjectIcon).SetRunWhen = FTPCRObjectIcon.FTPRuntimes.WithinSequence
            End If

            If TypeOf (FromCRObject) Is MailCRObjectIcon Then
                CType(FromCRObject, MailCRObjectIcon).SetRunWhen = MailCRObjectIcon.MailSendWhenTypes.WithinSequence
            End If
            If TypeOf (ToCRObject) Is MailCRObjectIcon Then
                CType(ToCRObject, MailCRObjectIcon).SetRunWhen = MailCRObjectIcon.MailSendWhenTypes.WithinSequence
            End If
            If TypeOf (FromCRObject) Is DataBeaconCRObjectIcon Then
                CType(FromCRObject, DataBeaconCRObjectIcon).SetRunWhen = DataBeaconCRObjectIcon.DataBeaconRuntimes.WithinSequence
            End If
            If TypeOf (ToCRObject) Is DataBeaconCRObjectIcon Then
                CType(ToCRObject, DataBeaconCRObjectIcon).SetRunWhen = DataBeaconCRObjectIcon.DataBeaconRuntimes.WithinSequence
            End If

            ' The ends are compared by Alias, not Tag, and a match is rejected with no message.
            ' Any two objects sharing an alias cannot be linked.
            If FromCRObject.Alias = ToCRObject.Alias Then
                ' don't allow connection if from and to objects are the same
                Return False
            End If
            '*******************************************
            '* Loop through all existing connections
            '*******************************************
            For Each ConnectionObjectPtr In ConnectionArray

                '*******************************************
                '* Does this connection key exists already
                '*******************************************
                If ConnectionObjectPtr.ConnectionKey = ConnectionKey Then
                    '********************************************
                    '* Message that the object already has a 
                    '* existing primary input connected to it
                    '********************************************
                    MsgBox("Connection Object already exists", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Validation")
                    ' A matching key means the same link was already made.
                    retVal = False
                    Exit For
                End If

                '*******************************************
                '* Is this a another existing connection 
                '* coming from this same From CRObject?
                '*******************************************
                If ConnectionObjectPtr.FromCRObject = FromCRObject.Tag Then
                    '********************************************
                    '* Message that the object already has a 
                    '* existing primary input connected to it
                    '********************************************
                    MsgBox("The """ & FromCRObject.Name & """object is already connected to another object", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "Error")
                    ' In a sequence job an object may start only one connection. The number of
                    ' connections into an object is not limited here.
                    retVal = False
                    Exit For
                End If

            Next
            If retVal = False Then Return retVal
            Return retVal

        End Function
#End Region

#Region " AliasChange - Changes an alias reference in the document "

        ''' <summary>
        ''' Rewrites references of the form Alias.Name in each object's column code, filter code and
        ''' join file structures. Replace is ordinal and case-sensitive, and it changes every
        ''' occurrence, including inside a longer name that ends with the old alias.
        ''' </summary>
        Public Sub AliasChange(ByVal OldValue As String, _
                        ByVal NewValue As String)
            '****************************************************************
            '* Procedure used to change all references in the jobs to the
            '* an object with a specific alias
            '****************************************************************

            OldValue = OldValue + "."
            ' The dot is appended to both values so that only qualified references change. For
            ' example, renaming "SRC" to "TGT" turns "SRC.Amount * 2" into "TGT.Amount * 2", while
            ' a bare "SRC" stays as it is. The join structures receive these dotted values too.
            NewValue = NewValue + "."

            Dim FileXStruct As CRFs.CRStructure.FileStructure
            Dim CRObjectPtr As CRObjectIcon
            Dim ObjString As String

            Try
                '****************************************************************
                '* Loop through all the objects looking for references
                '****************************************************************
                For Each CRObjectPtr In CRObjectArray
                    With CRObjectPtr
                        '****************************************************************
                        '* Loop through the collection of directives and exchange values
                        '****************************************************************
                        For Each FileXStruct In .ColumnLayout
                            If Not FileXStruct Is Nothing Then
                                If Not FileXStruct.Code Is Nothing Then
                                    ' Nothing is checked first because calling Trim on Nothing
                                    ' throws. Blank or whitespace-only code is left as it is.
                                    If FileXStruct.Code.Trim <> "" Then
                                        ObjString = FileXStruct.Code
                                        '********************************************
                                        '* Perform Replace
                                        '********************************************
                                        FileXStruct.Code = ObjString.Replace(OldValue, NewValue)
                                    End If
                                End If
                            End If
                        Next

                        '********************************************
                        '* Perform Replace for the filter code
                        '********************************************
                        If Not .FilterCode Is Nothing Then
                            ' An empty filter code passes through Replace and comes back
                            ' unchanged.
                            ObjString = .FilterCode
                            .FilterCode = ObjString.Replace(OldValue, NewValue)
                        End If

                        '********************************************
                        '* ReInitialize the structure when the object
                        '* is invalidated.
                        '********************************************
                        .UpdateAliasInJoinFileStructure(OldValue, NewValue)

                    End With
                Next
            Catch ex As Exception
            Finally
                FileXStruct = Nothing
                CRObjectPtr = Nothing
            End Try

        End Sub
#End Region
#End Region
#Region " Methods for Fusion Editor Plugin To Use "

        ''' <summary>
        ''' Passes a batch job object's open-design request on to listeners of OpenDesignEvent.
        ''' </summary>
        Private Sub FireOpenDesign(ByVal sender As BATCHJobCRObjectIcon)
            RaiseEvent OpenDesignEvent(sender)
        End Sub

#End Region
#Region " Private AliasChange - Changes an alias reference in the document "

        ''' <summary>
        ''' Runs when an object is deleted from the design. Every connection that starts or ends at
        ''' the object is removed, and the join structures and stand-alone flags on the other ends
        ''' are reset. Only then is the object taken out of CRObjectArray and disposed. The object
        ''' has to stay in CRObjectArray during the scan, because ItemData may be asked for its own
        ''' tag.
        ''' </summary>
        Private Sub CRObjectDeletedEvent(ByVal CRObjectPtr As CRObjectIcon) Handles m_CRObjectIcon.CRObjectDeleted
            '****************************************************************
            '* Procedure used to delete all connections from the CRObject
            '* being removed
            '****************************************************************

            Dim ConnectionObjectPtr As Connections
            Dim ConnectionKey As String
            Dim ConnectionsCol As New Collection
            Dim ConnectionObject As String
            Dim Idx As Long
            Dim OldCRObjectPtr As CRObjectIcon
            ' The tag is read once, before the loop, and matched against both ends of each
            ' connection.
            Dim CRObjectTag As String = CRObjectPtr.Tag
            Dim ConnectionPtr As String

            '**********************************************************
            '* Loop through the connection collection looking for
            '* names that are from this object.
            '**********************************************************
            For Each ConnectionObjectPtr In ConnectionArray
                ConnectionObject = ConnectionObjectPtr.FromCRObject
                ConnectionPtr = ConnectionObjectPtr.ToCRObject
                ConnectionKey = ConnectionObjectPtr.ConnectionKey
                '**********************************************************
                '* Capture this connection in a collection is the object
                '* is being used.
                '**********************************************************
                If CRObjectTag = ConnectionObject Or CRObjectTag = ConnectionPtr Then
                    ' Connections in both directions are collected, whether the object is the
                    ' source or the target.
                    ConnectionsCol.Add(ConnectionKey)
                    '****************************************************************
                    '* Should we remove this join file structure object from the
                    '* above object?
                    '****************************************************************
                    If ConnectionObjectPtr.IOType = cLine.cIOTypes.Reference Then
                        OldCRObjectPtr = CRObjectArray.ItemData(ConnectionObject)
                        If Not OldCRObjectPtr Is Nothing Then OldCRObjectPtr.RemoveJoinFileStructure(ConnectionPtr)
                    End If
                    '****************************************************************
                    '* Should we remove this join file structure object from the
                    '* above object?
                    '****************************************************************
                    Try
                        OldCRObjectPtr = CRObjectArray.ItemData(ConnectionPtr)
                        ' A DataBeacon accepts a connection only from a Job Parameter object. As a
                        ' non-transformer in an ETL job it takes only one incoming connection, so
                        ' losing this connection leaves it with no input. This undoes the
                        ' IsStandAlone = False set in ValidateConnection.
                        If TypeOf (OldCRObjectPtr) Is DataBeaconCRObjectIcon Then
                            CType(OldCRObjectPtr, DataBeaconCRObjectIcon).IsStandAlone = True
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next

            '**********************************************************
            '* Now remove all those objects
            '**********************************************************
            If ConnectionsCol.Count >= 1 Then
                ' Keys are gathered during the scan and removed here, after it, so ConnectionArray
                ' is not changed while For Each is enumerating it. The Collection is 1-based, so
                ' Idx runs from 1 to Count.
                For Idx = 1 To ConnectionsCol.Count
                    ' Removal is by connection key, the same key the connection was stored under.
                    ConnectionArray.Remove(CStr(ConnectionsCol.Item(Idx)))
                Next
            End If
            ConnectionsCol = Nothing

            '**********************************************************
            '* Remove this CRObject from the collection.
            '**********************************************************
            CRObjectArray.Remove(CRObjectArray.IndexOf(CRObjectPtr))

            '**********************************************************
            '* Dispose of the CRObockect
            '**********************************************************
            CRObjectPtr.Dispose()
            CRObjectPtr = Nothing

            '********************************************************************
            '* Set the document structure flag that the document changed.
            '*    (This flag will set the stauts flag when saving the job
            '*     as being modified)
            '********************************************************************
            m_DocChanged = True

            '********************************************************************
            '* Raise an event to invalidate the job on screen.
            '********************************************************************
            RaiseEvent Invalidate()
        End Sub
#End Region
#Region " Private MouseDown - When the mouse goes down then uncheck all other selected objects "

        ''' <summary>
        ''' Deselects every object except the one clicked, matched by Tag, so a click leaves at most
        ''' one object selected. The clicked object's own selection is not changed here.
        ''' </summary>
        Private Sub CRObjectMouseDown(ByVal sender As Object) Handles m_CRObjectIcon.CRObjectMouseDown
            '*****************************************************************
            '* Purpose: The object calling this method is clicked on by the
            '*          user so therefore we have to take the rest of them
            '*          untickthe rest of the objects.
            '*****************************************************************

            Dim CRObjectPtr As CRObjectIcon
            Dim SenderPtr As CRObjectIcon

            '*****************************************************************
            '* Loop through all objects and find the ones calling this
            '*****************************************************************
            For Each CRObjectPtr In CRObjectArray
                ' sender must be a CRObjectIcon, or this conversion throws. No conversion happens
                ' when CRObjectArray is empty.
                SenderPtr = sender

                '*****************************************************************
                '* Reset all the objects that are not the sender
                '*****************************************************************
                If CRObjectPtr.Tag <> SenderPtr.Tag Then
                    CRObjectPtr.SetupCRObjectSelector(False)
                End If
            Next

        End Sub
#End Region

#Region " Events and Event handlers "

#Region " Events to be raised "
#End Region

#End Region

    End Class
End Namespace

#End Region
