' Gives the job designer document helpers to copy an icon's connections, to size and capture the
' job canvas as a JPEG stream, and to add missing AS400 job parameters on the server. It also
' holds the typed, serializable collections that keep the document's icons, connections and sticky
' notes. DuplicateConnections records a ConnectorAdditions entry for each affected connection
' before creating any, then copies join structures and IO types onto the new links.
' GetScreenShotAsMemoryStream relies on GetJobRect for the area it captures. The parameter routine
' makes up to two modal round trips through CRSendAndWaitForm: one to fetch the collection, and a
' second to save it only when something was added. The collections look items up by Tag,
' ConnectionKey or Alias and clone themselves through binary serialization.
#Region " Imports "
Imports System.Windows.Forms
Imports System.Math
Imports System.Drawing
Imports System.Data.SqlClient
Imports system.xml.serialization

Imports LanraTor.LanraTor
Imports CRFs.CRStructure
Imports CRWizard.CRWizard
Imports CREvaluator.CREvaluator
Imports CRJoin.CRJoin
Imports RSIDataControls.RSIDataControls
Imports QueryDesignObjects.QueryDesignObjects
Imports PelreTo.PririRia
Imports System.IO
#End Region

Namespace AldaZo
#Region " XDocument Class "

Partial Public Class XDocument
#Region " Delegates "
    Public Delegate Sub RefreshPropertiesEventHandler(ByVal obj As Object, ByVal ShowIfDown As Boolean, ByVal Name As String)
    Public Delegate Sub RepaintObjectsEventHandler()
    Public Delegate Sub ConnectorAttachedEventHandler()
    Public Delegate Sub CodeStoreClickedEventHandler()
    Public Delegate Sub OpenDesignEventEventHandler(ByVal sender As BATCHJobCRObjectIcon)
    Public Delegate Sub InvalidateEventHandler()
#End Region

#Region " Public Enumerations "

    Public Enum IconSize
        LargeIcons
        SmallIcons
    End Enum

    Public Enum JobTypes
        ETLJob
        BatchProcess
    End Enum

#End Region

#Region " Add JalnoLia AS400 Parameters "
    ''' <summary>
    ''' Fetches the job's parameter collection from the server and adds AS400IP, AS400SERVER and
    ''' AS400LOCATION with fixed defaults when they are absent. It sends the collection back only if
    ''' at least one was added. Nothing is requested until the job has a saved design name and file
    ''' name and its AppDomain matches one of CurrentAppDomains. Exceptions are shown in message
    ''' boxes rather than thrown, and an unmatched AppDomain exits with no message.
    ''' </summary>
    Private Sub AddJalnoLiaAS400Parameters()
        Dim CRSender As CRSendAndWaitForm
        Dim CurrentAppDomain As CRApplicationDomain
        Dim CurrentAppDomains() As CRApplicationDomain
        Dim Command As CRProcessCommand
        Dim Index As Integer
        Dim JobWorld As CRJobWorld
        Dim Params As CRParametersCollection = Nothing
        Dim SendIt As Boolean = False
        Dim ParamFileName As String = Nothing

        Dim doc As XDocument = Nothing
        Try
            doc = Me

            Dim Name As String = doc.Filename

            ' Any of these three conditions means there is no saved job to derive a parameter file
            ' name from, so the user gets the same prompt.
            If doc.DesignName = "Untitled" Then
                MsgBox("Please save your job first before applying parameters", MsgBoxStyle.Information, "Warning")
            ElseIf doc.DesignName.Trim = "" Then
                MsgBox("Please save your job first before applying parameters", MsgBoxStyle.Information, "Warning")
            ElseIf Name.Trim = "" Then
                MsgBox("Please save your job first before applying parameters", MsgBoxStyle.Information, "Warning")
            Else
                CurrentAppDomains = doc.CurrentAppDomains
                CurrentAppDomain = Nothing
                'see if we can find the current app domain from the collection of app domains
                For Index = 0 To CurrentAppDomains.Length - 1
                    ' Compares the domain names case-insensitively and takes the first match; an
                    ' empty CurrentAppDomains leaves CurrentAppDomain as Nothing.
                    If CurrentAppDomains(Index).m_ApplicationDomainName.ToUpper = doc.AppDomain.ToUpper Then
                        CurrentAppDomain = CurrentAppDomains(Index)
                        Exit For
                    End If
                Next
                'do we have this application domain?
                If Not CurrentAppDomain Is Nothing Then
                    ' CRJobWorld combines the job file name with the domain's name and path to
                    ' give ParameterFileName, which both the fetch and save requests carry.
                    JobWorld = New CRJobWorld(Name, CurrentAppDomain.m_ApplicationDomainName, CurrentAppDomain.m_FilePath)
                    ParamFileName = JobWorld.ParameterFileName
                End If
            End If

            ' ParamFileName is still Nothing on every path where the job was unsaved or the domain
            ' was not found, so this one exit covers all of those cases.
            If ParamFileName Is Nothing Then Exit Sub

            Try
                'OK, we got the app domain and name
                CRSender = New CRSendAndWaitForm(ConnectionPointer, ServerWaitTime)
                Dim msg As New CRSimpleMessage(ParamFileName)
                Command = New CRProcessCommand("ADMIN_REQUESTJOBPARAMETERS", CRProcessCommand.CRCommandState.REQUEST)
                Command.ObjectToProcess = msg
                CRSender.SendObject = Command
                CRSender.SendOnShowDialog = True
                CRSender.ExpectedReturnCommand = "PROCESSJOBPARAMETERS"
                CRSender.ShowDialog()
                ' Params is set only when a reply arrived in time and wraps a
                ' CRParametersCollection; any other reply leaves it Nothing, so nothing is added
                ' or saved.
                If CRSender.TimedOutFlag = False AndAlso CRSender.ReturnObject IsNot Nothing AndAlso TypeOf CRSender.ReturnObject Is CRProcessCommand Then
                    If TypeOf DirectCast(CRSender.ReturnObject, CRProcessCommand).ObjectToProcess Is CRParametersCollection Then
                        Params = DirectCast(DirectCast(CRSender.ReturnObject, CRProcessCommand).ObjectToProcess, CRParametersCollection)
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            Finally
                ' The form is reset, unhooked and disposed whether or not the request failed, so
                ' the save request below builds a fresh one.
                If CRSender IsNot Nothing Then
                    CRSender.Reset(ConnectionPointer, ServerWaitTime)
                    CRSender.UnHookEvents()
                    CRSender.Dispose()
                    CRSender = Nothing
                End If
            End Try

            If Params IsNot Nothing Then
                ' IndexOf gives -1 for a missing name, so existing parameters keep their values
                ' and only absent ones get defaults; if only AS400IP exists, two parameters are
                ' added and SendIt becomes True.
                Index = Params.IndexOf("AS400IP")
                If Index = -1 Then
                    Params.Add(New CRParameter("AS400IP", "10.1.1.50"))
                    SendIt = True
                End If
                Index = Params.IndexOf("AS400SERVER")
                If Index = -1 Then
                    Params.Add(New CRParameter("AS400SERVER", "ERPSYS"))
                    SendIt = True
                End If
                Index = Params.IndexOf("AS400LOCATION")
                If Index = -1 Then
                    Params.Add(New CRParameter("AS400LOCATION", "ERPSYS.DATALIB"))
                    SendIt = True
                End If

                ' When all three already exist, the second server round trip is skipped.
                If SendIt Then
                    Dim msg As CRSimpleMessage
                    Try
                        ' The save request carries the whole updated collection in msg.Obj under
                        ' the same ParamFileName used for the fetch.
                        msg = New CRSimpleMessage(ParamFileName)
                        msg.Obj = Params
                        CRSender = New CRSendAndWaitForm(ConnectionPointer, ServerWaitTime)
                        Command = New CRProcessCommand("ADMIN_SAVEJOBPARAMETERS", CRProcessCommand.CRCommandState.REQUEST)
                        Command.ObjectToProcess = msg
                        CRSender.SendObject = Command
                        CRSender.SendOnShowDialog = True
                        CRSender.ExpectedReturnCommand = "PROCESSSAVEJOBPARAMETERS"
                        CRSender.ShowDialog()
                        If CRSender.TimedOutFlag = False AndAlso CRSender.ReturnObject IsNot Nothing Then
                            Dim RetCommand As CRProcessCommand = TryCast(CRSender.ReturnObject, CRProcessCommand)

                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
                        ' Exit Sub still runs the Finally below, so the form is disposed even on
                        ' error.
                        Exit Sub
                    Finally
                        If CRSender IsNot Nothing Then
                            CRSender.Reset(ConnectionPointer, ServerWaitTime)
                            CRSender.UnHookEvents()
                            CRSender.Dispose()
                            CRSender = Nothing
                        End If
                    End Try
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Gives NewObject a copy of each connection that touches OrigObject, in the same direction,
    ''' matching endpoints by Tag. New keys take the form from-Tag &amp; "2" &amp; to-Tag, so an
    ''' original link A to C with NewObject tagged B gets key B2C. The links are gathered first and
    ''' created in a second loop, so AddConnector never runs while ConnectionArray is being
    ''' enumerated.
    ''' </summary>
    Private Sub DuplicateConnections(ByVal OrigObject As CRObjectIcon, ByVal NewObject As CRObjectIcon)
        Dim conn As Connections
        Dim addition As ConnectorAdditions
        Dim connKey As String
        Dim fromKey As String
        Dim joinStructure As CRFileStructure
        Dim newKey As String
        Dim additions As New ArrayList
        Dim otherObject As CRObjectIcon
        Dim origKey As String = OrigObject.Tag

        'collect the connections of the original icon
        For Each conn In ConnectionArray
            fromKey = conn.FromCRObject
            Dim toKey As String = conn.ToCRObject
            connKey = conn.ConnectionKey
            If origKey = fromKey Then
                ' ItemData returns Nothing for an unknown Tag, and otherObject.Tag would then
                ' throw, so each connection endpoint must be present in CRObjectArray.
                otherObject = CRObjectArray.ItemData(toKey)
                newKey = NewObject.Tag & "2" & otherObject.Tag
                addition = New ConnectorAdditions
                addition.FromObject = NewObject
                addition.ToObject = otherObject
                addition.NewConnectionKey = newKey
                addition.OriginalConnectionKey = connKey
                addition.OriginalConnectionType = conn.IOType
                ' Only outgoing copies clone a join structure; incoming copies are recorded with
                ' CopyJoinFileStructure False.
                addition.CopyJoinFileStructure = True
                additions.Add(addition)
            End If
            ' A connection from OrigObject to itself passes both tests and yields two additions.
            If origKey = toKey Then
                otherObject = CRObjectArray.ItemData(fromKey)
                newKey = otherObject.Tag & "2" & NewObject.Tag
                addition = New ConnectorAdditions
                addition.FromObject = otherObject
                addition.ToObject = NewObject
                addition.OriginalConnectionKey = connKey
                addition.OriginalConnectionType = conn.IOType
                addition.NewConnectionKey = newKey
                addition.CopyJoinFileStructure = False
                additions.Add(addition)
            End If
        Next

        'add the new connections
        For Each addition In additions
            AddConnector(addition.FromObject, addition.ToObject)
            If addition.CopyJoinFileStructure Then
                ' The structure is read from the target icon under the original key, and a clone
                ' is stored on NewObject under the new key, so later edits to one link's join
                ' layout do not change the other.
                joinStructure = addition.ToObject.GetJoinFileStructure(addition.OriginalConnectionKey)
                If joinStructure IsNot Nothing Then
                    addition.FromObject.SetJoinFileStructure(addition.NewConnectionKey, joinStructure.Clone())
                End If
            End If
            ' The new connection is looked up by NewConnectionKey to give it the original IOType;
            ' if no connection has that key, no type is changed.
            For Each conn In ConnectionArray
                If conn.ConnectionKey = addition.NewConnectionKey Then
                    conn.IOType = addition.OriginalConnectionType
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns a rectangle at 0,0 that is wide and tall enough to cover every icon and sticky note
    ''' plus a 100-pixel margin, capped at the primary screen's size. For an icon at X 300 with
    ''' Width 50, the width is at least 450, and on a 1920-wide screen a computed 2100 becomes 1920.
    ''' Width and Height are assigned only after both loops, so if anything throws, the empty Catch
    ''' returns a zero-sized rectangle.
    ''' </summary>
    Public Function GetJobRect() As System.Drawing.Rectangle
        ' get a rectangle big enough to contain the current job


        Dim maxWidth As Integer = 0
        Dim maxHeight As Integer = 0

        Dim WindowRect As New Rectangle
        WindowRect.X = 0
        WindowRect.Y = 0

        Dim margin As Integer = 100

        Dim screenWidth As Integer
        Dim screenHeight As Integer

        Try
            For Each obj As CRObjectIcon In Me.CRObjectArray
                If obj.IconControl.Location.X + obj.IconControl.Width + margin > maxWidth Then
                    maxWidth = obj.IconControl.Location.X + obj.IconControl.Width + margin
                End If
                If obj.IconControl.Location.Y + obj.IconControl.Height + margin > maxHeight Then
                    maxHeight = obj.IconControl.Location.Y + obj.IconControl.Height + margin
                End If
            Next
            For Each sn As StickyNotes.Controls.StickyNote In Me.StickyNoteArray
                If sn.Location.X + sn.Width + margin > maxWidth Then
                    maxWidth = sn.Location.X + sn.Width + margin
                End If
                If sn.Location.Y + sn.Height + margin > maxHeight Then
                    maxHeight = sn.Location.Y + sn.Height + margin
                End If
            Next

            screenWidth = CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width)
            screenHeight = CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height)

            If maxWidth > screenWidth Then
                maxWidth = screenWidth
            End If
            If maxHeight > screenHeight Then
                maxHeight = screenHeight
            End If

            WindowRect.Width = maxWidth
            WindowRect.Height = maxHeight

        Catch ex As Exception

        End Try
        Return WindowRect

    End Function

    ''' <summary>
    ''' Captures the job area of the given window, saves it as CurJob.jpg in TempDir, and reads the
    ''' file back into a MemoryStream. Returns Nothing if TempDir does not exist or any step throws,
    ''' because the Catch is empty. An empty TempDir makes the Substring call throw, with the same
    ''' result.
    ''' </summary>
    Public Function GetScreenShotAsMemoryStream(ByVal WindowHandle As IntPtr, ByVal TempDir As String) As System.IO.MemoryStream
        Dim oScreenCapture As New XDoc.ScreenShot.ScreenCapture()
        Dim oMemory As MemoryStream = Nothing
        Dim sFileName As String = "CurJob.jpg"
        Dim bytes() As Byte = Nothing
        Dim bytesStream As System.IO.FileStream = Nothing

        Dim oScreen As Bitmap = Nothing

        Try
            Dim WindowRect As Rectangle = Me.GetJobRect()
            oScreen = CType(oScreenCapture.CaptureWindowRect(WindowHandle, WindowRect), Bitmap)
            ' Adds a trailing backslash when it is missing, so the file name can be joined by
            ' plain concatenation.
            If TempDir.Substring(TempDir.Length - 1, 1) <> "\" Then
                TempDir += "\"
            End If
            If Directory.Exists(TempDir) Then
                ' A failed delete is ignored; Save then either overwrites the file or throws into
                ' the outer Catch.
                If File.Exists(TempDir + sFileName) Then
                    Try
                        File.Delete(TempDir + sFileName)
                    Catch ex As Exception
                    End Try
                End If
                oScreen.Save(TempDir + sFileName, Imaging.ImageFormat.Jpeg)

                '               "Open the file stream, read the file and put it in the byte array
                bytesStream = New FileStream(TempDir & sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                ' The buffer is sized to the file length and filled by a single Read call, and the
                ' MemoryStream built over it starts at position 0.
                ReDim bytes(CInt(bytesStream.Length) - 1)
                bytesStream.Read(bytes, 0, bytes.Length)

                '               "Construct a memory stream from the byte array
                oMemory = New MemoryStream(bytes)
            End If
        Catch ex As Exception
        Finally
            ' Closing the file stream here releases CurJob.jpg for the next capture; the bitmap is
            ' also disposed, since only its saved bytes are returned.
            If bytesStream Is Nothing = False Then
                bytesStream.Close()
                bytesStream.Dispose()
                bytesStream = Nothing
            End If
            If oScreen IsNot Nothing Then
                oScreen.Dispose()
            End If
        End Try

        Return oMemory
    End Function

End Class

#End Region

''' <summary>
''' Holds one pending link between the two passes of DuplicateConnections: the endpoints to join,
''' the original key and IOType to copy, the key used to find the new link, and whether a join
''' structure is cloned.
''' </summary>
Public Class ConnectorAdditions
    Public FromObject As CRObjectIcon
    Public ToObject As CRObjectIcon
    Public OriginalConnectionKey As String
    Public OriginalConnectionType As cLine.cIOTypes
    Public NewConnectionKey As String
    Public CopyJoinFileStructure As Boolean
End Class

#Region " Declarations "
''' <summary>
''' XmlInclude names the icon subtypes the collection may hold, so XmlSerializer can write and read
''' them through the CRObjectIcon item type; a derived type not listed makes XML serialization fail.
''' Serializable is needed for the BinaryFormatter in Clone.
''' </summary>
<Serializable(), _
 XmlInclude(GetType(BATCHElseCRObjectIcon)), _
 XmlInclude(GetType(MailCRObjectIcon)), _
 XmlInclude(GetType(GenericCRObjectIcon)), _
 XmlInclude(GetType(MemoryTableCRObjectIcon)), _
 XmlInclude(GetType(ODBCCRObjectIcon)), _
 XmlInclude(GetType(CRObjectIcon)), _
 XmlInclude(GetType(BATCHStatusReportCRObjectIcon)), _
 XmlInclude(GetType(BATCHWaitForJobsCRObjectIcon)), _
 XmlInclude(GetType(BATCHLoopLogicCRObjectIcon)), _
 XmlInclude(GetType(BATCHFolderWatchCRObjectIcon)), _
 XmlInclude(GetType(BATCHEndIfCRObjectIcon)), _
 XmlInclude(GetType(BATCHElseIfCRObjectIcon)), _
 XmlInclude(GetType(BATCHIfCRObjectIcon)), _
 XmlInclude(GetType(BATCHStopCRObjectIcon)), _
 XmlInclude(GetType(BATCHJobCRObjectIcon)), _
 XmlInclude(GetType(PerfBookCRObjectIcon)), _
 XmlInclude(GetType(ParamCRObjectIcon)), _
 XmlInclude(GetType(MapDriveCRObjectIcon)), _
 XmlInclude(GetType(MSSQLBULKCRObjectIcon)), _
 XmlInclude(GetType(NZSPCRObjectIcon)), _
 XmlInclude(GetType(NZBULKSACRObjectIcon)), _
 XmlInclude(GetType(NZBULKCRObjectIcon)), _
 XmlInclude(GetType(ORCLCRObjectIcon)), _
 XmlInclude(GetType(BatchCRObjectIcon)), _
 XmlInclude(GetType(FastCopyCRObjectIcon)), _
 XmlInclude(GetType(FTPCRObjectIcon)), _
 XmlInclude(GetType(DataBeaconCRObjectIcon)), _
 XmlInclude(GetType(WRLCRObjectIcon)), _
 XmlInclude(GetType(RunSQLCRObjectIcon)), _
 XmlInclude(GetType(ExecCRObjectIcon)), _
 XmlInclude(GetType(CommentCRObjectIcon)), _
 XmlInclude(GetType(EDICRObjectIcon)), _
 XmlInclude(GetType(TextCRObjectIcon)), _
 XmlInclude(GetType(HashCRObjectIcon)), _
 XmlInclude(GetType(JoinCRObjectIcon)), _
 XmlInclude(GetType(TDSPCRObjectIcon)), _
 XmlInclude(GetType(TDMLSACRObjectIcon)), _
 XmlInclude(GetType(TDFLSACRObjectIcon)), _
 XmlInclude(GetType(TDMLCRObjectIcon)), _
 XmlInclude(GetType(TDFLCRObjectIcon)), _
 XmlInclude(GetType(TDDNCRObjectIcon)), _
 XmlInclude(GetType(SAPTBLCRObjectIcon)), _
 XmlInclude(GetType(SAPQUERYCRObjectIcon)), _
 XmlInclude(GetType(SAPBWCRObjectIcon)), _
 XmlInclude(GetType(SAPBAPICRObjectIcon)), _
 XmlInclude(GetType(DB2BulkCRObjectIcon)), _
 XmlInclude(GetType(DB2SPCRObjectIcon)), _
 XmlInclude(GetType(DB2CRObjectIcon)), _
 XmlInclude(GetType(PGCPCRObjectIcon)), _
 XmlInclude(GetType(PGDBCRObjectIcon)), _
 XmlInclude(GetType(BSDBCRObjectIcon)), _
 XmlInclude(GetType(MySQLCRObjectIcon)), _
 XmlInclude(GetType(MSSQLCRObjectIcon)), _
 XmlInclude(GetType(DBSwitcherCRObjectIcon)), _
 XmlInclude(GetType(DBSwitchCRObjectIcon)), _
 XmlInclude(GetType(ODPNETCRObjectIcon)), _
 XmlInclude(GetType(PROVCRObjectIcon)), _
 XmlInclude(GetType(AccessCRObjectIcon)), _
 XmlInclude(GetType(ExcelCRObjectIcon)), _
 XmlInclude(GetType(OLEDBCRObjectIcon))> _
Public Class CRCollectionCRObjectIcon
    Inherits CollectionBase

    ''' <summary>
    ''' DirectCast rejects anything that is not a CRObjectIcon with an InvalidCastException before
    ''' it is stored. Writing through InnerList bypasses the OnInsert and OnValidate hooks of
    ''' CollectionBase.
    ''' </summary>
    Overloads Sub Add(ByVal Value As Object)                                                            'Add
        Me.InnerList.Add(DirectCast(Value, CRObjectIcon)) 'cast to CRObjectIcon
    End Sub

    Overloads Function Add(ByVal Value As CRObjectIcon) As CRObjectIcon
        Me.InnerList.Add(Value)
        Return Value
    End Function

    ''' <summary>
    ''' Makes a deep copy by a binary round trip, so every contained icon and everything it
    ''' references must be serializable or Serialize throws. Shadows hides any inherited Clone
    ''' rather than overriding it.
    ''' </summary>
    Public Shadows Function Clone() As CRCollectionCRObjectIcon
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim ms As New System.IO.MemoryStream
        bf.Serialize(ms, Me)
        ms.Seek(0, IO.SeekOrigin.Begin)
        Return DirectCast(bf.Deserialize(ms), CRCollectionCRObjectIcon)
    End Function


    Function CRObjectCount() As Integer                                                             'Object count
        Return Me.InnerList.Count
    End Function

    Default Property Item(ByVal idx As Integer) As CRObjectIcon                                 'Return an object in this collection
        Get
            Return DirectCast(Me.InnerList.Item(idx), CRObjectIcon) 'cast to CRObjectIcon
        End Get

        Set(ByVal Value As CRObjectIcon)                                                           'Set
            Me.InnerList.Item(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Scans linearly by Tag and keeps going after a hit, so with duplicate Tags the last match is
    ''' returned; returns Nothing when none matches.
    ''' </summary>
    Function ItemData(ByVal Index As String) As CRObjectIcon                                   'Search for the correct object
        Dim i As Integer = -1
        Dim icon As CRObjectIcon

        For Each icon In Me.InnerList
            If icon.Tag = Index Then
                i = Me.InnerList.IndexOf(icon)
            End If
        Next
        If i = -1 Then Return Nothing
        icon = DirectCast(Me.InnerList.Item(i), CRObjectIcon) 'cast to CRObjectIcon
        Return icon
    End Function

    ''' <summary>
    ''' The icon must already be in the list: otherwise IndexOf gives -1 and Item(-1) throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Function ItemData(ByVal st As CRObjectIcon) As CRObjectIcon                                'Select collection icon
        Dim i As Integer = Me.InnerList.IndexOf(st)
        'cast to CRObjectIcon
        Return DirectCast(Me.InnerList.Item(i), CRObjectIcon)
    End Function

    Function IndexOf(ByVal st As CRObjectIcon) As Integer                                       'IndexOf the given icon
        Dim i As Integer = Me.InnerList.IndexOf(st)
        Return i
    End Function

    Sub Remove(ByVal st As CRObjectIcon)                                                        'Remove this icon from it's collection
        Me.InnerList.Remove(st)
    End Sub

    ''' <summary>
    ''' Removes the last icon whose Tag equals index; an unknown Tag leaves the list unchanged.
    ''' </summary>
    Sub Remove(ByVal index As String)                                                           'Remove by Index we added earlier
        Dim i As Integer = -1
        Dim icon As CRObjectIcon

        For Each icon In Me.InnerList
            If icon.Tag = index Then
                i = Me.InnerList.IndexOf(icon)
            End If
        Next

        If i = -1 Then Exit Sub

        icon = DirectCast(Me.InnerList.Item(i), CRObjectIcon)

        If Not icon Is Nothing Then
            Me.InnerList.Remove(icon)
        End If
    End Sub

    ''' <summary>
    ''' Fetches the item at Index and then removes it by value, and ArrayList.Remove deletes the
    ''' first equal entry, so if the same icon appears earlier, that earlier entry is the one
    ''' removed. A Nothing entry stays in place, and an out-of-range Index throws.
    ''' </summary>
    Sub Remove(ByVal Index As Integer)
        Dim icon As CRObjectIcon = DirectCast(Me.InnerList.Item(Index), CRObjectIcon)

        If Not icon Is Nothing Then
            Me.InnerList.Remove(icon)
        End If
    End Sub

End Class


''' <summary>
''' Follows the same pattern as the icon collection, keyed by ConnectionKey; Serializable supports
''' the binary round trip in Clone.
''' </summary>
<Serializable(), XmlInclude(GetType(Connections))> _
Public Class CRCollectionConnections
    Inherits CollectionBase

    Overloads Sub Add(ByVal Value As Object)                                            'Add
        Me.InnerList.Add(DirectCast(Value, Connections))              'cast to Connections
    End Sub

    Overloads Function Add(ByVal Value As Connections) As Connections
        Me.InnerList.Add(Value)
        Return Value
    End Function

    Public Shadows Function Clone() As CRCollectionConnections
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim ms As New System.IO.MemoryStream
        bf.Serialize(ms, Me)
        ms.Seek(0, IO.SeekOrigin.Begin)
        Return DirectCast(bf.Deserialize(ms), CRCollectionConnections)
    End Function

    Function ConnectionCount() As Integer                                               'Connection count
        Return Me.InnerList.Count
    End Function

    Default Property Item(ByVal idx As Integer) As Connections                        'Return an object in this collection
        Get
            Return DirectCast(Me.InnerList.Item(idx), Connections)
        End Get
        Set(ByVal Value As Connections)                                                   'Set
            Me.InnerList.Item(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' The last connection with a matching ConnectionKey wins; returns Nothing if none matches.
    ''' </summary>
    Function ItemData(ByVal Index As String) As Connections                           'Search for the correct object
        Dim i As Integer = -1
        Dim icon As Connections

        For Each icon In Me.InnerList
            If icon.ConnectionKey = Index Then
                i = Me.InnerList.IndexOf(icon)
            End If
        Next

        If i = -1 Then Return Nothing
        icon = DirectCast(Me.InnerList.Item(i), Connections)
        Return icon
    End Function

    ''' <summary>
    ''' The connection must already be in the list, or Item(-1) throws ArgumentOutOfRangeException.
    ''' </summary>
    Function ItemData(ByVal conn As Connections) As Connections                       'Select collection icon
        Dim i As Integer = Me.InnerList.IndexOf(conn) 'find index
        Return DirectCast(Me.InnerList.Item(i), Connections)
        'cast to Connections; return item
    End Function

    Function IndexOf(ByVal conn As Connections) As Integer                         'IndexOf the given connection
        Dim i As Integer = Me.InnerList.IndexOf(conn)
        Return i
    End Function

    Sub Remove(ByVal conn As Connections)                                               'Remove this connection from it's collection
        Me.InnerList.Remove(conn)
    End Sub

    ''' <summary>
    ''' Removes the last connection with that key and returns Nothing in every case, so the result
    ''' does not tell the caller whether anything was removed.
    ''' </summary>
    Function Remove(ByVal Index As String) As Connections                           'Remove by Index we added earlier
        Dim i As Integer = -1
        Dim conn As Connections

        For Each conn In Me.InnerList
            If conn.ConnectionKey = Index Then
                i = Me.InnerList.IndexOf(conn)
            End If
        Next

        If i = -1 Then Return Nothing

        conn = DirectCast(Me.InnerList.Item(i), Connections)

        If Not conn Is Nothing Then
            Me.InnerList.Remove(conn)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same first-equal-entry removal as the integer overload of the icon collection.
    ''' </summary>
    Sub Remove(ByVal Index As Integer)
        Dim conn As Connections = DirectCast(InnerList.Item(Index), Connections)

        If Not conn Is Nothing Then
            InnerList.Remove(conn)
        End If
    End Sub

End Class


''' <summary>
''' Follows the same collection pattern for sticky notes, keyed by Alias; XmlInclude lets
''' XmlSerializer handle the StickyNote items.
''' </summary>
<Serializable(), XmlInclude(GetType(StickyNotes.Controls.StickyNote))> _
Public Class CRCollectionStickyNotes
    Inherits CollectionBase

    Overloads Sub Add(ByVal Value As Object)                                            'Add
        Me.InnerList.Add(DirectCast(Value, StickyNotes.Controls.StickyNote))     'cast to StickyNotes
    End Sub


    Overloads Function Add(ByVal Value As StickyNotes.Controls.StickyNote) As StickyNotes.Controls.StickyNote
        Me.InnerList.Add(Value)
        Return Value
    End Function


    Public Shadows Function Clone() As CRCollectionStickyNotes
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim ms As New System.IO.MemoryStream
        bf.Serialize(ms, Me)
        ms.Seek(0, IO.SeekOrigin.Begin)
        Return DirectCast(bf.Deserialize(ms), CRCollectionStickyNotes)
    End Function

    Function StickyNoteCount() As Integer                                               'Object count
        Return Me.InnerList.Count
    End Function

    Default Property Item(ByVal idx As Integer) As StickyNotes.Controls.StickyNote                        'Return an object in this collection
        Get
            Return DirectCast(Me.InnerList.Item(idx), StickyNotes.Controls.StickyNote) 'cast to StickyNotes
        End Get

        Set(ByVal Value As StickyNotes.Controls.StickyNote)                                                   'Set
            Me.InnerList.Item(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' The last note whose Alias matches wins; returns Nothing if none matches.
    ''' </summary>
    Function ItemData(ByVal Index As String) As StickyNotes.Controls.StickyNote                           'Search for the correct object
        Dim i As Integer = -1
        Dim icon As StickyNotes.Controls.StickyNote

        For Each icon In Me.InnerList
            If icon.Alias = Index Then
                i = Me.InnerList.IndexOf(icon)
            End If
        Next

        If i = -1 Then Return Nothing
        icon = DirectCast(Me.InnerList.Item(i), StickyNotes.Controls.StickyNote) 'cast to StickyNotes
        Return icon
    End Function

    Function ItemData(ByVal sn As StickyNotes.Controls.StickyNote) As StickyNotes.Controls.StickyNote         'Select collection icon
        Dim i As Integer = Me.InnerList.IndexOf(sn)
        'cast to StickyNotes
        Return DirectCast(Me.InnerList.Item(i), StickyNotes.Controls.StickyNote)
    End Function

    Function IndexOf(ByVal sn As StickyNotes.Controls.StickyNote) As Integer                       'IndexOf the given sticky note
        Dim i As Integer = Me.InnerList.IndexOf(sn)
        Return i
    End Function

    Sub Remove(ByVal sn As StickyNotes.Controls.StickyNote)                                                'Remove this icon from it's collection
        Me.InnerList.Remove(sn)
    End Sub

    ''' <summary>
    ''' When no Alias matches, i stays -1, Item(-1) throws and the empty Catch swallows it, so an
    ''' unknown alias removes nothing; Nothing is returned in every case.
    ''' </summary>
    Function Remove(ByVal Index As String) As StickyNotes.Controls.StickyNote                             'Remove by Index we added earlier
        Dim i As Integer = -1
        Dim icon As StickyNotes.Controls.StickyNote

        Try

            For Each icon In Me.InnerList
                If icon.Alias = Index Then
                    i = Me.InnerList.IndexOf(icon)
                End If
            Next

            icon = DirectCast(Me.InnerList.Item(i), StickyNotes.Controls.StickyNote)

            If Not icon Is Nothing Then
                Me.InnerList.Remove(icon)
            End If
        Catch
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Removes by value, so the first equal entry goes even if it sits before Index; an
    ''' out-of-range Index throws.
    ''' </summary>
    Sub Remove(ByVal Index As Integer)
        Dim sn As StickyNotes.Controls.StickyNote = DirectCast(InnerList.Item(Index), StickyNotes.Controls.StickyNote)

        If Not sn Is Nothing Then
            InnerList.Remove(sn)
        End If
    End Sub

End Class

#End Region

End Namespace
