' Shows the rows of a data source in a grid, where the source is described by the object handed to
' the constructor. The constructor stores that object, the connection and the server wait time.
' Load starts a timer, and its tick does the actual work: BuildGenericDataObject copies the
' source's settings into a request, which is sent through a send-and-wait dialog. A returned
' DataTable is bound to the grid and its row count is shown. The close button unbinds the grid
' before closing the form.
Imports PelreTo

Namespace AldaZo
Public Class DataViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Held as Object because its runtime type chooses the branch in BuildGenericDataObject. When
    ''' it is Nothing, Load never enables the timer, so no request is ever sent.
    ''' </summary>
    Private m_DataObject As Object
    Private m_Conn As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' Passed to the send-and-wait dialog both when it is created and when it is reset after the
    ''' request.
    ''' </summary>
    Private m_ServerWaitTime As Integer
    Private m_Fs As CRFs.CRStructure.CRFileStructure

    Public Sub New(ByVal DataObj As Object, ByVal conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        m_DataObject = DataObj
        m_Conn = conn
        m_ServerWaitTime = WaitTime
        ' Any non-Nothing DataObj must be a CRObjectIcon, or the DirectCast below throws
        ' InvalidCastException while the form is being built.
        If Not DataObj Is Nothing Then
            m_Fs = DirectCast(DataObj, CRObjectIcon).ColumnLayout
        End If
    End Sub

    Private Sub DataViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not m_DataObject Is Nothing Then
            'Start the timer. This allows the form to get focus and display
            Timer1.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Runs only when Load has enabled the timer, which only happens when m_DataObject is set.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'This method is used to allow the form to get focus and restore.
        'When first called, some form painting problems may occur
        'when the form is opened. Using a timer seems to alleviate
        'this problem
        Timer1.Enabled = False

        'This section grabs the data being passed over.
        Dim f As New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, m_ServerWaitTime)
        Dim cmdGetDataTable As PelreTo.PririRia.CRProcessCommand
        Dim smToGetDataTable As PelreTo.PririRia.CRSimpleMessage
        ' The request is nested: a message labelled "DataObject" carries the generic data object,
        ' and that message is wrapped in a DB_GETDATATABLE request command.
        Dim smForDataTable As New PelreTo.PririRia.CRSimpleMessage("DataObject")
        smForDataTable.Obj = BuildGenericDataObject()
        cmdGetDataTable = New PelreTo.PririRia.CRProcessCommand("DB_GETDATATABLE", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
        cmdGetDataTable.ObjectToProcess = smForDataTable
        f.SendObject = cmdGetDataTable
        ' Because SendOnShowDialog is set, showing the dialog is what sends the command.
        ' ShowDialog blocks until the dialog closes, with either a reply, tagged
        ' PROCESSDBDATATABLE as expected, or a timeout.
        f.SendOnShowDialog = True
        f.ExpectedReturnCommand = "PROCESSDBDATATABLE"
        f.ShowDialog()
        ' Each failed check in this chain quietly leaves the grid empty. A timeout, a Nothing
        ' reply, a non-command reply, or an "OK" reply with no object all show nothing. Only a
        ' message other than "OK", or an object of the wrong type, produces a message box.
        If Not f.TimedOutFlag Then     'No need to even process anything if timeout occurs
            If Not f.ReturnObject Is Nothing Then
                If TypeOf f.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    If TypeOf DirectCast(f.ReturnObject, PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then
                        smToGetDataTable = DirectCast(DirectCast(f.ReturnObject, PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                        If smToGetDataTable.Message = "OK" Then
                            If Not smToGetDataTable.Obj Is Nothing Then
                                If TypeOf smToGetDataTable.Obj Is DataTable Then
                                    ug.DataSource = DirectCast(smToGetDataTable.Obj, DataTable)
                                    ' Rows.Count is an Integer turned into text by implicit
                                    ' conversion, so a table of 250 rows shows "250".
                                    lblRecordCount.Text = DirectCast(smToGetDataTable.Obj, DataTable).Rows.Count
                                Else
                                    'Some telltale code to show the wrong type was returned
                                    Dim t As Type = smToGetDataTable.Obj.GetType()
                                    ' The assembly-qualified name identifies exactly which type
                                    ' came back instead of a DataTable.
                                    MsgBox("Server returned an invalid object type: " & t.AssemblyQualifiedName, MsgBoxStyle.Exclamation, "Error")
                                End If
                            End If
                        Else
                            'Error condition. Display to user
                            MsgBox(smToGetDataTable.Message, MsgBoxStyle.OkOnly, "Error")
                        End If
                    End If
                End If
            End If
        End If
        ' This cleanup is reached on every path, timeout included, because the nested Ifs have no
        ' early exit. The dialog is reset with the same connection and wait time, then its events
        ' are unhooked before it is disposed.
        f.Reset(m_Conn, m_ServerWaitTime)
        f.UnHookEvents()
        f.Dispose()
        f = Nothing
    End Sub


    ''' <summary>
    ''' The TypeOf tests run in order and the first match wins. If a listed type derived from one
    ''' tested earlier, the earlier branch would take it. The database kinds copy
    ''' BuildConnectStringInternal, SQLSelect and ColumnLayout. Text, PerfBook and Hash instead put
    ''' BuildConnectString into FilePath and add their own settings. An unmatched type still returns
    ''' the object, but with no TypeName or source settings.
    ''' </summary>
    Private Function BuildGenericDataObject() As Object
        Dim gdo As New PelreTo.PririRia.GenericDataObject
        If TypeOf m_DataObject Is ODBCCRObjectIcon Then
            gdo.TypeName = "ODBC"
            gdo.ConnectString = DirectCast(m_DataObject, ODBCCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, ODBCCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, ODBCCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is OLEDBCRObjectIcon Then
            gdo.TypeName = "OLEDB"
            gdo.ConnectString = DirectCast(m_DataObject, OLEDBCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, OLEDBCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, OLEDBCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is ExcelCRObjectIcon Then
            gdo.TypeName = "EXCEL"
            gdo.ConnectString = DirectCast(m_DataObject, ExcelCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, ExcelCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, ExcelCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is AccessCRObjectIcon Then
            gdo.TypeName = "ACCESS"
            gdo.ConnectString = DirectCast(m_DataObject, AccessCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, AccessCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, AccessCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is PROVCRObjectIcon Then
            gdo.TypeName = "PROV"
            gdo.ConnectString = DirectCast(m_DataObject, PROVCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, PROVCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, PROVCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is ODPNETCRObjectIcon Then
            gdo.TypeName = "ODPNET"
            gdo.ConnectString = DirectCast(m_DataObject, ODPNETCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, ODPNETCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, ODPNETCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is MSSQLCRObjectIcon Then
            gdo.TypeName = "MSSQL"
            gdo.ConnectString = DirectCast(m_DataObject, MSSQLCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, MSSQLCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, MSSQLCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is MySQLCRObjectIcon Then
            gdo.TypeName = "MYSQL"
            gdo.ConnectString = DirectCast(m_DataObject, MySQLCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, MySQLCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, MySQLCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is BSDBCRObjectIcon Then
            gdo.TypeName = "BSDB"
            gdo.ConnectString = DirectCast(m_DataObject, BSDBCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, BSDBCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, BSDBCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is PGDBCRObjectIcon Then
            gdo.TypeName = "PGDB"
            gdo.ConnectString = DirectCast(m_DataObject, PGDBCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, PGDBCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, PGDBCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is PGCPCRObjectIcon Then
            gdo.TypeName = "PGCP"
            gdo.ConnectString = DirectCast(m_DataObject, PGCPCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, PGCPCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, PGCPCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is DB2CRObjectIcon Then
            ' The TypeName strings are the values sent in the request, and they need not match the
            ' class names. Here the DB2 class is sent as "DB2DOTNET".
            gdo.TypeName = "DB2DOTNET"
            gdo.ConnectString = DirectCast(m_DataObject, DB2CRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, DB2CRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, DB2CRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is TDDNCRObjectIcon Then
            gdo.TypeName = "TDDN"
            gdo.ConnectString = DirectCast(m_DataObject, TDDNCRObjectIcon).BuildConnectStringInternal
            gdo.SQL = DirectCast(m_DataObject, TDDNCRObjectIcon).SQLSelect
            gdo.Fs = DirectCast(m_DataObject, TDDNCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is TextCRObjectIcon Then
            ' Text sources use the text object's own ServerWaitTime as the file timeout, not the
            ' form's m_ServerWaitTime.
            gdo.TypeName = "Text"
            gdo.FilePath = DirectCast(m_DataObject, TextCRObjectIcon).BuildConnectString
            gdo.EOFMarker = DirectCast(m_DataObject, TextCRObjectIcon).EOFMarker
            gdo.FileTimeout = DirectCast(m_DataObject, TextCRObjectIcon).ServerWaitTime
            ' These copy the delimited or fixed-layout parsing options unchanged: header row,
            ' delimiter and custom delimiter, encoding, layout, and string wrapping character.
            gdo.FirstRecordIsHeadings = DirectCast(m_DataObject, TextCRObjectIcon).FirstRowColumnHeaders
            gdo.TextDelimiter = DirectCast(m_DataObject, TextCRObjectIcon).DelimiterType
            gdo.TextDelimiterOther = DirectCast(m_DataObject, TextCRObjectIcon).DelimiterTypeOther
            gdo.TextEncoding = DirectCast(m_DataObject, TextCRObjectIcon).Encoding
            gdo.TextLayout = DirectCast(m_DataObject, TextCRObjectIcon).LayoutType
            gdo.StringsWrappedIn = DirectCast(m_DataObject, TextCRObjectIcon).StringsWrappedIn
            gdo.StringsWrappedInChar = DirectCast(m_DataObject, TextCRObjectIcon).StringsWrappedInChar
            gdo.Fs = DirectCast(m_DataObject, TextCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is PerfBookCRObjectIcon Then
            gdo.TypeName = "PERFBOOK"
            gdo.FilePath = DirectCast(m_DataObject, PerfBookCRObjectIcon).BuildConnectString
            ' PerfBook sources take their file timeout from the object's WaitTime property
            ' instead.
            gdo.FileTimeout = DirectCast(m_DataObject, PerfBookCRObjectIcon).WaitTime
            gdo.Fs = DirectCast(m_DataObject, PerfBookCRObjectIcon).ColumnLayout
        ElseIf TypeOf m_DataObject Is HashCRObjectIcon Then
            gdo.TypeName = "Hash"
            gdo.FilePath = DirectCast(m_DataObject, HashCRObjectIcon).BuildConnectString
            ' Hash sources send only the path, the key case setting and the column layout, with no
            ' SQL or connect string.
            gdo.KeyCase = DirectCast(m_DataObject, HashCRObjectIcon).KeyCaseType
            gdo.Fs = DirectCast(m_DataObject, HashCRObjectIcon).ColumnLayout
        End If
        ' The caller places this object into the message's Obj, so whatever fields were set here
        ' are all the request carries.
        Return gdo
    End Function

    ''' <summary>
    ''' Detaches the grid from the DataTable before closing. The Nothing checks make this a no-op
    ''' when no table was ever bound, for example after a timeout or an error reply.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If Not ug Is Nothing Then
            If Not ug.DataSource Is Nothing Then
                ug.DataSource = Nothing
            End If
        End If
        Me.Close()
    End Sub
End Class
End Namespace
