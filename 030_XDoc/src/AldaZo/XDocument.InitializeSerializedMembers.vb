' Rebuilds the working state of an XDocument from the deserialized copy held in xmlCRDesign, in
' three stages run by InitializeSerializedMembers. First the document's own collections are
' filled: design icons are taken over one by one through a type switch, connections are passed
' across as they are, and each stored sticky-note definition becomes a new StickyNote control
' wired to this document's close handler. Scalar design settings are then copied field by field,
' with a zero watermark colour or size replaced by a default. Last, every icon and then every
' connection runs its own InitializeSerializedMembers, so each of them finishes setup only after
' all of them sit in this document's collections.
Imports System.Xml.Serialization
Imports System.IO.Ports
Imports System.Web
Imports System.Web.Mail
Imports QueryDesignObjects
Imports ICSharpCode.SharpZipLib.Zip

Imports DevExpress.XtraVerticalGrid.Constants
Imports QueryDesignObjects.Helper
Imports StickyNotes.Controls
Imports CommunicationObjects

Namespace AldaZo


Partial Public Class XDocument
    Implements System.Runtime.Serialization.ISerializable

#Region "declarations"


#End Region

#Region "Properties"

#End Region


    ''' <summary>
    ''' xmlCRDesign must be set before this runs, because every stage reads from it and a Nothing
    ''' value fails at the first For Each. The collections are created only when missing and nothing
    ''' here clears them. A second call therefore hands the same icons, connections and notes to Add
    ''' again.
    ''' </summary>
    Public Sub InitializeSerializedMembers()

        ' Each collection is created only when it is Nothing, so existing contents survive. Any
        ' icons already present are also reached by the initialisation pass further down.
        If IsNothing(Me.CRObjectArray) Then Me.CRObjectArray = New CRCollectionCRObjectIcon
        If IsNothing(Me.ConnectionArray) Then Me.ConnectionArray = New CRCollectionConnections


        ' After this line m_StickyNoteDefs is sure to exist, but it is not filled here. The stored
        ' notes are read from xmlCRDesign.StickyNoteDefs instead.
        If IsNothing(m_StickyNoteArray) Then Me.m_StickyNoteArray = New CRCollectionStickyNotes
        If IsNothing(m_StickyNoteDefs) Then Me.m_StickyNoteDefs = New StickyNoteDefinitionCollection

        ' objConn is used by two loops: first to copy from xmlCRDesign.ConnectionArray, then to
        ' initialise this document's own ConnectionArray at the end.
        Dim objConn As Connections
        Dim oStickyNote As StickyNotes.Controls.StickyNote
        Dim xmlStickyNote As StickyNotes.Controls.xmlStickyNoteObject

        ' This variable is likewise reused, first over the source icons and later over this
        ' document's CRObjectArray.
        Dim CRObjectInConversion As CRObjectIcon
        ' The deserialized icons are visited in stored order, so CRObjectArray receives them in
        ' that order after anything it already held.
        For Each CRObjectInConversion In Me.xmlCRDesign.CRObjectArray


            ' Select Case True runs only the first Case whose TypeOf test is true, so the order of
            ' the cases decides which branch takes an object that would pass several tests. An
            ' entry that matches none of the listed types is not added, and so is never reached by
            ' the initialisation pass. This includes a Nothing entry, because TypeOf on Nothing
            ' yields False.
            Select Case True

                ' CType on a reference changes only the static type, so the object handed to Add
                ' is the same instance that sits in xmlCRDesign.CRObjectArray.
                Case TypeOf (CRObjectInConversion) Is HashCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, HashCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is MemoryTableCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, MemoryTableCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is ODBCCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, ODBCCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is OLEDBCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, OLEDBCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is ExcelCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, ExcelCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is AccessCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, AccessCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is PROVCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, PROVCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is ODPNETCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, ODPNETCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is DBSwitchCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, DBSwitchCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is DBSwitcherCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, DBSwitcherCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is MSSQLCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, MSSQLCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is MSSQLBULKCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, MSSQLBULKCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is MySQLCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, MySQLCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is BSDBCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BSDBCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is PGDBCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, PGDBCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is PGCPCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, PGCPCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is DB2CRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, DB2CRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is DB2SPCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, DB2SPCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is DB2BulkCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, DB2BulkCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is SAPBAPICRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, SAPBAPICRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is SAPBWCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, SAPBWCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is SAPQUERYCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, SAPQUERYCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is SAPTBLCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, SAPTBLCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is NZBULKCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, NZBULKCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is NZBULKSACRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, NZBULKSACRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is NZSPCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, NZSPCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is TDDNCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, TDDNCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is TDFLCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, TDFLCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is TDMLCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, TDMLCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is TDFLSACRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, TDFLSACRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is TDMLSACRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, TDMLSACRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is TDSPCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, TDSPCRObjectIcon))


                ' A new icon type needs a Case in this switch and a matching Case in the second
                ' switch below. A type listed only here is added but never initialised, and a type
                ' listed only below is never added from the stored design.
                Case TypeOf (CRObjectInConversion) Is TextCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, TextCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is EDICRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, EDICRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is JoinCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, JoinCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is CommentCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, CommentCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is ExecCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, ExecCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is RunSQLCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, RunSQLCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is WRLCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, WRLCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is MailCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, MailCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is BatchCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BatchCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is ORCLCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, ORCLCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is FTPCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, FTPCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is MapDriveCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, MapDriveCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is DataBeaconCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, DataBeaconCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is FastCopyCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, FastCopyCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is ParamCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, ParamCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is PerfBookCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, PerfBookCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is BATCHJobCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BATCHJobCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is BATCHStopCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BATCHStopCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is BATCHIfCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BATCHIfCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is BATCHElseIfCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BATCHElseIfCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is BATCHElseCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BATCHElseCRObjectIcon))

                Case TypeOf (CRObjectInConversion) Is BATCHEndIfCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BATCHEndIfCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is BATCHFolderWatchCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BATCHFolderWatchCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is BATCHLoopLogicCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BATCHLoopLogicCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is BATCHWaitForJobsCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BATCHWaitForJobsCRObjectIcon))


                Case TypeOf (CRObjectInConversion) Is BATCHStatusReportCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, BATCHStatusReportCRObjectIcon))


                ' GenericCRObjectIcon is tested last, so it only receives objects that failed
                ' every earlier test in this list.
                Case TypeOf (CRObjectInConversion) Is GenericCRObjectIcon
                    Me.CRObjectArray.Add(CType(CRObjectInConversion, GenericCRObjectIcon))

            End Select


        Next



        ' Connections are passed to Add without any type check, in stored order. Their own
        ' initialisation waits until after every icon has been initialised.
        For Each objConn In Me.xmlCRDesign.ConnectionArray

            Me.ConnectionArray.Add(objConn)

        Next



        ' Each stored definition gets a fresh StickyNote control, rather than having an existing
        ' object taken over the way icons and connections are.
        For Each xmlStickyNote In Me.xmlCRDesign.StickyNoteDefs

            ' Whatever m_Container holds at this moment is what each note receives, so it has to
            ' be assigned before this method runs for the notes to be built with it.
            oStickyNote = New StickyNotes.Controls.StickyNote(m_Container)
            ' The definition is assigned before the note's own InitializeSerializedMembers call on
            ' the next line, so that call can read it.
            oStickyNote.xmlStickyNote = xmlStickyNote
            oStickyNote.InitializeSerializedMembers()

            ' The handler is attached before the note is stored, so every note added to
            ' m_StickyNoteArray raises StickyNoteClosed into this document's
            ' StickyNoteClosedEvent.
            AddHandler oStickyNote.StickyNoteClosed, AddressOf Me.StickyNoteClosedEvent
            Me.m_StickyNoteArray.Add(oStickyNote)

        Next


        ' From here the scalar settings are copied straight from xmlCRDesign with no checks. They
        ' run after the collections are filled and before any icon or connection is initialised,
        ' so these values are already in place when those calls run.
        Me.CRObjectKeyIndex = xmlCRDesign.CRObjectKeyIndex
        Me.m_FileName = xmlCRDesign.m_FileName
        Me.m_DesignName = xmlCRDesign.m_DesignName
        Me.m_AppDomain = xmlCRDesign.m_AppDomain
        Me.m_SmallLargeIconFlag = xmlCRDesign.m_SmallLargeIconFlag
        Me.m_GridSize = xmlCRDesign.m_GridSize
        Me.m_LineButtonStatus = xmlCRDesign.m_LineButtonStatus
        Me.m_ServerWaitTime = xmlCRDesign.m_ServerWaitTime
        Me.m_AdditionalIncludes = xmlCRDesign.m_AdditionalIncludes
        Me.m_AutoLogPurge = xmlCRDesign.m_AutoLogPurge
        Me.m_RunServerStats = xmlCRDesign.m_RunServerStats
        Me.m_GlobalNewCode = xmlCRDesign.m_GlobalNewCode
        Me.m_GlobalVarCode = xmlCRDesign.m_GlobalVarCode
        Me.m_PreJobCode = xmlCRDesign.m_PreJobCode
        Me.m_PostJobCode = xmlCRDesign.m_PostJobCode
        Me.m_JobType = xmlCRDesign.m_JobType
        ' Any exception inside this block is swallowed and ends the block early. For example, if
        ' the colour conversion throws, m_WatermarkSize and m_WatermarkText keep the values they
        ' had before. The settings above and the passes below are unaffected.
        Try
            ' Zero is treated as no stored colour and replaced by LightGray; otherwise
            ' Color.FromArgb(0) would give fully transparent black.
            If xmlCRDesign.m_WatermarkColor = 0 Then
                Me.m_WatermarkColor = Color.LightGray
            Else
                ' FromArgb with a single integer unpacks the alpha, red, green and blue bytes from
                ' it; for example, 0xFF0000FF yields opaque blue.
                Me.m_WatermarkColor = Color.FromArgb(xmlCRDesign.m_WatermarkColor)
            End If

            ' A stored size of zero becomes 20. Any other value, negative ones included, is taken
            ' as it is.
            If xmlCRDesign.m_WatermarkSize = 0 Then
                m_WatermarkSize = 20
            Else
                Me.m_WatermarkSize = xmlCRDesign.m_WatermarkSize
            End If
            ' The text is copied as stored, with no default applied, unlike the colour and size
            ' above.
            Me.m_WatermarkText = xmlCRDesign.m_WatermarkText
        Catch ex As Exception

        End Try


        ' Second pass over this document's CRObjectArray, which now holds any earlier contents
        ' plus the icons just added. Each icon runs its own setup in collection order.
        For Each CRObjectInConversion In Me.CRObjectArray


            ' The case list mirrors the one above, so each icon is initialised through the same
            ' type it was matched as when added. An object of none of these types is left
            ' uninitialised without any error.
            Select Case True


                Case TypeOf (CRObjectInConversion) Is HashCRObjectIcon
                    CType(CRObjectInConversion, HashCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is MemoryTableCRObjectIcon
                    CType(CRObjectInConversion, MemoryTableCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is ODBCCRObjectIcon
                    CType(CRObjectInConversion, ODBCCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is OLEDBCRObjectIcon
                    CType(CRObjectInConversion, OLEDBCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is ExcelCRObjectIcon
                    CType(CRObjectInConversion, ExcelCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is AccessCRObjectIcon
                    CType(CRObjectInConversion, AccessCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is PROVCRObjectIcon
                    CType(CRObjectInConversion, PROVCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is ODPNETCRObjectIcon
                    CType(CRObjectInConversion, ODPNETCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is DBSwitchCRObjectIcon
                    CType(CRObjectInConversion, DBSwitchCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is DBSwitcherCRObjectIcon
                    CType(CRObjectInConversion, DBSwitcherCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is MSSQLCRObjectIcon
                    CType(CRObjectInConversion, MSSQLCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is MSSQLBULKCRObjectIcon
                    CType(CRObjectInConversion, MSSQLBULKCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is MySQLCRObjectIcon
                    CType(CRObjectInConversion, MySQLCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is BSDBCRObjectIcon
                    CType(CRObjectInConversion, BSDBCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is PGDBCRObjectIcon
                    CType(CRObjectInConversion, PGDBCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is PGCPCRObjectIcon
                    CType(CRObjectInConversion, PGCPCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is DB2CRObjectIcon
                    CType(CRObjectInConversion, DB2CRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is DB2SPCRObjectIcon
                    CType(CRObjectInConversion, DB2SPCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is DB2BulkCRObjectIcon
                    CType(CRObjectInConversion, DB2BulkCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is SAPBAPICRObjectIcon
                    CType(CRObjectInConversion, SAPBAPICRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is SAPBWCRObjectIcon
                    CType(CRObjectInConversion, SAPBWCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is SAPQUERYCRObjectIcon
                    CType(CRObjectInConversion, SAPQUERYCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is SAPTBLCRObjectIcon
                    CType(CRObjectInConversion, SAPTBLCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is NZBULKCRObjectIcon
                    CType(CRObjectInConversion, NZBULKCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is NZBULKSACRObjectIcon
                    CType(CRObjectInConversion, NZBULKSACRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is NZSPCRObjectIcon
                    CType(CRObjectInConversion, NZSPCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is TDDNCRObjectIcon
                    CType(CRObjectInConversion, TDDNCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is TDFLCRObjectIcon
                    CType(CRObjectInConversion, TDFLCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is TDMLCRObjectIcon
                    CType(CRObjectInConversion, TDMLCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is TDFLSACRObjectIcon
                    CType(CRObjectInConversion, TDFLSACRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is TDMLSACRObjectIcon
                    CType(CRObjectInConversion, TDMLSACRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is TDSPCRObjectIcon
                    CType(CRObjectInConversion, TDSPCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is TextCRObjectIcon
                    CType(CRObjectInConversion, TextCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is EDICRObjectIcon
                    CType(CRObjectInConversion, EDICRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is JoinCRObjectIcon
                    CType(CRObjectInConversion, JoinCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is CommentCRObjectIcon
                    CType(CRObjectInConversion, CommentCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is ExecCRObjectIcon
                    CType(CRObjectInConversion, ExecCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is RunSQLCRObjectIcon
                    CType(CRObjectInConversion, RunSQLCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is WRLCRObjectIcon
                    CType(CRObjectInConversion, WRLCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is MailCRObjectIcon
                    CType(CRObjectInConversion, MailCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is BatchCRObjectIcon
                    CType(CRObjectInConversion, BatchCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is ORCLCRObjectIcon
                    CType(CRObjectInConversion, ORCLCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is FTPCRObjectIcon
                    CType(CRObjectInConversion, FTPCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is MapDriveCRObjectIcon
                    CType(CRObjectInConversion, MapDriveCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is DataBeaconCRObjectIcon
                    CType(CRObjectInConversion, DataBeaconCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is FastCopyCRObjectIcon
                    CType(CRObjectInConversion, FastCopyCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is ParamCRObjectIcon
                    CType(CRObjectInConversion, ParamCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is PerfBookCRObjectIcon
                    CType(CRObjectInConversion, PerfBookCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is BATCHJobCRObjectIcon
                    CType(CRObjectInConversion, BATCHJobCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is BATCHStopCRObjectIcon
                    CType(CRObjectInConversion, BATCHStopCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is BATCHIfCRObjectIcon
                    CType(CRObjectInConversion, BATCHIfCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is BATCHElseIfCRObjectIcon
                    CType(CRObjectInConversion, BATCHElseIfCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is BATCHElseCRObjectIcon
                    CType(CRObjectInConversion, BATCHElseCRObjectIcon).InitializeSerializedMembers()

                Case TypeOf (CRObjectInConversion) Is BATCHEndIfCRObjectIcon
                    CType(CRObjectInConversion, BATCHEndIfCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is BATCHFolderWatchCRObjectIcon
                    CType(CRObjectInConversion, BATCHFolderWatchCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is BATCHLoopLogicCRObjectIcon
                    CType(CRObjectInConversion, BATCHLoopLogicCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is BATCHWaitForJobsCRObjectIcon
                    CType(CRObjectInConversion, BATCHWaitForJobsCRObjectIcon).InitializeSerializedMembers()


                Case TypeOf (CRObjectInConversion) Is BATCHStatusReportCRObjectIcon
                    CType(CRObjectInConversion, BATCHStatusReportCRObjectIcon).InitializeSerializedMembers()


                ' Generic stays last here as well, so both switches send the same object to the
                ' same branch.
                Case TypeOf (CRObjectInConversion) Is GenericCRObjectIcon
                    CType(CRObjectInConversion, GenericCRObjectIcon).InitializeSerializedMembers()

            End Select

        Next

        ' Connections are initialised only after every icon in CRObjectArray has finished its
        ' InitializeSerializedMembers.
        For Each objConn In Me.ConnectionArray

            ' An exception thrown here is not caught, so it ends the method and leaves the
            ' remaining connections uninitialised. The icon calls above behave the same way, and a
            ' throw there also stops every connection from being initialised.
            objConn.InitializeSerializedMembers()

        Next
    End Sub


End Class

End Namespace
