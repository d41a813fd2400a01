' Binds the document's icons, connections and sticky notes to the host control, connection object,
' property form, wait time and image lists that the caller supplies. The host references are saved
' in the document's fields first. Each icon in CRObjectArray is then matched by its concrete type
' and given the document, container, connection, wait time and image lists. It is placed with
' AddToParent using its own Tag, and its events are routed to the document's handlers before
' ValidateForUpgrades runs on it. Each connection in ConnectionArray then receives a Graphics made
' from the container, and sticky notes that the container does not host yet are added to it. A
' failure while wiring icons or connections stops the rest of the work and shows a message box, a
' sticky-note failure is ignored, and the container is invalidated at the end so it repaints.
Imports CRStickyNotes
Imports CRObjects
Imports CommonGUI
Imports ConnectionManagement
Imports CRFusion
Imports QueriesHaveRDB
Imports CRCwsHash
Imports EncryptFunc
Imports syvizaFusion
Imports System.Web.UI.WebControls
Imports CROBHash

Namespace AldaZo
Partial Public Class XDocument
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' The method only walks CRObjectArray, ConnectionArray and m_StickyNoteArray, so they must be
    ''' filled before it is called. When all three are empty, only the fields are set and the
    ''' container is invalidated. pContainer must not be Nothing, because the Finally calls
    ''' Invalidate on it; a Nothing container makes that call throw to the caller even when nothing
    ''' else failed. The ByRef parameters are only read here and never reassigned, so the caller's
    ''' variables keep their values.
    ''' </summary>
    Public Sub SetExternalMembers(ByRef pContainer As UserControl, ByRef Properties As Form, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
        ' These fields are set before any icon is touched because the loop below passes
        ' m_Container and m_PtrConn to every icon. Each icon therefore receives the values from
        ' this call rather than whatever the document held before. The two image lists are not
        ' stored on the document; they are only forwarded to each icon's SetExternalMembers.
        Me.m_Container = pContainer     'set the container to this document
        Me.m_PtrConn = ptrConn          'set the pointer to this objects connection
        Me.m_Properties = Properties    'set the property form this objects properties
        Me.m_ServerWaitTime = WaitTime  'set the server wait time

        ' This outer Try has only a Finally, so the repaint request at the end runs on every exit
        ' path: after full success, or after the inner Catch has shown its message.
        Try
            ' The inner Try covers the icon loop, the connection loop and the sticky-note block.
            ' An exception from any icon ends all wiring at that point. Later icons then get no
            ' host references or handlers, the connections are not given a Graphics, and no sticky
            ' notes are added.
            Try
                'set the external members of the cr objects
                For Each ob As CRObjectIcon In Me.CRObjectArray
                    ' Select Case True evaluates each TypeOf test from the top and runs only the
                    ' first branch whose test is True. If one listed icon type inherits from
                    ' another listed type, the derived type's branch has to stay above the base
                    ' type's branch, or it receives the base's wiring. An icon whose type matches
                    ' no branch gets no host references, no AddToParent and no handlers, but it
                    ' still reaches ValidateForUpgrades after End Select.
                    Select Case True
                        ' Every branch follows the same order. SetExternalMembers comes first,
                        ' then AddToParent with the icon's own Tag, then CRObjectDeleted,
                        ' CRObjectMouseDown and RepaintObjects are routed to this document. A new
                        ' icon type needs its own branch in that same order, plus any extra event
                        ' the type raises.
                        Case TypeOf (ob) Is HashCRObjectIcon
                            ' The document passes itself, the container and connection stored
                            ' above, the ServerWaitTime property and both image lists. The same
                            ' six arguments go to every branch of this Select.
                            CType(ob, HashCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            ' The argument to AddToParent is the icon's own Tag, whose value is
                            ' set elsewhere. Every branch makes this call only after
                            ' SetExternalMembers, so the icon already holds its host references
                            ' when it is placed.
                            CType(ob, HashCRObjectIcon).AddToParent(CType(ob, HashCRObjectIcon).Tag)
                            ' CRObjectDeletedEvent, CRObjectMouseDown and FireRepaintObjectsEvent
                            ' are the three document handlers that every branch subscribes.
                            ' AddHandler does not check for an existing subscription, so each run
                            ' of this method over the same icon attaches these handlers once more.
                            AddHandler CType(ob, HashCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, HashCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, HashCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' MemoryTableCRObjectIcon gets the same three shared handlers as
                        ' HashCRObjectIcon and no conversion handler.
                        Case TypeOf (ob) Is MemoryTableCRObjectIcon
                            CType(ob, MemoryTableCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, MemoryTableCRObjectIcon).AddToParent(CType(ob, MemoryTableCRObjectIcon).Tag)
                            AddHandler CType(ob, MemoryTableCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, MemoryTableCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, MemoryTableCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' ODBCCRObjectIcon is the first branch that also subscribes
                        ' CRObjectConvertTo. Its AddressOf omits Me but names the same
                        ' ConvertObjectTo method that the later branches use.
                        Case TypeOf (ob) Is ODBCCRObjectIcon
                            CType(ob, ODBCCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, ODBCCRObjectIcon).AddToParent(CType(ob, ODBCCRObjectIcon).Tag)
                            AddHandler CType(ob, ODBCCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, ODBCCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, ODBCCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            ' CRObjectConvertTo is routed to ConvertObjectTo in 25 branches. These
                            ' are ODBC, PROV, ODPNET, MSSQL, MSSQLBULK, MySQL, PGDB, PGCP, BSDB,
                            ' DB2, DB2SP, DB2Bulk, SAPBAPI, SAPBW, SAPQUERY, SAPTBL, NZBULK,
                            ' NZBULKSA, NZSP, TDDN, TDFL, TDML, TDFLSA, TDMLSA and TDSP. No other
                            ' branch makes this subscription.
                            AddHandler CType(ob, ODBCCRObjectIcon).CRObjectConvertTo, AddressOf ConvertObjectTo
                        ' OLEDBCRObjectIcon gets only the three shared handlers, as do the Hash
                        ' and MemoryTable types above. No CRObjectConvertTo subscription is made
                        ' for it here.
                        Case TypeOf (ob) Is OLEDBCRObjectIcon
                            CType(ob, OLEDBCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, OLEDBCRObjectIcon).AddToParent(CType(ob, OLEDBCRObjectIcon).Tag)
                            AddHandler CType(ob, OLEDBCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, OLEDBCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, OLEDBCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' ExcelCRObjectIcon is wired like OLEDBCRObjectIcon, with only the three
                        ' shared handlers.
                        Case TypeOf (ob) Is ExcelCRObjectIcon
                            CType(ob, ExcelCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, ExcelCRObjectIcon).AddToParent(CType(ob, ExcelCRObjectIcon).Tag)
                            AddHandler CType(ob, ExcelCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, ExcelCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, ExcelCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' AccessCRObjectIcon also stops at the three shared handlers, with no
                        ' conversion routing.
                        Case TypeOf (ob) Is AccessCRObjectIcon
                            CType(ob, AccessCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, AccessCRObjectIcon).AddToParent(CType(ob, AccessCRObjectIcon).Tag)
                            AddHandler CType(ob, AccessCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, AccessCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, AccessCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' PROVCRObjectIcon returns to the four-handler pattern and adds
                        ' CRObjectConvertTo through Me.ConvertObjectTo after the repaint handler.
                        Case TypeOf (ob) Is PROVCRObjectIcon
                            CType(ob, PROVCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, PROVCRObjectIcon).AddToParent(CType(ob, PROVCRObjectIcon).Tag)
                            AddHandler CType(ob, PROVCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, PROVCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, PROVCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, PROVCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' ODPNETCRObjectIcon has the same four handlers as PROVCRObjectIcon.
                        Case TypeOf (ob) Is ODPNETCRObjectIcon
                            CType(ob, ODPNETCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, ODPNETCRObjectIcon).AddToParent(CType(ob, ODPNETCRObjectIcon).Tag)
                            AddHandler CType(ob, ODPNETCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, ODPNETCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, ODPNETCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, ODPNETCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' DBSwitchCRObjectIcon and the DBSwitcherCRObjectIcon branch below are
                        ' separate branches with identical wiring, and both stop at the three
                        ' shared handlers.
                        Case TypeOf (ob) Is DBSwitchCRObjectIcon
                            CType(ob, DBSwitchCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, DBSwitchCRObjectIcon).AddToParent(CType(ob, DBSwitchCRObjectIcon).Tag)
                            AddHandler CType(ob, DBSwitchCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, DBSwitchCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, DBSwitchCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' This branch is reached only when the DBSwitchCRObjectIcon test above was
                        ' False for this icon.
                        Case TypeOf (ob) Is DBSwitcherCRObjectIcon
                            CType(ob, DBSwitcherCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, DBSwitcherCRObjectIcon).AddToParent(CType(ob, DBSwitcherCRObjectIcon).Tag)
                            AddHandler CType(ob, DBSwitcherCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, DBSwitcherCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, DBSwitcherCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' MSSQLCRObjectIcon gets the three shared handlers plus the conversion
                        ' handler.
                        Case TypeOf (ob) Is MSSQLCRObjectIcon
                            CType(ob, MSSQLCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, MSSQLCRObjectIcon).AddToParent(CType(ob, MSSQLCRObjectIcon).Tag)
                            AddHandler CType(ob, MSSQLCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, MSSQLCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, MSSQLCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, MSSQLCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' This branch is reached only when the MSSQLCRObjectIcon test above was
                        ' False, and its wiring is the same four handlers.
                        Case TypeOf (ob) Is MSSQLBULKCRObjectIcon
                            CType(ob, MSSQLBULKCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, MSSQLBULKCRObjectIcon).AddToParent(CType(ob, MSSQLBULKCRObjectIcon).Tag)
                            AddHandler CType(ob, MSSQLBULKCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, MSSQLBULKCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, MSSQLBULKCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, MSSQLBULKCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' MySQLCRObjectIcon gets the four-handler wiring, including
                        ' CRObjectConvertTo.
                        Case TypeOf (ob) Is MySQLCRObjectIcon
                            CType(ob, MySQLCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, MySQLCRObjectIcon).AddToParent(CType(ob, MySQLCRObjectIcon).Tag)
                            AddHandler CType(ob, MySQLCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, MySQLCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, MySQLCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, MySQLCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' PGDBCRObjectIcon and the PGCPCRObjectIcon branch below both get the four
                        ' handlers, each tested on its own type.
                        Case TypeOf (ob) Is PGDBCRObjectIcon
                            CType(ob, PGDBCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, PGDBCRObjectIcon).AddToParent(CType(ob, PGDBCRObjectIcon).Tag)
                            AddHandler CType(ob, PGDBCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, PGDBCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, PGDBCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, PGDBCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        Case TypeOf (ob) Is PGCPCRObjectIcon
                            CType(ob, PGCPCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, PGCPCRObjectIcon).AddToParent(CType(ob, PGCPCRObjectIcon).Tag)
                            AddHandler CType(ob, PGCPCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, PGCPCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, PGCPCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, PGCPCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' BSDBCRObjectIcon gets the four handlers like the database branches
                        ' above.
                        Case TypeOf (ob) Is BSDBCRObjectIcon
                            CType(ob, BSDBCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BSDBCRObjectIcon).AddToParent(CType(ob, BSDBCRObjectIcon).Tag)
                            AddHandler CType(ob, BSDBCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BSDBCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BSDBCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, BSDBCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' DB2CRObjectIcon, DB2SPCRObjectIcon and DB2BulkCRObjectIcon are tested in
                        ' that order, and all three subscribe CRObjectConvertTo.
                        Case TypeOf (ob) Is DB2CRObjectIcon
                            CType(ob, DB2CRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, DB2CRObjectIcon).AddToParent(CType(ob, DB2CRObjectIcon).Tag)
                            AddHandler CType(ob, DB2CRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, DB2CRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, DB2CRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, DB2CRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        Case TypeOf (ob) Is DB2SPCRObjectIcon
                            CType(ob, DB2SPCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, DB2SPCRObjectIcon).AddToParent(CType(ob, DB2SPCRObjectIcon).Tag)
                            AddHandler CType(ob, DB2SPCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, DB2SPCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, DB2SPCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, DB2SPCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' DB2BulkCRObjectIcon ends the DB2 group; a DB2 icon that matches none of
                        ' these three tests falls through to later branches.
                        Case TypeOf (ob) Is DB2BulkCRObjectIcon
                            CType(ob, DB2BulkCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, DB2BulkCRObjectIcon).AddToParent(CType(ob, DB2BulkCRObjectIcon).Tag)
                            AddHandler CType(ob, DB2BulkCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, DB2BulkCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, DB2BulkCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, DB2BulkCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' The four SAP branches (SAPBAPI, SAPBW, SAPQUERY, SAPTBL) all add the
                        ' conversion handler after the three shared ones.
                        Case TypeOf (ob) Is SAPBAPICRObjectIcon
                            CType(ob, SAPBAPICRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, SAPBAPICRObjectIcon).AddToParent(CType(ob, SAPBAPICRObjectIcon).Tag)
                            AddHandler CType(ob, SAPBAPICRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, SAPBAPICRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, SAPBAPICRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, SAPBAPICRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        Case TypeOf (ob) Is SAPBWCRObjectIcon
                            CType(ob, SAPBWCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, SAPBWCRObjectIcon).AddToParent(CType(ob, SAPBWCRObjectIcon).Tag)
                            AddHandler CType(ob, SAPBWCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, SAPBWCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, SAPBWCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, SAPBWCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        Case TypeOf (ob) Is SAPQUERYCRObjectIcon
                            CType(ob, SAPQUERYCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, SAPQUERYCRObjectIcon).AddToParent(CType(ob, SAPQUERYCRObjectIcon).Tag)
                            AddHandler CType(ob, SAPQUERYCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, SAPQUERYCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, SAPQUERYCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, SAPQUERYCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' SAPTBLCRObjectIcon is the last SAP branch and has the same four
                        ' subscriptions.
                        Case TypeOf (ob) Is SAPTBLCRObjectIcon
                            CType(ob, SAPTBLCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, SAPTBLCRObjectIcon).AddToParent(CType(ob, SAPTBLCRObjectIcon).Tag)
                            AddHandler CType(ob, SAPTBLCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, SAPTBLCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, SAPTBLCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, SAPTBLCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' The NZBULK, NZBULKSA and NZSP branches follow, each with the
                        ' four-handler wiring.
                        Case TypeOf (ob) Is NZBULKCRObjectIcon
                            CType(ob, NZBULKCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, NZBULKCRObjectIcon).AddToParent(CType(ob, NZBULKCRObjectIcon).Tag)
                            AddHandler CType(ob, NZBULKCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, NZBULKCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, NZBULKCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, NZBULKCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' NZBULKSACRObjectIcon is tested only after the NZBULKCRObjectIcon test
                        ' above was False.
                        Case TypeOf (ob) Is NZBULKSACRObjectIcon
                            CType(ob, NZBULKSACRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, NZBULKSACRObjectIcon).AddToParent(CType(ob, NZBULKSACRObjectIcon).Tag)
                            AddHandler CType(ob, NZBULKSACRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, NZBULKSACRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, NZBULKSACRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, NZBULKSACRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        Case TypeOf (ob) Is NZSPCRObjectIcon
                            CType(ob, NZSPCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, NZSPCRObjectIcon).AddToParent(CType(ob, NZSPCRObjectIcon).Tag)
                            AddHandler CType(ob, NZSPCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, NZSPCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, NZSPCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, NZSPCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' The six TD branches (TDDN, TDFL, TDML, TDFLSA, TDMLSA, TDSP) all route
                        ' CRObjectConvertTo as well.
                        Case TypeOf (ob) Is TDDNCRObjectIcon
                            CType(ob, TDDNCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, TDDNCRObjectIcon).AddToParent(CType(ob, TDDNCRObjectIcon).Tag)
                            AddHandler CType(ob, TDDNCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, TDDNCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, TDDNCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, TDDNCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        Case TypeOf (ob) Is TDFLCRObjectIcon
                            CType(ob, TDFLCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, TDFLCRObjectIcon).AddToParent(CType(ob, TDFLCRObjectIcon).Tag)
                            AddHandler CType(ob, TDFLCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, TDFLCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, TDFLCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, TDFLCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        Case TypeOf (ob) Is TDMLCRObjectIcon
                            CType(ob, TDMLCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, TDMLCRObjectIcon).AddToParent(CType(ob, TDMLCRObjectIcon).Tag)
                            AddHandler CType(ob, TDMLCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, TDMLCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, TDMLCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, TDMLCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' TDFLSACRObjectIcon is tested after TDFLCRObjectIcon, so it reaches this
                        ' branch only if that earlier test was False.
                        Case TypeOf (ob) Is TDFLSACRObjectIcon
                            CType(ob, TDFLSACRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, TDFLSACRObjectIcon).AddToParent(CType(ob, TDFLSACRObjectIcon).Tag)
                            AddHandler CType(ob, TDFLSACRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, TDFLSACRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, TDFLSACRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, TDFLSACRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        Case TypeOf (ob) Is TDMLSACRObjectIcon
                            CType(ob, TDMLSACRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, TDMLSACRObjectIcon).AddToParent(CType(ob, TDMLSACRObjectIcon).Tag)
                            AddHandler CType(ob, TDMLSACRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, TDMLSACRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, TDMLSACRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, TDMLSACRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' TDSPCRObjectIcon is the last branch that subscribes the conversion
                        ' event.
                        Case TypeOf (ob) Is TDSPCRObjectIcon
                            CType(ob, TDSPCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, TDSPCRObjectIcon).AddToParent(CType(ob, TDSPCRObjectIcon).Tag)
                            AddHandler CType(ob, TDSPCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, TDSPCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, TDSPCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, TDSPCRObjectIcon).CRObjectConvertTo, AddressOf Me.ConvertObjectTo
                        ' TextCRObjectIcon starts a run of branches that use only the three shared
                        ' handlers: Text, EDI, Join, Comment, Exec, RunSQL, WRL and Mail.
                        Case TypeOf (ob) Is TextCRObjectIcon
                            CType(ob, TextCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, TextCRObjectIcon).AddToParent(CType(ob, TextCRObjectIcon).Tag)
                            AddHandler CType(ob, TextCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, TextCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, TextCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        Case TypeOf (ob) Is EDICRObjectIcon
                            CType(ob, EDICRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, EDICRObjectIcon).AddToParent(CType(ob, EDICRObjectIcon).Tag)
                            AddHandler CType(ob, EDICRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, EDICRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, EDICRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' JoinCRObjectIcon is placed and wired exactly like the other
                        ' three-handler types, with nothing extra.
                        Case TypeOf (ob) Is JoinCRObjectIcon
                            CType(ob, JoinCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, JoinCRObjectIcon).AddToParent(CType(ob, JoinCRObjectIcon).Tag)
                            AddHandler CType(ob, JoinCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, JoinCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, JoinCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' CommentCRObjectIcon receives the connection and wait time as well,
                        ' because every branch passes the same arguments.
                        Case TypeOf (ob) Is CommentCRObjectIcon
                            CType(ob, CommentCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, CommentCRObjectIcon).AddToParent(CType(ob, CommentCRObjectIcon).Tag)
                            AddHandler CType(ob, CommentCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, CommentCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, CommentCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        Case TypeOf (ob) Is ExecCRObjectIcon
                            CType(ob, ExecCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, ExecCRObjectIcon).AddToParent(CType(ob, ExecCRObjectIcon).Tag)
                            AddHandler CType(ob, ExecCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, ExecCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, ExecCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' RunSQLCRObjectIcon has no conversion handler here, unlike the
                        ' database-type branches above.
                        Case TypeOf (ob) Is RunSQLCRObjectIcon
                            CType(ob, RunSQLCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, RunSQLCRObjectIcon).AddToParent(CType(ob, RunSQLCRObjectIcon).Tag)
                            AddHandler CType(ob, RunSQLCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, RunSQLCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, RunSQLCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        Case TypeOf (ob) Is WRLCRObjectIcon
                            CType(ob, WRLCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, WRLCRObjectIcon).AddToParent(CType(ob, WRLCRObjectIcon).Tag)
                            AddHandler CType(ob, WRLCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, WRLCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, WRLCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' MailCRObjectIcon closes the run of three-handler types before the Batch
                        ' branch.
                        Case TypeOf (ob) Is MailCRObjectIcon
                            CType(ob, MailCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, MailCRObjectIcon).AddToParent(CType(ob, MailCRObjectIcon).Tag)
                            AddHandler CType(ob, MailCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, MailCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, MailCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' BatchCRObjectIcon is the first of five branches that subscribe
                        ' CodeStoreClick to CodeStore_Click. The five are Batch, BATCHIf,
                        ' BATCHElseIf, BATCHElse and BATCHLoopLogic.
                        Case TypeOf (ob) Is BatchCRObjectIcon
                            CType(ob, BatchCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BatchCRObjectIcon).AddToParent(CType(ob, BatchCRObjectIcon).Tag)
                            AddHandler CType(ob, BatchCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BatchCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            ' Here CodeStoreClick is added before RepaintObjects, while the BATCH
                            ' branches below add it after. Each AddHandler targets a different
                            ' event, so this order does not change which handler runs for which
                            ' event.
                            AddHandler CType(ob, BatchCRObjectIcon).CodeStoreClick, AddressOf Me.CodeStore_Click
                            AddHandler CType(ob, BatchCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' ORCLCRObjectIcon gets only the three shared handlers and no
                        ' CRObjectConvertTo routing.
                        Case TypeOf (ob) Is ORCLCRObjectIcon
                            CType(ob, ORCLCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, ORCLCRObjectIcon).AddToParent(CType(ob, ORCLCRObjectIcon).Tag)
                            AddHandler CType(ob, ORCLCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, ORCLCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, ORCLCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' FTP, MapDrive, DataBeacon, FastCopy, Param and PerfBook icons all follow
                        ' here, each with the three shared handlers only.
                        Case TypeOf (ob) Is FTPCRObjectIcon
                            CType(ob, FTPCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, FTPCRObjectIcon).AddToParent(CType(ob, FTPCRObjectIcon).Tag)
                            AddHandler CType(ob, FTPCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, FTPCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, FTPCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        Case TypeOf (ob) Is MapDriveCRObjectIcon
                            CType(ob, MapDriveCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, MapDriveCRObjectIcon).AddToParent(CType(ob, MapDriveCRObjectIcon).Tag)
                            AddHandler CType(ob, MapDriveCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, MapDriveCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, MapDriveCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' DataBeaconCRObjectIcon has the same three subscriptions as its
                        ' neighbours.
                        Case TypeOf (ob) Is DataBeaconCRObjectIcon
                            CType(ob, DataBeaconCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, DataBeaconCRObjectIcon).AddToParent(CType(ob, DataBeaconCRObjectIcon).Tag)
                            AddHandler CType(ob, DataBeaconCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, DataBeaconCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, DataBeaconCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        Case TypeOf (ob) Is FastCopyCRObjectIcon
                            CType(ob, FastCopyCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, FastCopyCRObjectIcon).AddToParent(CType(ob, FastCopyCRObjectIcon).Tag)
                            AddHandler CType(ob, FastCopyCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, FastCopyCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, FastCopyCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' ParamCRObjectIcon gets the standard host references and the three shared
                        ' handlers.
                        Case TypeOf (ob) Is ParamCRObjectIcon
                            CType(ob, ParamCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, ParamCRObjectIcon).AddToParent(CType(ob, ParamCRObjectIcon).Tag)
                            AddHandler CType(ob, ParamCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, ParamCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, ParamCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        Case TypeOf (ob) Is PerfBookCRObjectIcon
                            CType(ob, PerfBookCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, PerfBookCRObjectIcon).AddToParent(CType(ob, PerfBookCRObjectIcon).Tag)
                            AddHandler CType(ob, PerfBookCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, PerfBookCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, PerfBookCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' BATCHJobCRObjectIcon is the only branch that subscribes OpenDesign,
                        ' which it routes to FireOpenDesign.
                        Case TypeOf (ob) Is BATCHJobCRObjectIcon
                            CType(ob, BATCHJobCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BATCHJobCRObjectIcon).AddToParent(CType(ob, BATCHJobCRObjectIcon).Tag)
                            AddHandler CType(ob, BATCHJobCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BATCHJobCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BATCHJobCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            ' OpenDesign is added last for this type, after the three shared
                            ' handlers.
                            AddHandler CType(ob, BATCHJobCRObjectIcon).OpenDesign, AddressOf Me.FireOpenDesign
                        ' BATCHStopCRObjectIcon gets only the three shared handlers.
                        Case TypeOf (ob) Is BATCHStopCRObjectIcon
                            CType(ob, BATCHStopCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BATCHStopCRObjectIcon).AddToParent(CType(ob, BATCHStopCRObjectIcon).Tag)
                            AddHandler CType(ob, BATCHStopCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BATCHStopCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BATCHStopCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' BATCHIfCRObjectIcon, BATCHElseIfCRObjectIcon and BATCHElseCRObjectIcon
                        ' each add CodeStoreClick after RepaintObjects.
                        Case TypeOf (ob) Is BATCHIfCRObjectIcon
                            CType(ob, BATCHIfCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BATCHIfCRObjectIcon).AddToParent(CType(ob, BATCHIfCRObjectIcon).Tag)
                            AddHandler CType(ob, BATCHIfCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BATCHIfCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BATCHIfCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, BATCHIfCRObjectIcon).CodeStoreClick, AddressOf Me.CodeStore_Click
                        Case TypeOf (ob) Is BATCHElseIfCRObjectIcon
                            CType(ob, BATCHElseIfCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BATCHElseIfCRObjectIcon).AddToParent(CType(ob, BATCHElseIfCRObjectIcon).Tag)
                            AddHandler CType(ob, BATCHElseIfCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BATCHElseIfCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BATCHElseIfCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, BATCHElseIfCRObjectIcon).CodeStoreClick, AddressOf Me.CodeStore_Click
                        Case TypeOf (ob) Is BATCHElseCRObjectIcon
                            CType(ob, BATCHElseCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BATCHElseCRObjectIcon).AddToParent(CType(ob, BATCHElseCRObjectIcon).Tag)
                            AddHandler CType(ob, BATCHElseCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BATCHElseCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BATCHElseCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, BATCHElseCRObjectIcon).CodeStoreClick, AddressOf Me.CodeStore_Click
                        ' BATCHEndIfCRObjectIcon does not subscribe CodeStoreClick, unlike the If,
                        ' ElseIf and Else branches just above.
                        Case TypeOf (ob) Is BATCHEndIfCRObjectIcon
                            CType(ob, BATCHEndIfCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BATCHEndIfCRObjectIcon).AddToParent(CType(ob, BATCHEndIfCRObjectIcon).Tag)
                            AddHandler CType(ob, BATCHEndIfCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BATCHEndIfCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BATCHEndIfCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' BATCHFolderWatchCRObjectIcon gets the three shared handlers only.
                        Case TypeOf (ob) Is BATCHFolderWatchCRObjectIcon
                            CType(ob, BATCHFolderWatchCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BATCHFolderWatchCRObjectIcon).AddToParent(CType(ob, BATCHFolderWatchCRObjectIcon).Tag)
                            AddHandler CType(ob, BATCHFolderWatchCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BATCHFolderWatchCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BATCHFolderWatchCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' BATCHLoopLogicCRObjectIcon is the last branch that routes CodeStoreClick
                        ' to CodeStore_Click.
                        Case TypeOf (ob) Is BATCHLoopLogicCRObjectIcon
                            CType(ob, BATCHLoopLogicCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BATCHLoopLogicCRObjectIcon).AddToParent(CType(ob, BATCHLoopLogicCRObjectIcon).Tag)
                            AddHandler CType(ob, BATCHLoopLogicCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BATCHLoopLogicCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BATCHLoopLogicCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                            AddHandler CType(ob, BATCHLoopLogicCRObjectIcon).CodeStoreClick, AddressOf Me.CodeStore_Click
                        ' BATCHWaitForJobsCRObjectIcon and the BATCHStatusReportCRObjectIcon
                        ' branch below both stop at the three shared handlers.
                        Case TypeOf (ob) Is BATCHWaitForJobsCRObjectIcon
                            CType(ob, BATCHWaitForJobsCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BATCHWaitForJobsCRObjectIcon).AddToParent(CType(ob, BATCHWaitForJobsCRObjectIcon).Tag)
                            AddHandler CType(ob, BATCHWaitForJobsCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BATCHWaitForJobsCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BATCHWaitForJobsCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        Case TypeOf (ob) Is BATCHStatusReportCRObjectIcon
                            CType(ob, BATCHStatusReportCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, BATCHStatusReportCRObjectIcon).AddToParent(CType(ob, BATCHStatusReportCRObjectIcon).Tag)
                            AddHandler CType(ob, BATCHStatusReportCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, BATCHStatusReportCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, BATCHStatusReportCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                        ' GenericCRObjectIcon is tested last, so a listed type that derives from
                        ' it still takes its own earlier branch. Only an icon matching no earlier
                        ' test reaches this branch.
                        Case TypeOf (ob) Is GenericCRObjectIcon
                            CType(ob, GenericCRObjectIcon).SetExternalMembers(Me, m_Container, Me.m_PtrConn, Me.ServerWaitTime, LargeImageList, SmallImageList)
                            CType(ob, GenericCRObjectIcon).AddToParent(CType(ob, GenericCRObjectIcon).Tag)
                            AddHandler CType(ob, GenericCRObjectIcon).CRObjectDeleted, AddressOf Me.CRObjectDeletedEvent
                            AddHandler CType(ob, GenericCRObjectIcon).CRObjectMouseDown, AddressOf Me.CRObjectMouseDown
                            AddHandler CType(ob, GenericCRObjectIcon).RepaintObjects, AddressOf Me.FireRepaintObjectsEvent
                    End Select
                    ' ValidateForUpgrades runs on every icon in the array, whether or not a branch
                    ' matched, after that branch has finished. For a matched icon, it therefore
                    ' sees host references and handlers already in place. An exception here, as
                    ' from any branch, stops the loop and goes to the Catch below.
                    ob.ValidateForUpgrades()
                Next

                'set the external connection members
                For Each Conn As Connections In Me.ConnectionArray
                    ' A new Graphics is created from the container for each connection, so three
                    ' connections mean three CreateGraphics calls and three separate objects. This
                    ' loop starts only after every icon has been processed without an exception.
                    Conn.SetExternalMembers(m_Container.CreateGraphics)
                Next

                ' The sticky-note block has its own Try whose Catch discards the exception. A
                ' failure here is never shown to the user, and the notes after the failing one are
                ' skipped; the Finally still invalidates the container.
                Try
                    'check the sticky notes
                    For Each SN As StickyNotes.Controls.StickyNote In Me.m_StickyNoteArray
                        ' bFound is reset for each note, so one note's match does not carry over
                        ' into the next.
                        Dim bFound As Boolean = False
                        ' Every control the container currently hosts is scanned for each note, so
                        ' the work grows as the number of notes times the number of controls.
                        For Each ctl As Control In Me.m_Container.Controls
                            ' Only StickyNote controls are cast, so other controls on the
                            ' container are skipped without a cast failure.
                            If (TypeOf (ctl) Is StickyNotes.Controls.StickyNote) Then
                                ' Is compares references, so only the very same note instance
                                ' counts as found. A different note object with equal contents
                                ' would still be added.
                                If CType(ctl, StickyNotes.Controls.StickyNote) Is SN Then
                                    bFound = True
                                    ' Exit For leaves only the inner scan of controls; the outer
                                    ' loop goes on to the next note.
                                    Exit For
                                End If
                            End If
                        Next
                        ' Only missing notes are added, which keeps a note from being parented
                        ' twice. Example: m_StickyNoteArray holds A, B and C and the container
                        ' already hosts A and C, so only B.AddToParent(m_Container) is called.
                        If Not bFound Then SN.AddToParent(m_Container)
                    Next
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Only one level of InnerException is shown; any exception nested deeper than that
                ' is not read.
                If ex.InnerException Is Nothing Then
                    MsgBox(ex.Message)
                Else
                    ' Example: a failure with the message "Load failed" wrapping one with "Bad
                    ' value" shows "Load failed", a line break, then "Bad value". MsgBox blocks
                    ' until the user closes it, and only then does the Finally run.
                    MsgBox(ex.Message + vbCrLf + ex.InnerException.Message)
                End If
            End Try
        Finally
            ' Invalidate marks the whole container for repaint after success or after the message
            ' box closes. The painting itself happens later on the UI message loop, not inside
            ' this call.
            m_Container.Invalidate()
        End Try
    End Sub

End Class
End Namespace
