' Stand-in for the WMI classes of System.Management, which Mono does not implement.
' It answers the WMI queries the project makes ("SELECT * FROM <class>") from this machine:
' /proc, /sys and the framework. Only the classes and properties the project reads are filled;
' a property the machine doesn't have reads as Nothing, as in WMI.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace System.Management

    Public Class ConnectionOptions
    End Class

    Public Class ManagementScope
        Public Sub New(ByVal path As String, ByVal options As ConnectionOptions)
        End Sub
    End Class

    Public Class ObjectQuery
        Public ReadOnly QueryString As String
        Public Sub New(ByVal query As String)
            QueryString = query
        End Sub
    End Class

    Public Class ManagementObject
        Private ReadOnly m_Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Dim value As Object = Nothing
                m_Values.TryGetValue(propertyName, value)
                Return value
            End Get
        End Property

        Friend Sub SetValue(ByVal propertyName As String, ByVal value As Object)
            m_Values(propertyName) = value
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable, IDisposable

        Friend ReadOnly Items As New List(Of ManagementObject)

        Public ReadOnly Property Count() As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Items.Clear()
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly m_Query As String

        Public Sub New(ByVal queryString As String)
            m_Query = queryString
        End Sub

        Public Sub New(ByVal scope As ManagementScope, ByVal query As ObjectQuery)
            m_Query = query.QueryString
        End Sub

        Public Sub Dispose()
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim m As Match = Regex.Match(m_Query, "\bFROM\s+(\w+)", RegexOptions.IgnoreCase)
            Dim result As New ManagementObjectCollection
            Select Case If(m.Success, m.Groups(1).Value.ToLowerInvariant(), "")
                Case "win32_process"
                    For Each p As String() In Processes()
                        result.Items.Add(Make("Name", p(1), "ProcessID", CInt(p(0)), "ParentProcessID", CInt(p(3))))
                    Next
                Case "win32_perfrawdata_perfproc_process"
                    Dim stamp As Long = DateTime.UtcNow.Ticks
                    Dim pageSize As Long = Environment.SystemPageSize
                    For Each p As String() In Processes()
                        ' utime + stime are clock ticks (1/100 s); WMI counts 100-nanosecond units
                        Dim cpu As Long = (CLng(p(13)) + CLng(p(14))) * 100000L
                        result.Items.Add(Make("IDProcess", CInt(p(0)), "WorkingSet", CLng(p(23)) * pageSize,
                                              "PercentProcessorTime", cpu, "Timestamp_Sys100NS", stamp))
                    Next
                Case "win32_operatingsystem"
                    result.Items.Add(Make("Caption", OsRelease("PRETTY_NAME"), "Version", ReadText("/proc/sys/kernel/osrelease"),
                                          "Manufacturer", OsRelease("NAME"), "csname", Environment.MachineName,
                                          "WindowsDirectory", Nothing, "SerialNumber", ReadText("/etc/machine-id")))
                Case "win32_computersystem"
                    result.Items.Add(Make("Manufacturer", ReadText("/sys/class/dmi/id/sys_vendor"), "model", ReadText("/sys/class/dmi/id/product_name"),
                                          "SystemType", If(Environment.Is64BitOperatingSystem, "x64-based PC", "X86-based PC"),
                                          "Domain", Environment.UserDomainName, "UserName", Environment.UserName))
                Case "win32_processor"
                    result.Items.Add(Make("Manufacturer", CpuInfo("vendor_id"), "Caption", CpuInfo("model name"),
                                          "MaxClockSpeed", CInt(Val(If(CpuInfo("cpu MHz"), "0")))))
                Case "win32_logicalmemoryconfiguration"
                    Dim total As Long = MemInfo("MemTotal"), swap As Long = MemInfo("SwapTotal")
                    result.Items.Add(Make("TotalPageFileSpace", swap, "TotalVirtualMemory", total + swap, "TotalPhysicalMemory", total))
                Case "win32_bios"
                    result.Items.Add(Make("Caption", ReadText("/sys/class/dmi/id/bios_vendor"), "version", ReadText("/sys/class/dmi/id/bios_version")))
                Case "win32_timezone"
                    result.Items.Add(Make("Caption", TimeZoneInfo.Local.DisplayName))
                Case "win32_networkadapter"
                    If Directory.Exists("/sys/class/net") Then
                        For Each dir As String In Directory.GetDirectories("/sys/class/net")
                            Dim mac As String = ReadText(Path.Combine(dir, "address"))
                            If mac = "00:00:00:00:00:00" Then mac = Nothing
                            result.Items.Add(Make("Name", Path.GetFileName(dir), "MACAddress", If(mac Is Nothing, Nothing, mac.ToUpperInvariant())))
                        Next
                    End If
            End Select
            Return result
        End Function

        Private Shared Function Make(ByVal ParamArray pairs As Object()) As ManagementObject
            Dim mo As New ManagementObject
            For i As Integer = 0 To pairs.Length - 2 Step 2
                mo.SetValue(CStr(pairs(i)), pairs(i + 1))
            Next
            Return mo
        End Function

        ''' <summary>The fields of /proc/[pid]/stat for each process: 0 pid, 1 name, 3 parent, 13 utime, 14 stime, 23 rss pages.</summary>
        Private Shared Function Processes() As List(Of String())
            Dim list As New List(Of String())
            For Each dir As String In Directory.GetDirectories("/proc")
                Dim pid As Integer
                If Not Integer.TryParse(Path.GetFileName(dir), pid) Then Continue For
                Dim stat As String = ReadText(Path.Combine(dir, "stat"))
                If stat Is Nothing Then Continue For
                Dim open As Integer = stat.IndexOf("("c), close As Integer = stat.LastIndexOf(")"c)
                Dim rest As String() = stat.Substring(close + 2).Split(" "c)
                Dim fields As New List(Of String) From {pid.ToString(), stat.Substring(open + 1, close - open - 1)}
                fields.AddRange(rest)
                list.Add(fields.ToArray())
            Next
            Return list
        End Function

        Private Shared Function ReadText(ByVal file As String) As String
            Try
                Return IO.File.ReadAllText(file).Trim()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Shared Function KeyValue(ByVal file As String, ByVal key As String, ByVal separator As Char) As String
            Dim text As String = ReadText(file)
            If text Is Nothing Then Return Nothing
            For Each line As String In text.Split(ControlChars.Lf)
                Dim at As Integer = line.IndexOf(separator)
                If at > 0 AndAlso line.Substring(0, at).Trim() = key Then Return line.Substring(at + 1).Trim().Trim(""""c)
            Next
            Return Nothing
        End Function

        Private Shared Function OsRelease(ByVal key As String) As String
            Return KeyValue("/etc/os-release", key, "="c)
        End Function

        Private Shared Function CpuInfo(ByVal key As String) As String
            Return KeyValue("/proc/cpuinfo", key, ":"c)
        End Function

        ''' <summary>A /proc/meminfo value in kilobytes, as WMI gives these sizes.</summary>
        Private Shared Function MemInfo(ByVal key As String) As Long
            Return CLng(Val(If(KeyValue("/proc/meminfo", key, ":"c), "0")))
        End Function
    End Class

End Namespace
