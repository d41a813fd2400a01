Imports System.Management 'For WMI information gathering
Imports System.Threading 'To allow a thread sleep between WMI calls
Imports System.Net
Imports System.Runtime.Serialization

''' <summary>
''' Gathers WMI data for the local machine. Process figures come from two timed samples, and
''' system details come back as one text block.
''' </summary>
Public Class ValviNorFunctions
    Private m_queryCollection As ManagementObjectCollection 'To hold the WMI query result set
    Private m_processColl As CRProcessInfoCollection 'To hold our process information
    Private m_SystemInfo As String 'To hold our system information
    Public ReadOnly Property ProcessCollection() As CRProcessInfoCollection
        Get
            QueryProcesses()
            Return m_processColl
        End Get
    End Property
    Public ReadOnly Property SystemInfo() As String
        Get
            m_SystemInfo = QuerySystemInfo()
            Return m_SystemInfo
        End Get
    End Property
    Public ReadOnly Property ActiveProcessCollection() As CRProcessInfoCollection
        Get
            QueryProcesses()
            'Rather than writing new code to duplicate our query
            'We will walk the process collection for any process
            'that has a CPU value > 0 and return that as our active 
            'process list
            Dim ActProcessC As New CRProcessInfoCollection
            Dim processInfo As CRProcessInfo
            For Each processInfo In m_processColl
                ' Only the CPU percent is checked here, so unlike GetDataTable this list can
                ' include entries with ID "0".
                If processInfo.processCPUPercent > 0 Then
                    ActProcessC.Add(processInfo)
                End If
            Next
            Return ActProcessC
        End Get
    End Property
    Public Enum ProcessScopes
        All = 0
        ActiveOnly = 1
    End Enum
    Public Function BuildSystemInfoObject() As CRSystemInfoObject
        Dim SystemObject As New CRSystemInfoObject

        ' This read runs the process query that GetDataTable below depends on, so the two
        ' lines must stay in this order.
        SystemObject.ProcessInformation = ProcessCollection 'All Processes
        SystemObject.ActiveProcessDataTable = GetDataTable(ProcessScopes.ActiveOnly) 'Active processes only.  Same as default GetDataTable()
        SystemObject.SystemInformation = SystemInfo
        SystemObject.DNSName = UCase(Dns.GetHostName) 'Get the DNS name
        ' Only the first address returned for the host name is kept.
        SystemObject.IPAddress = Dns.GetHostByName(Dns.GetHostName()).AddressList(0).ToString 'Get an IP Address

        'Return our encapsulated object
        BuildSystemInfoObject = SystemObject
    End Function
    ''' <summary>
    ''' Returns a one-row DataTable: a "Processes" label column plus one Long column per process
    ''' name holding its CPU percent.
    ''' </summary>
    Public Function GetDataTable(Optional ByVal Scope As ProcessScopes = ProcessScopes.ActiveOnly) As Object
        'This function will return a table with one record containing all present processes
        'that have executed or are executing on the system since load up and their current
        'CPU values in "one row format".   This allows users to create datasets then add the
        'Table to the dataset form another one-row table which produces statistical information.
        'The end result being a one-record dataset that can be easily inserted into a DB table
        'that matches the structure of the dataset for statistics for a particular machine
        'for future querying, reporting and so on
        Dim ColCol As DataColumn
        Dim MachineRow As DataRow

        Dim dtsProcesses As New DataTable("Processes")    'To hold our data

        'Define our column layout
        ColCol = New DataColumn("Processes", GetType(String))
        dtsProcesses.Columns.Add(ColCol)

        Dim processInfo As CRProcessInfo
        'Create the column layout
        For Each processInfo In m_processColl
            If Scope = ProcessScopes.ActiveOnly Then
                'Create active columns only as we aren't obligated to collect
                'data on anything other than what's running right now
                If processInfo.processCPUPercent > 0 Then
                    If Not processInfo.processID = "0" Then
                        'The processes with CPU Values have .Name values and .ProcessID value of
                        'nonzero.   The processes with identical names but with a .ProcessID value
                        'of 0 and Name non zero have the accumulated CPU activity since the system
                        'booted.
                        Try
                            ' Adding a column whose name already exists throws, and the empty
                            ' Catch swallows it. Only the first process with each name creates
                            ' a column.
                            ColCol = New DataColumn(processInfo.processName, GetType(Long))
                            dtsProcesses.Columns.Add(ColCol)
                        Catch
                            'Several active processes can share a name; keep the first column
                        End Try
                    End If
                End If
            Else
                If Not processInfo.processID = "0" Then
                    Try 'Keep adding columns until we run out of new processes then continue
                        ColCol = New DataColumn(processInfo.processName, GetType(Long))
                        dtsProcesses.Columns.Add(ColCol)
                    Catch
                        'Ignore the collections exception since there can be no duplicate column names
                        'and ProcessID distinguishes processes with the same name, i.e, IExplorer.
                    End Try
                End If
            End If
        Next

        'Once we have the column layout set, add a row of data
        MachineRow = dtsProcesses.NewRow
        ' Fills the label column, because every other column holds a per-process number.
        MachineRow.Item("Processes") = "Server Processes" 'Just to have something in the column that represents the total machine performance.

        'Take the data from the Process collection and add it to the row
        'for each column (Process) until done
        For Each processInfo In m_processColl
            If Scope = ProcessScopes.ActiveOnly Then
                If processInfo.processCPUPercent > 0 Then
                    If Not processInfo.processID = "0" Then
                        ' Values are stored by name, so among active processes sharing a name
                        ' the last one in the collection supplies the value. Its Double
                        ' percent is rounded into the Long column, e.g. 2.6 becomes 3.
                        MachineRow.Item(processInfo.processName) = processInfo.processCPUPercent
                    End If
                End If
            Else
                If Not processInfo.processID = "0" Then
                    MachineRow.Item(processInfo.processName) = processInfo.processCPUPercent
                End If
            End If

        Next

        'Add the row to the table and return it
        dtsProcesses.Rows.Add(MachineRow)
        Return dtsProcesses
    End Function
    Public Sub QueryProcesses()

        ' A new collection is built each time, so a collection that ProcessCollection handed out
        ' earlier keeps its data.
        If Not m_processColl Is Nothing Then
            m_processColl = Nothing
        End If
        m_processColl = New CRProcessInfoCollection 'We will hold the process information in this Collection object

        'Query the system and pick up process information for each individual process
        m_queryCollection = getWMICollection("SELECT * FROM Win32_Process")

        'This WMI query returns ALL processes executed or executing since the system 
        'was last booted so there will be duplication of process names as processes 
        'get executed more than once.
        'The WMI .ProcessID property is a unique value and is the same for every other Win32 class
        'that shares and cross references processes
        Dim objItem As ManagementObject
        For Each objItem In wmiItems(m_queryCollection)
            Dim crpi As New CRProcessInfo()
            crpi.processName = objItem.Item("Name")
            'Each process has a unique numeric identifier assigned to it
            'This is used to obtain the CPU time information for this machine
            crpi.processID = objItem.Item("ProcessID").ToString
            crpi.processParentID = objItem.Item("ParentProcessID").ToString
            'Add it to the collection
            m_processColl.Add(crpi)
        Next
        'Now we have a collection of processes but no CPU information on them
        'To compute the CPU percent for each process, we have to sample the
        'the clock and CPU cycles twice with a delay in-between each pass
        m_queryCollection = getWMICollection("SELECT * FROM Win32_PerfRawData_PerfProc_Process")
        Dim N1, N2, C, D1, D2 As Long

        For Each objItem In wmiItems(m_queryCollection)
            C = Long.Parse(objItem("WorkingSet").ToString)
            ' With a Long operand, / is floating division converted back with rounding, not
            ' truncation. Example: 10,000 bytes gives 9.77, stored as 10.
            C /= 1024 'Convert bytes to Kb 
            N1 = Long.Parse(objItem("PercentProcessorTime").ToString)
            'Get the current system "quantum" for timekeeping purposes
            'A "tick" is an increment of the system clock
            D1 = Long.Parse(objItem("Timestamp_Sys100NS").ToString)
            ' IDProcess matches the ProcessID read from Win32_Process, which is what joins the
            ' perf rows to the process entries.
            Dim CollKey As String = objItem("IDProcess").ToString
            m_processColl.SetCPUAndMemory1(CollKey, C, N1, D1)   'Set the information using IdProcess as the key
        Next
        ' The one-second gap is the sampling interval. Every call to QueryProcesses, and so
        ' every read of ProcessCollection or ActiveProcessCollection, blocks at least this
        ' long.
        Thread.Sleep(1000) 'Sleep for one second...let some system ticks and processes consume some cpu time
        m_queryCollection = getWMICollection("SELECT * FROM Win32_PerfRawData_PerfProc_Process") 'Re-Query
        For Each objItem In wmiItems(m_queryCollection)
            C = Long.Parse(objItem("WorkingSet").ToString)
            C /= 1024 'Convert bytes to Kb 
            'Get current percent processor time
            N2 = Long.Parse(objItem("PercentProcessorTime").ToString)
            'Get the current system "quantum" for timekeeping purposes
            'A "tick" is an increment of the system clock
            D2 = Long.Parse(objItem("Timestamp_Sys100NS").ToString)
            Dim CollKey As String = objItem("IDProcess").ToString
            m_processColl.SetCPUAndMemory2(CollKey, C, N2, D2)   'Set the information using IdProcess as the key
        Next
        'Now we have the two samples, compute the cpu percent using the sample differences
        'Cpu % = (Process Sample Differentials/System Sample Differentials) * 100%
        Dim processInfo As CRProcessInfo
        Dim TotalCPU As Double
        For Each processInfo In m_processColl
            ' Equal timestamps, such as both left at the constructor's 0, give no interval to
            ' divide by, so the percent stays 0 rather than raising a divide-by-zero.
            If processInfo.D2 - processInfo.D1 = 0 Then
                processInfo.processCPUPercent = 0
            Else
                ' Raw PercentProcessorTime and Timestamp_Sys100NS both count 100-nanosecond
                ' units, so their ratio is a share of one CPU. Example: N2 - N1 = 2,500,000
                ' over D2 - D1 = 10,000,000 gives 25%.
                processInfo.processCPUPercent = (processInfo.N2 - processInfo.N1) / (processInfo.D2 - processInfo.D1) * 100
                ' Rows with ID "0" are left out of the total. "0" is also the key that
                ' receives the idle figure below.
                If processInfo.processID <> "0" Then TotalCPU += processInfo.processCPUPercent
            End If
        Next
        'Add in the 'System Idle Time' artificial process by computing how much CPU is idle
        Dim SystemIdleTime As Long
        ' Assigning to a Long rounds rather than truncates. Example: TotalCPU 12.6 leaves
        ' 87.4, stored as 87.
        SystemIdleTime = 100 - TotalCPU 'Take a hundred which represents 100 percent of available CPU time and subtract the total Process CPU usage from 100 to get 
        'The amount of CPU being idled by the OS.
        If SystemIdleTime < 0 Then SystemIdleTime = 0
        ' Idle time is keyed under ID "0", and GetDataTable skips ID "0", so idle never
        ' becomes a table column.
        m_processColl.SetSystemIdleTime("0", SystemIdleTime)

    End Sub
    Private Function getWMICollection(ByVal stringQuery As String) As ManagementObjectCollection
        Dim wmiCollection As ManagementObjectCollection = Nothing
        If Not m_queryCollection Is Nothing Then
            m_queryCollection.Dispose()
            m_queryCollection = Nothing
        End If
        ' Always queries the local machine's root\cimv2 namespace with default connection
        ' options.
        Dim wmiScopeString As String = "\\localhost\root\cimv2"
        Dim wc As ConnectionOptions = New ConnectionOptions
        Dim wmiscope As ManagementScope = New ManagementScope(wmiScopeString, wc)
        Dim wmiQuery As ObjectQuery = New ObjectQuery(stringQuery)
        Dim wmiSearcher As ManagementObjectSearcher = New ManagementObjectSearcher(wmiscope, wmiQuery)

        Try
            ' When Get throws, the message is shown in a dialog and Nothing is returned to the
            ' caller.
            wmiCollection = wmiSearcher.Get()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        wmiSearcher.Dispose()
        Return wmiCollection
    End Function
    Private Function wmiItems(ByVal coll As ManagementObjectCollection) As IEnumerable
        If coll Is Nothing Then Return New ManagementObject() {}
        Return coll
    End Function
    Private Function QuerySystemInfo() As String
        Dim output As String
        Dim returnString As String
        Dim newLine As String = Environment.NewLine
        Dim result As Double
        Dim strInfoDisplay As New Text.StringBuilder()
        'OK, what's the current OS & version being used?
        'Use the WMI API to get the information
        Dim objItem As ManagementObject
        'Get Operating System information
        m_queryCollection = getWMICollection("SELECT * FROM Win32_OperatingSystem")

        For Each objItem In wmiItems(m_queryCollection)
            ' Each property gets its own Try, so a failed read skips only that line and the
            ' rest of the section is still written.
            Try
                strInfoDisplay.Append("Operating System: " + objItem("Caption") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("Version: " + objItem("Version") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("Manufacturer: " + objItem("Manufacturer") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("Computer Name: " + objItem("csname") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("Windows Directory: " + objItem("WindowsDirectory") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("Serial Number: " + objItem("SerialNumber") + newLine)
            Catch
            End Try
            ' The blank line separates this WMI section from the next one in the returned
            ' text.
            strInfoDisplay.Append(newLine)
        Next
        'Get Computer information
        m_queryCollection = getWMICollection("SELECT * FROM Win32_ComputerSystem")

        For Each objItem In wmiItems(m_queryCollection)
            Try
                strInfoDisplay.Append("Computer Manufacturer: " + objItem("Manufacturer") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("Computer Model: " + objItem("model") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("System Type: " + objItem("SystemType") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("Domain: " + objItem("Domain") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("User Name: " + objItem("UserName") + newLine)
            Catch
            End Try
            strInfoDisplay.Append(newLine)
        Next
        'Get Processor information
        m_queryCollection = getWMICollection("SELECT * FROM Win32_processor")

        For Each objItem In wmiItems(m_queryCollection)
            Try
                strInfoDisplay.Append("Manufacturer: " + objItem("Manufacturer") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("Computer Processor: " + objItem("Caption") + newLine)
            Catch
            End Try
            Try
                ' MaxClockSpeed is in MHz. Example: 933 gives "933 Mhz" and 2400 gives "2.4
                ' Ghz".
                If Int32.Parse(objItem("MaxClockSpeed").ToString) < 1000 Then
                    output = Int32.Parse(objItem("MaxClockSpeed").ToString) & " Mhz"
                Else
                    output = Int32.Parse(objItem("MaxClockSpeed").ToString) / 1000 & " Ghz"
                End If
                strInfoDisplay.Append("CPU Speed: " + output + newLine)
            Catch
            End Try
            strInfoDisplay.Append(newLine)
        Next
        'Get Logical Memory Configuration information
        m_queryCollection = getWMICollection("SELECT * FROM Win32_LogicalMemoryConfiguration")

        For Each objItem In wmiItems(m_queryCollection)
            Try
                ' The raw value, in kilobytes, is divided by 1024 and labelled M. Format with "###,##0"
                ' rounds to a whole number with group separators. Example: 2,097,152 gives
                ' "2,048M".
                result = Long.Parse(objItem("TotalPageFileSpace").ToString) / 1024
                output = Format(result, "###,##0") + "M"
                strInfoDisplay.Append("Total Page File Space: " + output + newLine)
            Catch
            End Try
            Try
                result = Long.Parse(objItem("TotalVirtualMemory").ToString) / 1024
                output = Format(result, "###,##0") + "M"
                strInfoDisplay.Append("Total Virtual Memory: " + output + newLine)
            Catch
            End Try
            Try
                result = Long.Parse(objItem("TotalPhysicalMemory").ToString) / 1024
                output = Format(result, "###,##0") + "M"
                strInfoDisplay.Append("Total Physical Memory: " + output + newLine)
            Catch
            End Try
            strInfoDisplay.Append(newLine)
        Next
        'Get BIOS information
        m_queryCollection = getWMICollection("SELECT * FROM Win32_bios")

        For Each objItem In wmiItems(m_queryCollection)
            Try
                strInfoDisplay.Append("BIOS: " + objItem("Caption") + newLine)
            Catch
            End Try
            Try
                strInfoDisplay.Append("BIOS Version: " + objItem("version") + newLine)
            Catch
            End Try
            strInfoDisplay.Append(newLine)
        Next
        'Get Timezone information
        m_queryCollection = getWMICollection("SELECT * FROM Win32_timezone")

        For Each objItem In wmiItems(m_queryCollection)
            Try
                strInfoDisplay.Append("Time Zone: " + objItem("Caption") + newLine)
            Catch
            End Try
            strInfoDisplay.Append(newLine)
        Next
        'Return our collected information as a text string
        returnString = strInfoDisplay.ToString
        Return returnString

    End Function
    ''' <summary>
    ''' Disposes the last WMI result and drops the process data. A later GetDataTable needs a
    ''' fresh query first.
    ''' </summary>
    Public Sub Cleanup()
        If Not m_queryCollection Is Nothing Then
            m_queryCollection.Dispose()
            m_queryCollection = Nothing
        End If
        If Not m_processColl Is Nothing Then
            m_processColl = Nothing
        End If
    End Sub
End Class
<Serializable()> Public Class CRProcessInfo
    Implements ISerializable
    Public processName As String = ""
    Public processID As String = ""
    Public processParentID As String = ""
    ''' <summary>
    ''' N holds PercentProcessorTime and D holds Timestamp_Sys100NS. Suffix 1 is the first
    ''' sample and 2 is the one taken after the pause.
    ''' </summary>
    Public N1, N2, D1, D2 As Long 'Process counters used to compute the current process cpu time
    Public processCPUPercent As Double = 0
    Public processBytes As Long = 0 'Process size in kBytes
    Public Sub New()
        N1 = 0
        N2 = 0
        D1 = 0
        D2 = 0
    End Sub
    ''' <summary>
    ''' Each field is read on its own, so a stream missing a field still loads the rest. Missing
    ''' strings become Nothing, not the "" set by the field initializers.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            processName = info.GetValue("processName", GetType(String))
        Catch ex As Exception
            processName = Nothing
        End Try
        Try
            processID = info.GetValue("processID", GetType(String))
        Catch ex As Exception
            processID = Nothing
        End Try
        Try
            processParentID = info.GetValue("processParentID", GetType(String))
        Catch ex As Exception
            processParentID = Nothing
        End Try
        Try
            N1 = info.GetValue("N1", GetType(Long))
        Catch ex As Exception
            N1 = 0
        End Try
        Try
            N2 = info.GetValue("N2", GetType(Long))
        Catch ex As Exception
            N2 = 0
        End Try
        Try
            D1 = info.GetValue("D1", GetType(Long))
        Catch ex As Exception
            D1 = 0
        End Try
        Try
            D2 = info.GetValue("D2", GetType(Long))
        Catch ex As Exception
            D2 = 0
        End Try
        Try
            processCPUPercent = CDbl(info.GetValue("processCPUPercent", GetType(Double)))
        Catch ex As Exception
            processCPUPercent = 0
        End Try
        Try
            processBytes = info.GetValue("processBytes", GetType(Long))
        Catch ex As Exception
            processBytes = 0
        End Try
    End Sub
    ''' <summary>
    ''' The key names written here must match the ones read by the deserializing constructor.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("processName", processName)
        info.AddValue("processID", processID)
        info.AddValue("processParentID", processParentID)
        info.AddValue("N1", N1)
        info.AddValue("N2", N2)
        info.AddValue("D1", D1)
        info.AddValue("D2", D2)
        info.AddValue("processCPUPercent", processCPUPercent)
        info.AddValue("processBytes", processBytes)
    End Sub
End Class
