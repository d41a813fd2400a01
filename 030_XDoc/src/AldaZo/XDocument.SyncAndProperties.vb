' Keeps the job design's live state (icons, connections, sticky notes and job-level settings) and
' mirrors it into the xmlCRDesign snapshot that is written out as XML. SyncronizeSerializedMembers
' is the bridge: it asks every icon, connection and note to refresh its own serializable members,
' then copies the document fields across. Almost every property is marked XmlIgnore, so this copy
' is the only way their values reach the snapshot. Setters share two signals: m_DocChanged, the
' dirty flag exposed by DocumentChanged, and the RepaintObjects event raised for visual changes.
' CRObjectKeyIndex is a shared counter, and AddStickyNote uses it to build unique aliases that
' StickyNoteClosedEvent later looks notes up by.
Imports System
Imports System.Drawing
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports Infragistics.Win.UltraWinTree
Imports CRProDesign
Imports System.Xml.Serialization
Imports CRServer.XMLParameters
Imports StickyNotes.Controls
Imports Infragistics.Win.UltraWinToolbars
Imports LanraTor.LanraTor
Imports PelreTo.PririRia


Namespace AldaZo

Partial Public Class XDocument
    Implements ISerializable

    ''' <summary>
    ''' Refreshes the serializable state of every child object and then copies the document-level
    ''' fields into xmlCRDesign. Until this runs, the snapshot can hold stale arrays or settings,
    ''' because the matching properties here are XmlIgnore and are not written directly.
    ''' </summary>
    Public Sub SyncronizeSerializedMembers()
        Dim objCR As CRObjectIcon
        Dim CurConn As Connections
        'Make sure we do every array so we end up with file objects in our XML
        For Each objCR In CRObjectArray
            ' The first TypeOf test that matches wins, so a subtype listed after one of its base
            ' types would be handled by the earlier branch. An icon that matches none of the
            ' listed types is skipped silently and keeps whatever serializable state it already
            ' had.
            If TypeOf (objCR) Is HashCRObjectIcon Then
                DirectCast(objCR, HashCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is MemoryTableCRObjectIcon Then
                DirectCast(objCR, MemoryTableCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is ODBCCRObjectIcon Then
                DirectCast(objCR, ODBCCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is OLEDBCRObjectIcon Then
                DirectCast(objCR, OLEDBCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is ExcelCRObjectIcon Then
                DirectCast(objCR, ExcelCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is AccessCRObjectIcon Then
                DirectCast(objCR, AccessCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is PROVCRObjectIcon Then
                DirectCast(objCR, PROVCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is ODPNETCRObjectIcon Then
                DirectCast(objCR, ODPNETCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is DBSwitchCRObjectIcon Then
                DirectCast(objCR, DBSwitchCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is DBSwitcherCRObjectIcon Then
                DirectCast(objCR, DBSwitcherCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is MSSQLCRObjectIcon Then
                DirectCast(objCR, MSSQLCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is MSSQLBULKCRObjectIcon Then
                DirectCast(objCR, MSSQLBULKCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is MySQLCRObjectIcon Then
                DirectCast(objCR, MySQLCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BSDBCRObjectIcon Then
                DirectCast(objCR, BSDBCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is PGDBCRObjectIcon Then
                DirectCast(objCR, PGDBCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is PGCPCRObjectIcon Then
                DirectCast(objCR, PGCPCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is DB2CRObjectIcon Then
                DirectCast(objCR, DB2CRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is DB2SPCRObjectIcon Then
                DirectCast(objCR, DB2SPCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is DB2BulkCRObjectIcon Then
                DirectCast(objCR, DB2BulkCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is SAPBAPICRObjectIcon Then
                DirectCast(objCR, SAPBAPICRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is SAPBWCRObjectIcon Then
                DirectCast(objCR, SAPBWCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is SAPQUERYCRObjectIcon Then
                DirectCast(objCR, SAPQUERYCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is SAPTBLCRObjectIcon Then
                DirectCast(objCR, SAPTBLCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is NZBULKCRObjectIcon Then
                DirectCast(objCR, NZBULKCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is NZBULKSACRObjectIcon Then
                DirectCast(objCR, NZBULKSACRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is NZSPCRObjectIcon Then
                DirectCast(objCR, NZSPCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is TDDNCRObjectIcon Then
                DirectCast(objCR, TDDNCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is TDFLCRObjectIcon Then
                DirectCast(objCR, TDFLCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is TDMLCRObjectIcon Then
                DirectCast(objCR, TDMLCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is TDFLSACRObjectIcon Then
                DirectCast(objCR, TDFLSACRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is TDMLSACRObjectIcon Then
                DirectCast(objCR, TDMLSACRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is TDSPCRObjectIcon Then
                DirectCast(objCR, TDSPCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is TextCRObjectIcon Then
                DirectCast(objCR, TextCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is EDICRObjectIcon Then
                DirectCast(objCR, EDICRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is JoinCRObjectIcon Then
                DirectCast(objCR, JoinCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is CommentCRObjectIcon Then
                DirectCast(objCR, CommentCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is ExecCRObjectIcon Then
                DirectCast(objCR, ExecCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is RunSQLCRObjectIcon Then
                DirectCast(objCR, RunSQLCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is WRLCRObjectIcon Then
                DirectCast(objCR, WRLCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is MailCRObjectIcon Then
                DirectCast(objCR, MailCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BatchCRObjectIcon Then
                DirectCast(objCR, BatchCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is ORCLCRObjectIcon Then
                DirectCast(objCR, ORCLCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is FTPCRObjectIcon Then
                DirectCast(objCR, FTPCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is MapDriveCRObjectIcon Then
                DirectCast(objCR, MapDriveCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is DataBeaconCRObjectIcon Then
                DirectCast(objCR, DataBeaconCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is FastCopyCRObjectIcon Then
                DirectCast(objCR, FastCopyCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is ParamCRObjectIcon Then
                DirectCast(objCR, ParamCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is PerfBookCRObjectIcon Then
                DirectCast(objCR, PerfBookCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BATCHJobCRObjectIcon Then
                DirectCast(objCR, BATCHJobCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BATCHStopCRObjectIcon Then
                DirectCast(objCR, BATCHStopCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BATCHIfCRObjectIcon Then
                DirectCast(objCR, BATCHIfCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BATCHElseIfCRObjectIcon Then
                DirectCast(objCR, BATCHElseIfCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BATCHElseCRObjectIcon Then
                DirectCast(objCR, BATCHElseCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BATCHEndIfCRObjectIcon Then
                DirectCast(objCR, BATCHEndIfCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BATCHFolderWatchCRObjectIcon Then
                DirectCast(objCR, BATCHFolderWatchCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BATCHLoopLogicCRObjectIcon Then
                DirectCast(objCR, BATCHLoopLogicCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BATCHWaitForJobsCRObjectIcon Then
                DirectCast(objCR, BATCHWaitForJobsCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is BATCHStatusReportCRObjectIcon Then
                DirectCast(objCR, BATCHStatusReportCRObjectIcon).SyncronizeSerializedMembers()
            ElseIf TypeOf (objCR) Is GenericCRObjectIcon Then
                DirectCast(objCR, GenericCRObjectIcon).SyncronizeSerializedMembers()
            End If
        Next

        ' Connections need no type dispatch; each one refreshes its own members through the same
        ' method name.
        For Each CurConn In ConnectionArray
            CurConn.SyncronizeSerializedMembers()
        Next CurConn

        ' The definition list is rebuilt from scratch on every call. Closed notes therefore drop
        ' out, and calling this twice does not add duplicate definitions.
        m_StickyNoteDefs.Clear()
        ' Each note syncs itself first, so the xmlStickyNote taken on the next line holds its
        ' current position and text.
        For Each objstickyNotes As StickyNotes.Controls.StickyNote In m_StickyNoteArray
            objstickyNotes.SyncronizeSerializedMembers()
            m_StickyNoteDefs.Add(objstickyNotes.xmlStickyNote)
        Next objstickyNotes

        ' The assignments that follow mirror the live fields one to one. A field added to the
        ' document must also be copied here, or it will not appear in the saved XML.
        xmlCRDesign.CRObjectArray = Me.CRObjectArray
        xmlCRDesign.ConnectionArray = Me.ConnectionArray
        xmlCRDesign.StickyNoteDefs = m_StickyNoteDefs
        xmlCRDesign.CRObjectKeyIndex = Me.CRObjectKeyIndex
        xmlCRDesign.m_FileName = Me.m_FileName
        xmlCRDesign.m_AppDomain = Me.m_AppDomain
        xmlCRDesign.m_DesignName = Me.m_DesignName
        xmlCRDesign.m_SmallLargeIconFlag = Me.m_SmallLargeIconFlag
        xmlCRDesign.m_GridSize = Me.m_GridSize
        xmlCRDesign.m_LineButtonStatus = Me.m_LineButtonStatus
        xmlCRDesign.m_ServerWaitTime = Me.m_ServerWaitTime
        xmlCRDesign.m_AdditionalIncludes = Me.m_AdditionalIncludes
        xmlCRDesign.m_AutoLogPurge = Me.m_AutoLogPurge
        xmlCRDesign.m_RunServerStats = Me.m_RunServerStats
        xmlCRDesign.m_GlobalNewCode = Me.m_GlobalNewCode
        xmlCRDesign.m_GlobalVarCode = Me.m_GlobalVarCode
        xmlCRDesign.m_PreJobCode = Me.m_PreJobCode
        xmlCRDesign.m_PostJobCode = Me.m_PostJobCode
        xmlCRDesign.m_JobType = Me.m_JobType

        ' Color is stored as its 32-bit ARGB integer so it can round-trip through XML. Any
        ' exception in this block is swallowed, so the watermark fields can keep older values
        ' while every field above is already updated.
        Try
            xmlCRDesign.m_WatermarkColor = Me.m_WatermarkColor.ToArgb()
            xmlCRDesign.m_WatermarkSize = Me.m_WatermarkSize
            xmlCRDesign.m_WatermarkText = Me.m_WatermarkText
        Catch ex As Exception

        End Try

    End Sub

    '*
    '* Added this method to tell all properties to refresh if they are subscribed
    '*
    Public Sub FireRepaintObjectsEvent()
        ' If no handler is attached, RaiseEvent does nothing, so this call is harmless when
        ' nothing is listening.
        RaiseEvent RepaintObjects()
    End Sub


    ''' <summary>
    ''' Pulls icons that sit above or left of the canvas origin back into view. One pass handles X
    ''' and a second handles Y. For example, icons at X = -30 and X = -50 give a move amount of 50,
    ''' and each icon then moves right by 50 plus its own width (82 for a 32-pixel icon).
    ''' Connections move in the same pass so lines stay attached. Any exception ends the method
    ''' silently, possibly after only part of the shift has been applied.
    ''' </summary>
    Public Sub VerifyJobDesignIntegrity()

        Dim co As CRObjectIcon = Nothing
        Dim lngAmount As Long
        Dim intMoveAmount As Integer = 0
        Dim blnMoveOn As Boolean = False

        Try

            'First Make sure there are no objects off screen to the left.
            For Each co In m_CRObjectArray
                ' Only negative coordinates count, and the largest distance past the edge is kept
                ' so that one shift clears every icon.
                If co.ActiveIcon.Location.X < 0 Then
                    blnMoveOn = True
                    lngAmount = Math.Abs(co.ActiveIcon.Location.X)
                    ' The offset is held as a Long and narrowed with CInt. An extreme coordinate
                    ' would overflow here and be caught by the outer handler.
                    If lngAmount > intMoveAmount Then intMoveAmount = CInt(lngAmount)
                End If
            Next

            ' Nothing moves unless at least one icon was off screen, so a design that is already
            ' valid is left untouched.
            If blnMoveOn = True Then
                For Each co In m_CRObjectArray
                    co.MoveObjectRight(intMoveAmount + co.ActiveIcon.Width)
                Next
                For Each con As Connections In m_ConnectionArray
                    con.MoveObjectRight(intMoveAmount + co.ActiveIcon.Width)
                Next
            End If

            ' The flag and amounts are reset so the horizontal result cannot trigger or inflate
            ' the vertical pass.
            blnMoveOn = False
            intMoveAmount = 0
            lngAmount = 0

            For Each co In m_CRObjectArray
                If co.ActiveIcon.Location.Y < 0 Then
                    blnMoveOn = True
                    lngAmount = Math.Abs(co.ActiveIcon.Location.Y)
                    If lngAmount > intMoveAmount Then intMoveAmount = CInt(lngAmount)
                End If
            Next

            ' This mirrors the horizontal shift, adding each icon's height instead of its width.
            If blnMoveOn = True Then
                For Each co In m_CRObjectArray
                    co.MoveObjectDown(intMoveAmount + co.ActiveIcon.Height)
                Next
                For Each con As Connections In m_ConnectionArray
                    con.MoveObjectDown(intMoveAmount + co.ActiveIcon.Height)
                Next
            End If

        Catch ex As Exception

        End Try

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Runtime-only value with no setter side effects. XmlIgnore and Browsable(False) keep it out
    ''' of both the saved XML and the property grid.
    ''' </summary>
    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property CurrentSAPLicense() As String
        Get
            Return m_CurrentSAPLicense
        End Get
        Set(ByVal Value As String)
            m_CurrentSAPLicense = Value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is what SyncronizeSerializedMembers copies into the snapshot.
    ''' </summary>
    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property JobType() As JobTypes
        Get
            Return m_JobType
        End Get
        Set(ByVal Value As JobTypes)
            m_JobType = Value
        End Set
    End Property

    ''' <summary>
    ''' This flag is only stored here. It does not mark the document as changed.
    ''' </summary>
    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property InRename() As Boolean
        Get
            Return Me.m_InRename
        End Get
        Set(ByVal Value As Boolean)
            Me.m_InRename = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike AppDomain below, this array is not copied into xmlCRDesign.
    ''' </summary>
    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property CurrentAppDomains() As CRApplicationDomain()
        Get
            Return m_CurAppDomains
        End Get
        Set(ByVal Value As CRApplicationDomain())
            m_CurAppDomains = Value
        End Set
    End Property

    ''' <summary>
    ''' This location is not part of the snapshot and the setter has no side effects.
    ''' </summary>
    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property CurrentDBBuilderLocation() As String
        Get
            Return m_CurrentDBBuilderLocation
        End Get
        Set(ByVal Value As String)
            m_CurrentDBBuilderLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored only, with no repaint or dirty flag.
    ''' </summary>
    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property CurrentDBWatermarkLocation() As String
        Get
            Return m_CurrentDBWatermarkLocation
        End Get
        Set(ByVal Value As String)
            m_CurrentDBWatermarkLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid but still saved, because m_GlobalNewCode is copied into xmlCRDesign.
    ''' Any assignment sets the dirty flag, even if the text is unchanged.
    ''' </summary>
    <Browsable(False)> _
    <XmlIgnore()> _
    Public Property GlobalNewCode() As String
        Get
            Return m_GlobalNewCode
        End Get
        Set(ByVal Value As String)
            m_GlobalNewCode = Value
            Me.m_DocChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Any assignment marks the document as changed. The backing field is persisted through the
    ''' snapshot.
    ''' </summary>
    <Browsable(False)> _
    <XmlIgnore()> _
    Public Property GlobalVarCode() As String
        Get
            Return m_GlobalVarCode
        End Get
        Set(ByVal Value As String)
            m_GlobalVarCode = Value
            Me.m_DocChanged = True
        End Set
    End Property

    ''' <summary>
    ''' This is the persisted pre-job text. The browsable PreJobCode property further down only
    ''' shows a placeholder label.
    ''' </summary>
    <Browsable(False)> _
    <XmlIgnore()> _
    Public Property InternalPreJobCode() As String
        Get
            Return m_PreJobCode
        End Get
        Set(ByVal Value As String)
            m_PreJobCode = Value
            Me.m_DocChanged = True
        End Set
    End Property

    ''' <summary>
    ''' This is the persisted post-job text that PostJobCode's grid entry stands in for. Any
    ''' assignment sets m_DocChanged.
    ''' </summary>
    <Browsable(False)> _
    <XmlIgnore()> _
    Public Property InternalPostJobCode() As String
        Get
            Return m_PostJobCode
        End Get
        Set(ByVal Value As String)
            m_PostJobCode = Value
            Me.m_DocChanged = True
        End Set
    End Property

    ''' <summary>
    ''' The setter triggers a redraw through RepaintObjects but does not set m_DocChanged. A
    ''' watermark-only edit therefore leaves DocumentChanged as it was.
    ''' </summary>
    <CategoryAttribute("Job"), _
    DescriptionAttribute("Enter text to display on the design window for quick job reference information (i.e. Loads Sales Data)"), _
    XmlIgnore()> _
    Public Property WatermarkText() As String
        Get
            Return m_WatermarkText
        End Get
        Set(ByVal Value As String)
            m_WatermarkText = Value
            RaiseEvent RepaintObjects()
        End Set
    End Property

    ''' <summary>
    ''' The value is not validated, so zero or negative sizes are stored as given. A change triggers
    ''' a repaint but does not mark the document dirty.
    ''' </summary>
    <CategoryAttribute("Job"), _
    DescriptionAttribute("Font size of the Watermark Text"), XmlIgnore()> _
    Public Property WatermarkSize() As Integer
        Get
            Return m_WatermarkSize
        End Get
        Set(ByVal Value As Integer)
            m_WatermarkSize = Value
            RaiseEvent RepaintObjects()
        End Set
    End Property

    ''' <summary>
    ''' Held as a Color here and converted to ARGB only when SyncronizeSerializedMembers fills the
    ''' snapshot.
    ''' </summary>
    <CategoryAttribute("Job"), _
    DescriptionAttribute("Text Color of the Watermark Text"), XmlIgnore()> _
    Public Property WatermarkColor() As Color
        Get
            Return m_WatermarkColor
        End Get
        Set(ByVal Value As Color)
            m_WatermarkColor = Value
            RaiseEvent RepaintObjects()
        End Set
    End Property

    ''' <summary>
    ''' The setter only stores the flag and marks the document as changed. Any effect on the job
    ''' takes place wherever m_RunServerStats is read.
    ''' </summary>
    <CategoryAttribute("Server"), _
    DescriptionAttribute("Setting this value to True will run statistics on the server at the start and end of the job cycle and put that information into the job log.  Note: This function increases the job time by at least 6 seconds."), XmlIgnore()> _
    Public Property RunServerStatistics() As Boolean
        Get
            Return m_RunServerStats
        End Get
        Set(ByVal Value As Boolean)
            m_RunServerStats = Value
            m_DocChanged = True
        End Set
    End Property


    '*
    '* Added code here to create a property of the job parameters
    '*
    <CategoryAttribute("Data Settings"), _
    DescriptionAttribute("Job Parameters you can use for dynamic variable declaration"), _
    EditorAttribute(GetType(UITypeParametersEditor), _
    GetType(System.Drawing.Design.UITypeEditor)), _
    XmlIgnore()> _
    Public Property JobParameters() As String
        Get
            ' The getter returns whatever is in m_Parameters, which the setter only ever sets to a
            ' fixed label.
            Return m_Parameters
        End Get
        Set(ByVal value As String)
            ' The incoming value is discarded and the fixed label is stored instead. Assigning
            ' through the grid therefore only marks the document as changed.
            m_Parameters = "Parameters ..."
            Me.m_DocChanged = True
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property ParameterCollection() As LanraTor.LanraTor.CRParametersCollection
        Get
            Return m_ParamCollection
        End Get
        Set(ByVal value As LanraTor.LanraTor.CRParametersCollection)
            ' Besides storing the collection, the setter pushes it to every ParamCRObjectIcon on
            ' the design so their column layouts match. Icons added after this assignment are not
            ' updated here.
            m_ParamCollection = value
            'Loop through and get all parameters objects on the design window
            'and update the default label with the available parameters
            Dim objCR As Object
            For Each objCR In m_CRObjectArray
                ' Only parameter icons react. All other icon types in the array are left alone.
                If TypeOf (objCR) Is ParamCRObjectIcon Then
                    Dim p As ParamCRObjectIcon
                    p = objCR

                    p.SyncUpColumnLayout(value)

                End If
            Next
            Me.m_DocChanged = True
        End Set
    End Property

    '*
    '* Added code here to create a property of the global code variable
    '*
    <CategoryAttribute("Code"), _
    DescriptionAttribute("Global job variables code"), _
    EditorAttribute(GetType(UITypeGlobalsCode), _
    GetType(System.Drawing.Design.UITypeEditor)), _
    XmlIgnore()> _
    Public Property GlobalJobCode() As String
        Get
            ' The grid always shows this fixed label. The setter keeps nothing and only flags the
            ' document as changed.
            Return "Code..."
        End Get
        Set(ByVal Value As String)
            Me.m_DocChanged = True
        End Set
    End Property

    '*
    '* Added code here to create a property to the PreJob code
    '*
    <CategoryAttribute("Code"), _
    DescriptionAttribute("This code will be executed prior to the job running"), _
    EditorAttribute(GetType(UITypePreJobCode), _
    GetType(System.Drawing.Design.UITypeEditor)), _
    XmlIgnore()> _
    Public Property PreJobCode() As String
        Get
            ' Fixed label for the grid entry. The persisted pre-job text lives behind
            ' InternalPreJobCode.
            Return "Code..."
        End Get
        Set(ByVal Value As String)
            Me.m_DocChanged = True
        End Set
    End Property

    '*
    '* Added Post Job Code and Properties Here in Central Repository for Intellisense - 7/6/06
    '*
    <CategoryAttribute("Code"), _
    DescriptionAttribute("This code will be executed after the job finishes successfully"), _
    EditorAttribute(GetType(UITypePostJobCode), _
    GetType(System.Drawing.Design.UITypeEditor)), _
    XmlIgnore()> _
    Public Property PostJobCode() As String
        Get
            ' Fixed label for the grid entry. The persisted post-job text lives behind
            ' InternalPostJobCode.
            Return "Code..."
        End Get
        Set(ByVal Value As String)
            Me.m_DocChanged = True
        End Set
    End Property

    <CategoryAttribute("Data Settings"), _
    Description("Automatic Log trimming. Keep the last <n> log events. Performance tip: Keep logs as small as possible."), _
    XmlIgnore()> _
    Public Property LogTrimmingKeepLast() As Long
        Get
            ' Log trimming keeps at least 10 entries. The getter also repairs a stored value below
            ' 10, for example one loaded from a file, before returning it.
            ' SyncronizeSerializedMembers reads the field directly, so a low value is only
            ' corrected once this getter or the setter has run.
            If Me.m_AutoLogPurge < 10 Then
                Me.m_AutoLogPurge = 10
            End If
            Return Me.m_AutoLogPurge
        End Get
        Set(ByVal Value As Long)
            ' Values are clamped to a floor of 10, so setting 3 stores 10 while 500 stores 500.
            ' The dirty flag is set either way.
            If Value < 10 Then
                m_AutoLogPurge = 10
            Else
                m_AutoLogPurge = Value
            End If
            Me.m_DocChanged = True
        End Set
    End Property

    <Browsable(False)> _
    <XmlIgnore()> _
    Public Property ImportsUsingCode() As String
        Get
            ' The backing field is copied into xmlCRDesign, so changes are saved even though this
            ' setter does not set m_DocChanged.
            Return m_AdditionalIncludes
        End Get
        Set(ByVal Value As String)
            m_AdditionalIncludes = Value
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property CurrentRoles() As ArrayList
        Get
            ' The list is returned as the same instance, so callers that modify it change the
            ' document's list.
            Return m_CurrentRoles
        End Get
        Set(ByVal Value As ArrayList)
            m_CurrentRoles = Value
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property DocumentChanged() As Boolean
        Get
            ' This is the dirty flag that many setters in this class set to True. Callers reset it
            ' by assigning False.
            Return Me.m_DocChanged
        End Get
        Set(ByVal Value As Boolean)
            Me.m_DocChanged = Value
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property StickyNoteArray() As CRCollectionStickyNotes
        Get
            ' The live note controls. SyncronizeSerializedMembers derives the saved definitions
            ' from this collection.
            Return m_StickyNoteArray
        End Get
        Set(ByVal Value As CRCollectionStickyNotes)
            m_StickyNoteArray = Value
        End Set
    End Property


    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property CRObjectArray() As CRCollectionCRObjectIcon
        Get
            ' Sync, integrity checks, grid and line settings all iterate this collection.
            ' Replacing it means those operations act on the new collection from then on.
            Return m_CRObjectArray
        End Get
        Set(ByVal Value As CRCollectionCRObjectIcon)
            m_CRObjectArray = Value
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property ConnectionArray() As CRCollectionConnections
        Get
            ' The collection that both the sync and the integrity shift iterate.
            Return m_ConnectionArray
        End Get
        Set(ByVal Value As CRCollectionConnections)
            m_ConnectionArray = Value
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property ServerWaitTime() As Integer
        Get
            ' Stored only and copied into the snapshot during sync.
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property CRObjectKeyIndexNumber() As Long
        Get
            ' Wraps the shared key counter that AddStickyNote increments. Setting it lower can
            ' lead to reused aliases.
            Return CRObjectKeyIndex
        End Get
        Set(ByVal Value As Long)
            CRObjectKeyIndex = Value
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property Filename() As String
        Get
            ' Copied into the snapshot's m_FileName during sync.
            Return m_FileName
        End Get
        Set(ByVal Value As String)
            m_FileName = Value
        End Set
    End Property

    <Browsable(False)> _
    <XmlIgnore()> _
    Public Property DesignName() As String
        Get
            ' Copied into xmlCRDesign during sync, with no dirty flag.
            Return m_DesignName
        End Get
        Set(ByVal Value As String)
            m_DesignName = Value
        End Set
    End Property

    <Browsable(False), XmlIgnore()> _
    Public Property AppDomain() As String
        Get
            ' Copied into the snapshot during sync.
            Return m_AppDomain
        End Get
        Set(ByVal Value As String)
            m_AppDomain = Value
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property Properties() As PropertyForm
        Get
            ' KillProperties closes this form and clears the reference.
            Return m_PropertyForm
        End Get
        Set(ByVal Value As PropertyForm)
            m_PropertyForm = Value
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property GridSize() As Integer
        Get
            ' Setting the grid size also pushes it to every icon currently in CRObjectArray, so
            ' icons added afterwards must receive it separately. The document is not marked as
            ' changed.
            Return m_GridSize
        End Get
        Set(ByVal Value As Integer)
            m_GridSize = Value
            Dim objCR As CRObjectIcon
            For Each objCR In CRObjectArray
                objCR.GridSize = Value
            Next objCR
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property LineButtonStatus() As Boolean
        Get
            ' Works like GridSize: the value is stored, then copied onto each existing icon.
            Return m_LineButtonStatus
        End Get
        Set(ByVal Value As Boolean)
            m_LineButtonStatus = Value
            Dim objCR As CRObjectIcon
            For Each objCR In CRObjectArray
                objCR.LineButtonStatus = Value
            Next objCR
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public ReadOnly Property ConnectionPointer() As SmartConnection
        Get
            ' Read-only from outside. m_PtrConn is assigned elsewhere in the class.
            Return m_PtrConn
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns True only when at least one PropertyForm was found among the container's controls
    ''' and removed. Closing m_PropertyForm does not affect the result. If there is no container,
    ''' nothing happens, m_PropertyForm is left as it is and False is returned.
    ''' </summary>
    Public Function KillProperties() As Boolean
        'gets all properties forms on the container and kills it
        Dim rVal As Boolean = False
        If Not m_Container Is Nothing Then
            Dim ar As New ArrayList
            Dim c As Control
            ' Matches are collected into a separate list first so that the Controls collection is
            ' not changed while it is being enumerated.
            For Each c In m_Container.Controls
                If TypeOf (c) Is PropertyForm Then
                    ar.Add(c)
                End If
            Next

            For Each c In ar
                m_Container.Controls.Remove(c)
                rVal = True
            Next
            ar.Clear()
            ar = Nothing

            ' The tracked form is closed even when it was not found in the container, then the
            ' reference is cleared.
            If Not m_PropertyForm Is Nothing Then
                m_PropertyForm.Close()
            End If
            m_PropertyForm = Nothing
        End If
        Return rVal
    End Function

    ''' <summary>
    ''' A join icon whose mapping window is open is ignored, so the grid does not change under that
    ''' window. In every other case, including a Nothing selection, handlers receive the object, the
    ''' show flag and the caption through RefreshProperties.
    ''' </summary>
    Public Sub ShowProperties(ByVal ShowIfDown As Boolean, ByRef SelectedObject As Object, ByVal TheCaption As String, _
                                    ByVal x As Integer, ByVal y As Integer)
        'special check
        If Not SelectedObject Is Nothing Then
            If TypeOf SelectedObject Is JoinCRObjectIcon Then
                If DirectCast(SelectedObject, JoinCRObjectIcon).InMappingWindow = True Then
                    Exit Sub
                End If
            End If
        End If
        RaiseEvent RefreshProperties(SelectedObject, ShowIfDown, TheCaption)
    End Sub


    Public Sub CodeStore_Click()
        ' Forwards the click as an event so the class itself needs no code-store behaviour.
        RaiseEvent CodeStoreClicked()
    End Sub

    Public Sub AddPrebuiltObjectToArray(ByVal obj As Object)

        ' The object is added as given: no key is assigned from CRObjectKeyIndex and the document
        ' is not marked as changed.
        CRObjectArray.Add(obj)

    End Sub

    ''' <summary>
    ''' Only the "STICKY" drag type creates a note. Any other value still marks the document as
    ''' changed. The pX and pY arguments are screen coordinates and are converted to the container's
    ''' client space before the note is placed.
    ''' </summary>
    Public Sub AddStickyNote(ByVal DragType As String, _
                            ByVal pX As Integer, _
                            ByVal pY As Integer)
        Dim ptMouse As New Point
        Dim ptNote As New Point

        If DragType = "STICKY" Then

            ' The counter is incremented before use, so the new value names the note. For example,
            ' an index of 41 becomes 42 and the alias becomes "STICKY42".
            CRObjectKeyIndex = CRObjectKeyIndex + 1
            'increment key

            Dim objStickyNote As New StickyNotes.Controls.StickyNote(Me.m_Container)

            ptMouse.X = pX
            ptMouse.Y = pY

            ' PointToClient turns the drop point's screen coordinates into the container's own
            ' coordinate space for Left and Top.
            ptNote = m_Container.PointToClient(ptMouse)

            objStickyNote.Left = ptNote.X
            objStickyNote.Top = ptNote.Y
            objStickyNote.SkinType = 1
            objStickyNote.Text = "This is a test message"
            objStickyNote.HeaderText = "My Message"
            objStickyNote.HeaderToolTip = ""
            objStickyNote.ShowHeaderDate = False
            objStickyNote.Tag = "STICKY" & Trim(CStr(CRObjectKeyIndex))
            ' The alias is the key that StickyNoteClosedEvent uses to find and remove this note,
            ' so it has to be unique within m_StickyNoteArray.
            objStickyNote.Alias = "STICKY" & Trim(CStr(CRObjectKeyIndex))

            objStickyNote.AddToParent(Me.m_Container)

            ' The handler keeps the container and the note collection in step when the user closes
            ' a note.
            AddHandler objStickyNote.StickyNoteClosed, AddressOf Me.StickyNoteClosedEvent

            'now add this note to the sticky note array
            m_StickyNoteArray.Add(objStickyNote)

        End If
        m_DocChanged = True

    End Sub

    ''' <summary>
    ''' Takes a closed note out of the container's controls and then out of the collection, using
    ''' the alias the note reports. Once removed, the next SyncronizeSerializedMembers no longer
    ''' writes its definition.
    ''' </summary>
    Private Sub StickyNoteClosedEvent(ByVal sAlias As String)
        Dim objSticky As StickyNotes.Controls.StickyNote
        objSticky = m_StickyNoteArray.ItemData(sAlias)
        m_Container.Controls.Remove(objSticky)
        m_StickyNoteArray.Remove(sAlias)
    End Sub

End Class
End Namespace
