' Shows a stored procedure's parameters in an editable grid and hands the edited list back to the
' caller through Parameters and Status. On Load the incoming SPParameterCollection is copied into
' a DataTable bound to the grid, and if a CRJobWorld was supplied, its job parameters are fetched
' from the server and substituted into the schema and connection string. Load then enables Timer1,
' whose tick sends those strings and the procedure name to the server; the returned metadata table
' replaces the grid rows, keeping any nonblank values already present under the same parameter
' name. The runtime type of the object passed as BISObject decides which server command is sent
' and how metadata columns map onto grid columns. OK writes the grid rows back into the collection
' and sets Status to True, while Cancel or any other close leaves it False.
Imports Infragistics.Win.UltraWinGrid
Imports LanraTor.LanraTor
Imports PelreTo.PririRia

Namespace AldaZo
Public Class SPParametersForm


  Private dtParams As DataTable
  ''' <summary>
  ''' Connection handed to each CRSendAndWaitForm this form opens, for both the job-parameter
  ''' request and the metadata request, and passed again to Reset when each one is torn down.
  ''' </summary>
  Private m_Conn As SmartConnection
  ''' <summary>
  ''' Wait time given to every CRSendAndWaitForm and to CRParameterFunctions.
  ''' </summary>
  Private ServerWaitTime As Integer
  ''' <summary>
  ''' The same collection object the caller passed in; the Is Nothing test shows it is a reference
  ''' type, so OK refills the caller's own collection. It is replaced by a new empty collection only
  ''' when Nothing arrives.
  ''' </summary>
  Private m_Parameters As SPParameterCollection

  ''' <summary>
  ''' False from Load onward; set True only after OK has copied the grid back into m_Parameters.
  ''' </summary>
  Private m_Status As Boolean

  Private HelpPath As String

  ''' <summary>
  ''' m_ConnectString and m_Schema may be rewritten in Load by job-parameter substitution before the
  ''' timer sends them; m_Procedure is sent exactly as given.
  ''' </summary>
  Private m_ConnectString As String
  Private m_Schema As String
  Private m_Procedure As String
  ''' <summary>
  ''' Data source of the grid. Its five columns are created only in BuildDataTableFromParameters;
  ''' SyncParametersDataTable clears and refills rows, so it relies on that method having run first.
  ''' </summary>
  Private m_ParametersDataTable As DataTable

  ''' <summary>
  ''' Optional; when Nothing, Load skips the job-parameter request and the substitution.
  ''' </summary>
  Private m_JobWorld As CRJobWorld

  'remember the type of connection
  Private m_Object As Object

  ''' <summary>
  ''' Grid column indexes matching the order in which BuildDataTableFromParameters adds columns
  ''' (name, mode, type, size, value), so reordering those columns shifts these too.
  ''' </summary>
  Private Const NAME_COLUMN As Short = 0
  Private Const MODE_COLUMN As Short = 1
  Private Const TYPE_COLUMN As Short = 2
  Private Const SIZE_COLUMN As Short = 3
  Private Const VALUE_COLUMN As Short = 4

  ''' <summary>
  ''' Only stores its arguments; no server call happens until Load and the timer tick. BISObject's
  ''' runtime type later picks the metadata command and the column mapping.
  ''' </summary>
  Public Sub New(ByVal BISObject As Object, ByVal Parameters As SPParameterCollection, ByVal jw As CRJobWorld, ByVal conn As SmartConnection, ByVal WaitTime As Integer, ByVal ConnectString As String, ByVal Schema As String, ByVal Procedure As String)

    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    m_ConnectString = ConnectString
    m_Schema = Schema
    m_Procedure = Procedure
    m_Conn = conn
    ServerWaitTime = WaitTime
    m_Parameters = Parameters
    m_JobWorld = jw

    m_Object = BISObject

  End Sub

  ''' <summary>
  ''' The grid is built from the incoming collection first, then substitution runs, and only then is
  ''' the timer enabled, so the metadata request reads the substituted strings and finds a table
  ''' with columns to merge into.
  ''' </summary>
  Private Sub SPParametersForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    'First set the status to cancel
    m_Status = False

    'This is done in a sequence on purpose
    BuildDataTableFromParameters()

    ' Processes queued window messages before the blocking server request below, which opens its
    ' own modal dialog.
    Application.DoEvents()

    If Not (m_JobWorld Is Nothing) Then
      Dim JobParams As CRParametersCollection = GetJobParameters(m_JobWorld)
      If Not (JobParams Is Nothing) Then

        ' Replace runs text through the job parameters from the server, and the results overwrite
        ' the fields SyncParametersFromDatabase sends later. An empty schema is left untouched,
        ' but the connection string is always passed through.
        Dim CPF As New CRParameterFunctions(m_JobWorld.ParameterFileName, Me.ServerWaitTime)
        CPF.Parameters = JobParams

        'Now replace values so that the these ones will Show up
        If Not (m_Schema = "") Then
          m_Schema = CPF.Replace(m_Schema)
        End If

        m_ConnectString = CPF.Replace(m_ConnectString)

      End If
    End If

    ' Defers the metadata request until after Load returns; Timer1_Tick switches the timer off
    ' before doing the work, so the request runs once.
    Timer1.Enabled = True

  End Sub

#Region " Public Interface "

  ''' <summary>
  ''' True only when the user pressed OK and the grid was written back without error; callers should
  ''' read Parameters only in that case.
  ''' </summary>
  ReadOnly Property Status() As Boolean
    Get
      Return m_Status
    End Get
  End Property

  ''' <summary>
  ''' The setter only swaps the reference. The grid is built from m_Parameters once in Load, and OK
  ''' clears whatever collection is held here and refills it from the grid.
  ''' </summary>
  Property Parameters() As SPParameterCollection
    Get
      Return m_Parameters
    End Get
    Set(ByVal Value As SPParameterCollection)
      m_Parameters = Value
    End Set
  End Property

#End Region

#Region " Parameters Retrieving "

  ''' <summary>
  ''' Sends ADMIN_REQUESTJOBPARAMETERS with the job's parameter file name and waits modally for a
  ''' PROCESSJOBPARAMETERS reply. Returns the CRParametersCollection carried in that reply, or
  ''' Nothing when the wait timed out, no reply came, or the reply carried something else.
  ''' Exceptions reach the caller after the Finally block has released the wait form.
  ''' </summary>
  Private Function GetJobParameters(ByVal jw As CRJobWorld) As CRParametersCollection
    Dim Status As CRParametersCollection = Nothing

    Dim SWF As CRSendAndWaitForm = Nothing

    Try

      SWF = New CRSendAndWaitForm(m_Conn, ServerWaitTime)

      Dim Cmd As New CRProcessCommand("ADMIN_REQUESTJOBPARAMETERS", CRProcessCommand.CRCommandState.OK)
      Dim Msg As New CRSimpleMessage(jw.ParameterFileName)
      Cmd.ObjectToProcess = Msg

      SWF.SendObject = Cmd
      SWF.SendOnShowDialog = True
      SWF.ExpectedReturnCommand = "PROCESSJOBPARAMETERS"
      ' ShowDialog is modal, so this call blocks; the reply is read from ReturnObject only after
      ' it returns.
      SWF.ShowDialog()

      If Not (SWF.TimedOutFlag) AndAlso Not (SWF.ReturnObject Is Nothing) Then
        If TypeOf (SWF.ReturnObject) Is CRProcessCommand Then
          If TypeOf CType(SWF.ReturnObject, CRProcessCommand).ObjectToProcess Is CRParametersCollection Then
            Status = CType(CType(SWF.ReturnObject, CRProcessCommand).ObjectToProcess, CRParametersCollection)
          End If
        End If
      End If


    Catch ex As Exception
      Throw ex
    Finally
      ' Reset, UnHookEvents and Dispose run whether the request succeeded or threw, so the wait
      ' form is released on every path.
      If Not (SWF Is Nothing) Then
        SWF.Reset(m_Conn, ServerWaitTime)
        SWF.UnHookEvents()
        SWF.Dispose()
        SWF = Nothing
      End If
    End Try

    Return Status
  End Function

#End Region

  ''' <summary>
  ''' Copies m_Parameters into a fresh five-column table and binds it to the grid. A size CInt
  ''' cannot convert, such as "abc", throws; the Catch shows the message, rows added so far stay in
  ''' the table, and the grid is not bound on that path.
  ''' </summary>
  Private Sub BuildDataTableFromParameters()

    Dim dc As DataColumn = Nothing
    Dim dr As DataRow = Nothing

    Try

      If m_Parameters Is Nothing Then
        m_Parameters = New SPParameterCollection
      End If

      m_ParametersDataTable = New DataTable

      dc = New DataColumn("PARAMETER_NAME", GetType(String))
      m_ParametersDataTable.Columns.Add(dc)

      dc = New DataColumn("PARAMETER_MODE", GetType(String))
      m_ParametersDataTable.Columns.Add(dc)

      dc = New DataColumn("DATA_TYPE", GetType(String))
      m_ParametersDataTable.Columns.Add(dc)

      dc = New DataColumn("PARAMETER_SIZE", GetType(Integer))
      m_ParametersDataTable.Columns.Add(dc)

      dc = New DataColumn("PARAMETER_VALUE", GetType(String))
      m_ParametersDataTable.Columns.Add(dc)

      Dim p As SPParameter
      For Each p In m_Parameters

        dr = m_ParametersDataTable.NewRow

        dr("PARAMETER_NAME") = p.ParameterName
        dr("PARAMETER_MODE") = p.ParameterMode
        dr("DATA_TYPE") = p.ParameterType


        ' The "0" is written back into the SPParameter itself, so the caller's object changes too,
        ' not only the grid row.
        If p.ParameterSize Is Nothing Then
          p.ParameterSize = "0"
        End If

        ' CInt on the text size: "12" gives 12 and "0" gives 0.
        dr("PARAMETER_SIZE") = CInt(p.ParameterSize)

        dr("PARAMETER_VALUE") = p.ParameterValue

        m_ParametersDataTable.Rows.Add(dr)

      Next

      ug.DataSource = m_ParametersDataTable
      ug.Refresh()

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
    End Try

  End Sub


  ''' <summary>
  ''' Rebuilds the grid rows from server metadata pDt while carrying over values the user already
  ''' has. Nonblank values are saved by name, the table is emptied, and each metadata row becomes a
  ''' new grid row whose value is restored when its name was saved. Errors are shown in a message
  ''' box rather than thrown.
  ''' </summary>
  Private Sub SyncParametersDataTable(ByVal pDt As DataTable)
    Try

      'put the current list of values into a hash
      Dim hsCurrentParameters As New Hashtable
      ' Only rows whose value is nonblank after trimming are remembered, so a value of "  " is
      ' dropped. Hashtable.Add throws on a second row with the same name and a value; the Catch
      ' then reports it before Rows.Clear runs, leaving the table as it was.
      For Each oldrow As DataRow In m_ParametersDataTable.Rows
        Dim ParameterName As String = ""
        Dim Value As String = ""

        If Not (IsDBNull(oldrow("PARAMETER_NAME"))) Then
          ParameterName = CStr(oldrow("PARAMETER_NAME"))
        End If

        If Not (IsDBNull(oldrow("PARAMETER_VALUE"))) Then
          Value = CStr(oldrow("PARAMETER_VALUE"))
        End If

        If Not Value Is Nothing AndAlso Not Value.Trim = "" Then
          Dim p As New SPParameter()
          p.ParameterName = ParameterName
          p.ParameterValue = Value
          hsCurrentParameters.Add(ParameterName, p)
        End If
      Next

      'clean out the data table for the new information
      m_ParametersDataTable.Rows.Clear()

      ' Branch for TDSPCRObjectIcon: name, mode and type are read from columns of the same names;
      ' a missing mode becomes "I" and a missing type "String".
      If TypeOf m_Object Is TDSPCRObjectIcon Then

        'fill the params from the hashes
        For Each row As DataRow In pDt.Rows

          Dim dr As DataRow = m_ParametersDataTable.NewRow()

          If Not (IsDBNull(row("PARAMETER_NAME"))) Then
            dr("PARAMETER_NAME") = row("PARAMETER_NAME")
          Else
            dr("PARAMETER_NAME") = ""
          End If

          If Not (IsDBNull(row("PARAMETER_MODE"))) Then
            dr("PARAMETER_MODE") = row("PARAMETER_MODE")
          Else
            dr("PARAMETER_MODE") = "I"
          End If

          If Not (IsDBNull(row("DATA_TYPE"))) Then
            dr("DATA_TYPE") = row("DATA_TYPE")
          Else
            dr("DATA_TYPE") = "String"
          End If

          Dim intCharMaxLen As Integer = 0
          If Not (IsDBNull(row("CHARACTER_MAXIMUM_LENGTH"))) Then
            intCharMaxLen = CInt(row("CHARACTER_MAXIMUM_LENGTH"))
          End If

          Dim intNumPrec As Integer = 0
          If Not (IsDBNull(row("NUMERIC_PRECISION"))) Then
            intNumPrec = CInt(row("NUMERIC_PRECISION"))
          End If

          Dim intNumScale As Integer = 0
          If Not (IsDBNull(row("NUMERIC_SCALE"))) Then
            intNumScale = CInt(row("NUMERIC_SCALE"))
          End If

          Dim intTotalSize As Integer
          intTotalSize = intNumPrec + intTotalSize

          ' Both lengths zero gives 23; otherwise the larger of character length and precision is
          ' used. Example: character length 0 and precision 10 gives 10; 30 and 0 gives 30; 0 and
          ' 0 gives 23.
          If intCharMaxLen = 0 And intNumPrec = 0 Then
            dr("PARAMETER_SIZE") = 23
          Else
            If intCharMaxLen >= intNumPrec Then
              dr("PARAMETER_SIZE") = intCharMaxLen
            Else
              'need to make sure we don't end up with something screwy for the size...
              If intNumPrec <= 0 Then
                intNumPrec = 23
              End If
              dr("PARAMETER_SIZE") = intNumPrec
            End If
          End If

          'see if the param exists in the current params.  If so, use that value
          Dim p As SPParameter = CType(hsCurrentParameters(row("PARAMETER_NAME")), SPParameter)
          ' The lookup uses the metadata row's raw name. Hashtable keys compare exactly, so a name
          ' differing only in case, or a DBNull name, finds no saved value.
          If Not (p Is Nothing) Then
            dr("PARAMETER_VALUE") = p.ParameterValue
          End If

          m_ParametersDataTable.Rows.Add(dr)

        Next

      End If

      ' Branch for DB2SPCRObjectIcon: the name comes from COLUMN_NAME, the mode from
      ' COLUMN_TYPE_NAME and the type from FRAMEWORK_TYPE.
      If TypeOf m_Object Is DB2SPCRObjectIcon Then

        For Each row As DataRow In pDt.Rows

          Dim dr As DataRow = m_ParametersDataTable.NewRow()

          If Not (IsDBNull(row("COLUMN_NAME"))) Then
            dr("PARAMETER_NAME") = row("COLUMN_NAME")
          Else
            dr("PARAMETER_NAME") = ""
          End If

          If Not (IsDBNull(row("COLUMN_TYPE_NAME"))) Then
            Dim Mode As String = CStr(row("COLUMN_TYPE_NAME"))
            ' Compared upper-cased, so "sql_param_output" also maps to "O"; every other value
            ' becomes "I".
            Select Case Mode.ToUpper
              Case "SQL_PARAM_INPUT"
                dr("PARAMETER_MODE") = "I"
              Case "SQL_PARAM_OUTPUT"
                dr("PARAMETER_MODE") = "O"
              Case Else
                dr("PARAMETER_MODE") = "I"
            End Select
          Else
            dr("PARAMETER_MODE") = "I"
          End If

          If Not (IsDBNull(row("FRAMEWORK_TYPE"))) Then
            dr("DATA_TYPE") = row("FRAMEWORK_TYPE")
          Else
            dr("DATA_TYPE") = "String"
          End If

          Dim intCharMaxLen As Integer = 0
          If Not (IsDBNull(row("COLUMN_SIZE"))) Then
            intCharMaxLen = CInt(row("COLUMN_SIZE"))
          End If

          Dim intNumPrec As Integer = 0
          If Not (IsDBNull(row("DECIMAL_DIGITS"))) Then
            intNumPrec = CInt(row("DECIMAL_DIGITS"))
          End If

          Dim intNumScale As Integer = 0
          If Not (IsDBNull(row("NUM_PREC_RADIX"))) Then
            intNumScale = CInt(row("NUM_PREC_RADIX"))
          End If

          Dim intTotalSize As Integer = intCharMaxLen + intNumPrec

          ' Unlike the first branch, the size is COLUMN_SIZE alone, and DECIMAL_DIGITS matters
          ' only for the both-zero test. Example: 10 and 2 gives 10; 0 and 0 gives 23.
          If intCharMaxLen = 0 And intNumPrec = 0 Then
            dr("PARAMETER_SIZE") = 23
          Else
            dr("PARAMETER_SIZE") = intCharMaxLen
          End If

          'see if the param exists in the current params.  If so, use that value
          Dim p As SPParameter = CType(hsCurrentParameters(dr("PARAMETER_NAME")), SPParameter)
          ' This lookup uses the name already written to dr, so a DBNull name is looked up as an
          ' empty string.
          If Not (p Is Nothing) Then
            dr("PARAMETER_VALUE") = p.ParameterValue
          End If

          m_ParametersDataTable.Rows.Add(dr)

        Next

      End If

      ' Branch for NZSPCRObjectIcon: mode is always "I", the type comes from TYPE_NAME, and the
      ' size follows the same rule as the previous branch, using CHARACTER_MAXIMUM_LENGTH.
      If TypeOf m_Object Is NZSPCRObjectIcon Then

        'fill the params from the hashes
        For Each row As DataRow In pDt.Rows

          Dim dr As DataRow = m_ParametersDataTable.NewRow()

          If Not (IsDBNull(row("PARAMETER_NAME"))) Then
            dr("PARAMETER_NAME") = row("PARAMETER_NAME")
          Else
            dr("PARAMETER_NAME") = ""
          End If

          dr("PARAMETER_MODE") = "I"

          If Not (IsDBNull(row("TYPE_NAME"))) Then
            dr("DATA_TYPE") = row("TYPE_NAME")
          Else
            dr("DATA_TYPE") = "String"
          End If

          Dim intCharMaxLen As Integer = 0
          If Not (IsDBNull(row("CHARACTER_MAXIMUM_LENGTH"))) Then
            intCharMaxLen = CInt(row("CHARACTER_MAXIMUM_LENGTH"))
          End If

          Dim intNumPrec As Integer = 0
          If Not (IsDBNull(row("NUMERIC_PRECISION"))) Then
            intNumPrec = CInt(row("NUMERIC_PRECISION"))
          End If

          Dim intNumScale As Integer = 0
          If Not (IsDBNull(row("NUMERIC_SCALE"))) Then
            intNumScale = CInt(row("NUMERIC_SCALE"))
          End If

          Dim intTotalSize As Integer = intCharMaxLen + intNumPrec

          If intCharMaxLen = 0 And intNumPrec = 0 Then
            dr("PARAMETER_SIZE") = 23
          Else
            dr("PARAMETER_SIZE") = intCharMaxLen
          End If

          'see if the param exists in the current params.  If so, use that value
          Dim p As SPParameter = CType(hsCurrentParameters(row("PARAMETER_NAME")), SPParameter)
          If Not (p Is Nothing) Then
            dr("PARAMETER_VALUE") = p.ParameterValue
          End If

          m_ParametersDataTable.Rows.Add(dr)

        Next


      End If

      ug.DataSource = m_ParametersDataTable
      ug.Refresh()

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
    End Try

  End Sub

  ''' <summary>
  ''' Empties m_Parameters and refills it with one SPParameter per grid row, in grid order. DBNull
  ''' cells fall back to "I", "String", Nothing and "0", and the size is stored as text, so 23
  ''' becomes "23". There is no Try here: a failure propagates to btnOK_Click, leaving Status False,
  ''' the form open and m_Parameters possibly already cleared.
  ''' </summary>
  Private Sub SyncParametersWithObject()

    m_Parameters.Clear()

    For Each oldrow As DataRow In m_ParametersDataTable.Rows
      Dim param As New SPParameter

      If Not (IsDBNull(oldrow("PARAMETER_NAME"))) Then
        param.ParameterName = CStr(oldrow("PARAMETER_NAME"))
      Else
        param.ParameterName = ""
      End If

      If Not (IsDBNull(oldrow("PARAMETER_MODE"))) Then
        param.ParameterMode = CStr(oldrow("PARAMETER_MODE"))
      Else
        param.ParameterMode = "I"
      End If

      If Not (IsDBNull(oldrow("DATA_TYPE"))) Then
        param.ParameterType = CStr(oldrow("DATA_TYPE"))
      Else
        param.ParameterType = "String"
      End If

      If Not (IsDBNull(oldrow("PARAMETER_VALUE"))) Then
        param.ParameterValue = CStr(oldrow("PARAMETER_VALUE"))
      Else
        param.ParameterValue = Nothing
      End If

      If Not (IsDBNull(oldrow("PARAMETER_SIZE"))) Then
        param.ParameterSize = oldrow("PARAMETER_SIZE").ToString
      Else
        param.ParameterSize = "0"
      End If

      m_Parameters.Add(param)
    Next

  End Sub

#Region " Parameters Retrieving "

  ''' <summary>
  ''' Sends the connection string with the schema in UDF1 and the procedure name in UDF2, waits
  ''' modally, and when the reply carries a DataTable merges it through SyncParametersDataTable. A
  ''' timeout or any other reply leaves the grid as Load built it; errors are shown in a message box
  ''' rather than thrown.
  ''' </summary>
  Private Sub SyncParametersFromDatabase()

    Dim SWF As CRSendAndWaitForm = Nothing

    Try

      Timer1.Enabled = False

      SWF = New CRSendAndWaitForm(m_Conn, ServerWaitTime)

      Dim Msg As New CRSimpleMessage(m_ConnectString)

      Msg.UDF1 = m_Schema
      Msg.UDF2 = m_Procedure

      Dim Cmd As CRProcessCommand

      ' The command here and the expected reply below are chosen by the same runtime type tests on
      ' m_Object. Supporting another type means extending both sets of tests and
      ' SyncParametersDataTable together.
      If TypeOf m_Object Is TDSPCRObjectIcon Then
        Cmd = New CRProcessCommand("ADMIN_REQUESTTERADATAPROCEDUREPARAMS", CRProcessCommand.CRCommandState.OK)
      End If

      If TypeOf m_Object Is DB2SPCRObjectIcon Then
        Cmd = New CRProcessCommand("ADMIN_REQUESTDB2PROCEDUREPARAMS", CRProcessCommand.CRCommandState.OK)
      End If

      If TypeOf m_Object Is NZSPCRObjectIcon Then
        Cmd = New CRProcessCommand("ADMIN_REQUESTOLEDBPROCEDUREPARAMS", CRProcessCommand.CRCommandState.OK)
      End If

      Cmd.ObjectToProcess = Msg

      SWF.SendObject = Cmd
      SWF.SendOnShowDialog = True
      If TypeOf m_Object Is TDSPCRObjectIcon Then
        SWF.ExpectedReturnCommand = "PROCESSREQUESTTERADATAPROCEDUREPARAMS"
      End If

      If TypeOf m_Object Is DB2SPCRObjectIcon Then
        SWF.ExpectedReturnCommand = "PROCESSREQUESTDB2PROCEDUREPARAMS"
      End If

      If TypeOf m_Object Is NZSPCRObjectIcon Then
        SWF.ExpectedReturnCommand = "PROCESSREQUESTOLEDBPROCEDUREPARAMS"
      End If

      SWF.ShowDialog()

      If Not (SWF.TimedOutFlag) AndAlso Not (SWF.ReturnObject Is Nothing) Then
        If TypeOf (SWF.ReturnObject) Is CRProcessCommand Then
          If TypeOf CType(SWF.ReturnObject, CRProcessCommand).ObjectToProcess Is DataTable Then

            Dim dt As DataTable = CType(CType(SWF.ReturnObject, CRProcessCommand).ObjectToProcess, DataTable)
            SyncParametersDataTable(dt)

          End If
        End If
      End If


    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
    Finally
      If Not (SWF Is Nothing) Then
        SWF.Reset(m_Conn, ServerWaitTime)
        SWF.UnHookEvents()
        SWF.Dispose()
        SWF = Nothing
      End If
    End Try

  End Sub

#End Region

#Region " Grid Operations "

  ''' <summary>
  ''' Leaves edit mode, jumps to the first row, then reopens the editor there; any failure is
  ''' ignored.
  ''' </summary>
  Public Sub ParamsGotoFirstRow()
    Try
      ug.PerformAction(UltraGridAction.ExitEditMode, False, False)
      ug.PerformAction(UltraGridAction.FirstRowInGrid, False, False)
      ug.PerformAction(UltraGridAction.EnterEditMode, False, False)
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Same sequence as ParamsGotoFirstRow, moving to the last row.
  ''' </summary>
  Public Sub ParamsGotoLastRow()
    Try
      ug.PerformAction(UltraGridAction.ExitEditMode, False, False)
      ug.PerformAction(UltraGridAction.LastRowInGrid, False, False)
      ug.PerformAction(UltraGridAction.EnterEditMode, False, False)
    Catch ex As Exception

    End Try
  End Sub

#End Region

#Region " Grid Events "

  ''' <summary>
  ''' Only the size column is checked. An edit is rejected if it is Nothing, blank, non-numeric, or
  ''' converts to 0 or less. Note that CInt rounds first, so "0.4" becomes 0 and is rejected, while "1.5"
  ''' becomes 2 and is accepted.
  ''' </summary>
  Private Sub ug_BeforeCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles ug.BeforeCellUpdate
    Try
      ' With no active row the edit passes without any check.
      If Not ug.ActiveRow Is Nothing Then
        ' SIZE_COLUMN is 3 because PARAMETER_SIZE is the fourth column added in
        ' BuildDataTableFromParameters.
        If e.Cell.Column.Index = SIZE_COLUMN Then

          If e.NewValue Is Nothing Then
            MsgBox("Size cannot be empty", MsgBoxStyle.Information, "Validation")
            e.Cancel = True
            Exit Sub
          Else

            If e.NewValue.ToString.Trim = "" Then
              MsgBox("Size cannot be empty", MsgBoxStyle.Information, "Validation")
              e.Cancel = True
              Exit Sub
            Else
              If IsNumeric(e.NewValue.ToString.Trim) = False Then
                MsgBox("Size must be a numeric value", MsgBoxStyle.Information, "Validation")
                e.Cancel = True
                Exit Sub
              Else
                If CInt(e.NewValue.ToString.Trim) <= 0 Then
                  MsgBox("Size must be a numeric value and greater than 0 (zero)", MsgBoxStyle.Information, "Validation")
                  e.Cancel = True
                  Exit Sub
                End If
              End If
            End If
          End If

          e.Cancel = False
        End If
      End If
    Catch ex As Exception
      MsgBox("Cell Validation error: " & ex.Message, MsgBoxStyle.Information, "Validation")
    End Try
  End Sub

  ''' <summary>
  ''' Name, mode and type cells are Disabled, so only size and value can be edited. Columns are
  ''' looked up by name; if one is missing the lookup throws and the empty Catch skips the rest of
  ''' the setup.
  ''' </summary>
  Private Sub ug_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ug.InitializeLayout
    Dim width As Integer = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))
    Try

      e.Layout.Bands(0).Columns("PARAMETER_NAME").Header.Caption = "Parameter Name"
      e.Layout.Bands(0).Columns("PARAMETER_NAME").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
      e.Layout.Bands(0).Columns("PARAMETER_NAME").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
      e.Layout.Bands(0).Columns("PARAMETER_NAME").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
      e.Layout.Bands(0).Columns("PARAMETER_NAME").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
      e.Layout.Bands(0).Columns("PARAMETER_NAME").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
      e.Layout.Bands(0).Columns("PARAMETER_NAME").CellActivation = Activation.Disabled
      e.Layout.Bands(0).Columns("PARAMETER_NAME").Width = 200

      e.Layout.Bands(0).Columns("PARAMETER_MODE").Header.Caption = "Mode"
      e.Layout.Bands(0).Columns("PARAMETER_MODE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
      e.Layout.Bands(0).Columns("PARAMETER_MODE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
      e.Layout.Bands(0).Columns("PARAMETER_MODE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
      e.Layout.Bands(0).Columns("PARAMETER_MODE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
      e.Layout.Bands(0).Columns("PARAMETER_MODE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
      e.Layout.Bands(0).Columns("PARAMETER_MODE").CellActivation = Activation.Disabled
      e.Layout.Bands(0).Columns("PARAMETER_MODE").Width = 50


      e.Layout.Bands(0).Columns("DATA_TYPE").Header.Caption = "Type"
      e.Layout.Bands(0).Columns("DATA_TYPE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
      e.Layout.Bands(0).Columns("DATA_TYPE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
      e.Layout.Bands(0).Columns("DATA_TYPE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
      e.Layout.Bands(0).Columns("DATA_TYPE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
      e.Layout.Bands(0).Columns("DATA_TYPE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
      e.Layout.Bands(0).Columns("DATA_TYPE").CellActivation = Activation.Disabled
      e.Layout.Bands(0).Columns("DATA_TYPE").Width = 150


      e.Layout.Bands(0).Columns("PARAMETER_SIZE").Header.Caption = "Size"
      e.Layout.Bands(0).Columns("PARAMETER_SIZE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
      e.Layout.Bands(0).Columns("PARAMETER_SIZE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
      e.Layout.Bands(0).Columns("PARAMETER_SIZE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
      e.Layout.Bands(0).Columns("PARAMETER_SIZE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
      e.Layout.Bands(0).Columns("PARAMETER_SIZE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
      e.Layout.Bands(0).Columns("PARAMETER_SIZE").Width = 50


      e.Layout.Bands(0).Columns("PARAMETER_VALUE").Header.Caption = "Value"
      e.Layout.Bands(0).Columns("PARAMETER_VALUE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
      e.Layout.Bands(0).Columns("PARAMETER_VALUE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
      e.Layout.Bands(0).Columns("PARAMETER_VALUE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
      e.Layout.Bands(0).Columns("PARAMETER_VALUE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
      e.Layout.Bands(0).Columns("PARAMETER_VALUE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
      e.Layout.Bands(0).Columns("PARAMETER_VALUE").Width = 200

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Turns arrow, Home and End keys into cell-to-cell moves while editing: each move leaves edit
  ''' mode, moves, marks the key handled and reopens the editor on the new cell. Errors, such as
  ''' having no active cell for the selection test, are swallowed and the key is left to the grid.
  ''' </summary>
  Private Sub ug_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyDown
    Try

      Select Case e.KeyValue
        Case System.Windows.Forms.Keys.Home
          ' Home, End, Left and Right move between cells only when the whole text is selected.
          ' Example: text "abc" with SelLength 3 moves; with SelLength 0 the caret moves inside
          ' the cell instead. An empty cell has 0 = 0, so it always moves.
          If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then

            ug.PerformAction(UltraGridAction.ExitEditMode, False, False)
            ug.PerformAction(UltraGridAction.FirstCellInRow, False, False)
            e.Handled = True
            ug.PerformAction(UltraGridAction.EnterEditMode, False, False)

          End If
        Case System.Windows.Forms.Keys.End
          If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then

            ug.PerformAction(UltraGridAction.ExitEditMode, False, False)
            ug.PerformAction(UltraGridAction.LastCellInRow, False, False)
            e.Handled = True
            ug.PerformAction(UltraGridAction.EnterEditMode, False, False)

          End If
        ' Up and Down always move, whatever is selected.
        Case System.Windows.Forms.Keys.Up
          ug.PerformAction(UltraGridAction.ExitEditMode, False, False)
          ug.PerformAction(UltraGridAction.AboveCell, False, False)
          e.Handled = True
          ug.PerformAction(UltraGridAction.EnterEditMode, False, False)
        Case System.Windows.Forms.Keys.Down
          ug.PerformAction(UltraGridAction.ExitEditMode, False, False)
          ug.PerformAction(UltraGridAction.BelowCell, False, False)
          e.Handled = True
          ug.PerformAction(UltraGridAction.EnterEditMode, False, False)
        Case System.Windows.Forms.Keys.Right
          If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then

            ug.PerformAction(UltraGridAction.ExitEditMode, False, False)
            ug.PerformAction(UltraGridAction.NextCellByTab, False, False)
            e.Handled = True
            ug.PerformAction(UltraGridAction.EnterEditMode, False, False)

          End If
        Case System.Windows.Forms.Keys.Left
          If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then

            ug.PerformAction(UltraGridAction.ExitEditMode, False, False)
            ug.PerformAction(UltraGridAction.PrevCellByTab, False, False)
            e.Handled = True
            ug.PerformAction(UltraGridAction.EnterEditMode, False, False)

          End If
      End Select

    Catch ex As Exception

    End Try

  End Sub

  Private Sub ug_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyUp
    Try
      If e.KeyValue < 32 Then Exit Sub
      If ug.ActiveCell Is Nothing = False And ug.ActiveRow.Cells(NAME_COLUMN).Text <> "" Then
        If ug.ActiveCell.Row.HasNextSibling = False Then
        End If
      End If
    Catch ex As Exception

    End Try
  End Sub

#End Region

#Region " Timer Events "

  ''' <summary>
  ''' The second disable in Finally keeps the timer off even when the sync throws, so the request is
  ''' not retried by later ticks.
  ''' </summary>
  Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

    Timer1.Enabled = False


    Try
      SyncParametersFromDatabase()
    Catch ex As Exception

    Finally
      Timer1.Enabled = False
    End Try

  End Sub

#End Region

#Region " Button Events "

  ''' <summary>
  ''' Status becomes True only after the write-back succeeds; on an error the message is shown and
  ''' the form stays open.
  ''' </summary>
  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Try

      SyncParametersWithObject()

      m_Status = True
      Me.Close()
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
    End Try
  End Sub

  ''' <summary>
  ''' Closing with the window's own close button has the same effect, because Load already set
  ''' Status to False.
  ''' </summary>
  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    m_Status = False
    Me.Close()
  End Sub

#End Region

End Class

End Namespace
