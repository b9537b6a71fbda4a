' Part of the System.Management stand-in: answers the WQL the code sends (SELECT props FROM class
' [WHERE ...]) from this machine's real state: /proc, mounts, /sys/class/net, os-release, the
' services under /etc/init.d (driven by `service`). Methods: StartService, StopService, Terminate.
Imports System.IO
Imports System.Text.RegularExpressions

Friend Module Wql

    Function Run(ByVal query As String) As List(Of ManagementObject)
        Dim m As Match = Regex.Match(query, "^\s*SELECT\s+(.+?)\s+FROM\s+(\w+)(?:\s+WHERE\s+(.+?))?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not m.Success Then Throw New ManagementException("Invalid query")
        Dim rows As List(Of ManagementObject)
        Select Case m.Groups(2).Value.ToLowerInvariant()
            Case "win32_process" : rows = Processes()
            Case "win32_service" : rows = Services()
            Case "win32_logicaldisk" : rows = LogicalDisks()
            Case "win32_networkadapter" : rows = NetworkAdapters()
            Case "win32_perfrawdata_tcpip_networkinterface" : rows = NetworkCounters()
            Case "win32_computersystem" : rows = ComputerSystem()
            Case "win32_operatingsystem" : rows = OperatingSystem()
            Case "win32_processor" : rows = Processor()
            Case Else : Throw New ManagementException("Invalid class")
        End Select
        If m.Groups(3).Success Then
            Dim p As New Parser(m.Groups(3).Value)
            Dim where As Func(Of ManagementBaseObject, Boolean) = p.ParseOr()
            If p.Peek() IsNot Nothing Then Throw New ManagementException("Invalid query")
            rows = rows.FindAll(Function(r) where(r))
        End If
        Dim props As String = m.Groups(1).Value.Trim()
        If props <> "*" Then
            Dim keep As New HashSet(Of String)(props.Split(","c).Select(Function(s) s.Trim()), StringComparer.OrdinalIgnoreCase)
            For Each r As ManagementObject In rows
                For Each name As String In r.Properties.Items.Keys.ToList()
                    If Not keep.Contains(name) Then r.Properties.Items.Remove(name)
                Next
            Next
        End If
        Return rows
    End Function

    ''' <summary>Runs a method of a Win32_Service or Win32_Process row; returns the WMI return code.</summary>
    Function Invoke(ByVal target As ManagementObject, ByVal methodName As String) As Object
        Select Case target.ClassName & "." & methodName.ToLowerInvariant()
            Case "Win32_Service.startservice"
                If ServiceRunning(target.Key) Then Return 10UI
                Return If(Exec("service", target.Key & " start") = 0, 0UI, 8UI)
            Case "Win32_Service.stopservice"
                If Not ServiceRunning(target.Key) Then Return 5UI
                Return If(Exec("service", target.Key & " stop") = 0, 0UI, 8UI)
            Case "Win32_Process.terminate"
                Try
                    Diagnostics.Process.GetProcessById(CInt(target.Key)).Kill()
                    Return 0UI
                Catch ex As Exception
                    Return 2UI
                End Try
        End Select
        Throw New ManagementException("Method not found")
    End Function

    Private Function Row(ByVal className As String, ByVal key As String) As ManagementObject
        Dim r As New ManagementObject With {.ClassName = className, .Key = key}
        Return r
    End Function

    Private Function ReadText(ByVal path As String) As String
        Try
            Return File.ReadAllText(path).Trim()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function Exec(ByVal file As String, ByVal args As String) As Integer
        Dim psi As New Diagnostics.ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            p.StandardOutput.ReadToEnd() : p.StandardError.ReadToEnd()
            If Not p.WaitForExit(60000) Then Return -1
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>/proc/meminfo value in kB.</summary>
    Private Function MemInfo(ByVal name As String) As ULong
        For Each line As String In File.ReadAllLines("/proc/meminfo")
            If line.StartsWith(name & ":") Then Return CULng(line.Substring(name.Length + 1).Trim().Split(" "c)(0))
        Next
        Return 0
    End Function

    <Runtime.InteropServices.DllImport("libc")>
    Private Function readlink(ByVal path As String, ByVal buf As Byte(), ByVal size As IntPtr) As IntPtr
    End Function

    Private Function Processes() As List(Of ManagementObject)
        Dim rows As New List(Of ManagementObject)
        Dim buf(4095) As Byte
        For Each dir As String In Directory.GetDirectories("/proc")
            Dim pid As String = Path.GetFileName(dir)
            If Not pid.All(AddressOf Char.IsDigit) Then Continue For
            Dim stat As String = ReadText(dir & "/stat")
            If stat Is Nothing Then Continue For
            Dim name As String = stat.Substring(stat.IndexOf("("c) + 1, stat.LastIndexOf(")"c) - stat.IndexOf("("c) - 1)
            ' Fields after the name: f(0) is field 3 (state) of proc(5).
            Dim f As String() = stat.Substring(stat.LastIndexOf(")"c) + 2).Split(" "c)
            Dim r As ManagementObject = Row("Win32_Process", pid)
            r.Add("Name", name) : r.Add("Caption", name) : r.Add("Description", name)
            r.Add("ProcessId", CUInt(pid)) : r.Add("Handle", pid)
            r.Add("ParentProcessId", CUInt(f(1)))
            r.Add("PageFaults", CUInt(CULng(f(7)) + CULng(f(9)) And &HFFFFFFFFUL))
            r.Add("UserModeTime", CULng(f(11)) * 100000UL)
            r.Add("KernelModeTime", CULng(f(12)) * 100000UL)
            r.Add("Priority", CUInt(Math.Max(0, CInt(f(15)))))
            r.Add("ThreadCount", CUInt(f(17)))
            r.Add("VirtualSize", CULng(f(20)))
            r.Add("WorkingSetSize", CULng(f(21)) * 4096UL)
            Dim cmd As String = ReadText(dir & "/cmdline")
            r.Add("CommandLine", If(cmd = "", Nothing, cmd.Replace(ChrW(0), " "c).Trim()))
            Dim n As Integer = readlink(dir & "/exe", buf, New IntPtr(buf.Length)).ToInt32()
            r.Add("ExecutablePath", If(n > 0, Text.Encoding.UTF8.GetString(buf, 0, n), Nothing))
            rows.Add(r)
        Next
        Return rows
    End Function

    Private Function ServiceRunning(ByVal name As String) As Boolean
        Return Exec("service", name & " status") = 0
    End Function

    ''' <summary>The init scripts that answer `status` (LSB codes 0-3): Running when it says 0.</summary>
    Private Function Services() As List(Of ManagementObject)
        Dim rows As New List(Of ManagementObject)
        If Not Directory.Exists("/etc/init.d") Then Return rows
        For Each script As String In Directory.GetFiles("/etc/init.d").OrderBy(Function(s) s)
            Dim name As String = Path.GetFileName(script)
            If name = "rc" OrElse name = "rcS" OrElse name = "skeleton" OrElse name = "README" Then Continue For
            Dim status As Integer = Exec("service", name & " status")
            If status < 0 OrElse status > 3 Then Continue For
            Dim running As Boolean = (status = 0)
            Dim r As ManagementObject = Row("Win32_Service", name)
            Dim desc As Match = Regex.Match(File.ReadAllText(script), "Short-Description:[ \t]*(.*)")
            Dim auto As Boolean = Directory.Exists("/etc/rc2.d") AndAlso Directory.GetFiles("/etc/rc2.d", "S??" & name).Length > 0
            r.Add("Name", name) : r.Add("DisplayName", name) : r.Add("Caption", name)
            r.Add("Description", If(desc.Success, desc.Groups(1).Value.Trim(), Nothing))
            r.Add("PathName", script)
            r.Add("State", If(running, "Running", "Stopped")) : r.Add("Started", running)
            r.Add("Status", "OK") : r.Add("StartMode", If(auto, "Auto", "Manual"))
            r.Add("ServiceType", "Own Process") : r.Add("AcceptStop", running)
            rows.Add(r)
        Next
        Return rows
    End Function

    ''' <summary>Mounted block devices are fixed disks (3), network file systems are network drives (4).</summary>
    Private Function LogicalDisks() As List(Of ManagementObject)
        Dim rows As New List(Of ManagementObject)
        Dim seen As New HashSet(Of String)
        For Each line As String In File.ReadAllLines("/proc/mounts")
            Dim f As String() = line.Split(" "c)
            Dim mountPoint As String = f(1).Replace("\040", " ")
            Dim type As UInteger
            If f(0).StartsWith("/dev/") AndAlso f(2) <> "devtmpfs" Then
                type = 3
            ElseIf {"nfs", "nfs4", "cifs", "smb3", "sshfs"}.Contains(f(2)) Then
                type = 4
            Else
                Continue For
            End If
            If Not seen.Add(mountPoint) Then Continue For
            Dim r As ManagementObject = Row("Win32_LogicalDisk", mountPoint)
            r.Add("DeviceID", mountPoint) : r.Add("Name", mountPoint) : r.Add("Caption", mountPoint)
            r.Add("DriveType", type) : r.Add("FileSystem", f(2)) : r.Add("VolumeName", f(0))
            r.Add("Description", If(type = 3, "Local Fixed Disk", "Network Connection"))
            r.Add("VolumeSerialNumber", VolumeSerialNumber(mountPoint))
            Try
                Dim d As New DriveInfo(mountPoint)
                r.Add("Size", CULng(d.TotalSize)) : r.Add("FreeSpace", CULng(d.TotalFreeSpace))
            Catch ex As Exception
                r.Add("Size", Nothing) : r.Add("FreeSpace", Nothing)
            End Try
            rows.Add(r)
        Next
        Return rows
    End Function

    <Runtime.InteropServices.DllImport("libc")>
    Private Function statfs(ByVal path As String, ByVal buf As Byte()) As Integer
    End Function

    ''' <summary>The file system's id (statfs f_fsid, which ext4 and btrfs derive from their UUID) as Windows
    ''' shows a volume serial number: 8 hex digits.</summary>
    Private Function VolumeSerialNumber(ByVal mountPoint As String) As String
        Dim buf(255) As Byte
        If statfs(mountPoint, buf) <> 0 Then Return Nothing
        Return BitConverter.ToUInt32(buf, 7 * IntPtr.Size).ToString("X8")
    End Function

    Private Function Interfaces() As String()
        Return Directory.GetDirectories("/sys/class/net").OrderBy(Function(d) CInt(ReadText(d & "/ifindex"))).ToArray()
    End Function

    Private Function Speed(ByVal dir As String) As Object
        Dim s As String = ReadText(dir & "/speed")
        If s Is Nothing OrElse Not IsNumeric(s) OrElse CLng(s) <= 0 Then Return Nothing
        Return CULng(s) * 1000000UL
    End Function

    ''' <summary>The loopback device has no MAC address, as on Windows.</summary>
    Private Function NetworkAdapters() As List(Of ManagementObject)
        Dim rows As New List(Of ManagementObject)
        For Each dir As String In Interfaces()
            Dim name As String = Path.GetFileName(dir)
            Dim mac As String = ReadText(dir & "/address")
            If mac = "" OrElse mac = "00:00:00:00:00:00" Then mac = Nothing
            Dim r As ManagementObject = Row("Win32_NetworkAdapter", name)
            r.Add("DeviceID", ReadText(dir & "/ifindex")) : r.Add("Index", CUInt(ReadText(dir & "/ifindex")))
            r.Add("Name", name) : r.Add("Caption", name) : r.Add("Description", name) : r.Add("NetConnectionID", name)
            r.Add("MACAddress", If(mac Is Nothing, Nothing, mac.ToUpperInvariant()))
            r.Add("AdapterType", If(ReadText(dir & "/type") = "1", "Ethernet 802.3", Nothing))
            r.Add("NetEnabled", ReadText(dir & "/operstate") <> "down")
            r.Add("Speed", Speed(dir))
            rows.Add(r)
        Next
        Return rows
    End Function

    ''' <summary>Raw byte counters; the loopback instance keeps the name Windows gives it.</summary>
    Private Function NetworkCounters() As List(Of ManagementObject)
        Dim rows As New List(Of ManagementObject)
        For Each dir As String In Interfaces()
            Dim name As String = Path.GetFileName(dir)
            If name = "lo" Then name = "MS TCP Loopback interface"
            Dim rx As ULong = CULng(ReadText(dir & "/statistics/rx_bytes"))
            Dim tx As ULong = CULng(ReadText(dir & "/statistics/tx_bytes"))
            Dim r As ManagementObject = Row("Win32_PerfRawData_Tcpip_NetworkInterface", name)
            r.Add("Name", name)
            r.Add("BytesReceivedPersec", rx) : r.Add("BytesSentPersec", tx) : r.Add("BytesTotalPersec", rx + tx)
            r.Add("PacketsReceivedPersec", CULng(ReadText(dir & "/statistics/rx_packets")))
            r.Add("PacketsSentPersec", CULng(ReadText(dir & "/statistics/tx_packets")))
            r.Add("CurrentBandwidth", Speed(dir))
            r.Add("Frequency_PerfTime", CULng(Diagnostics.Stopwatch.Frequency))
            r.Add("Timestamp_PerfTime", CULng(Diagnostics.Stopwatch.GetTimestamp()))
            rows.Add(r)
        Next
        Return rows
    End Function

    ''' <summary>The DNS domain of this host (resolv.conf), else WORKGROUP as on a machine in no domain.</summary>
    Private Function DomainName() As String
        Dim conf As String = ReadText("/etc/resolv.conf")
        Dim m As Match = Regex.Match(If(conf, ""), "^(?:domain|search)[ \t]+(\S+)", RegexOptions.Multiline)
        Return If(m.Success, m.Groups(1).Value, "WORKGROUP")
    End Function

    Private Function ComputerSystem() As List(Of ManagementObject)
        Dim r As ManagementObject = Row("Win32_ComputerSystem", Environment.MachineName)
        Dim domain As String = DomainName()
        r.Add("Name", Environment.MachineName) : r.Add("Caption", Environment.MachineName)
        r.Add("Domain", domain) : r.Add("Workgroup", If(domain = "WORKGROUP", domain, Nothing))
        r.Add("PartOfDomain", domain <> "WORKGROUP")
        r.Add("Manufacturer", ReadText("/sys/class/dmi/id/sys_vendor")) : r.Add("Model", ReadText("/sys/class/dmi/id/product_name"))
        r.Add("NumberOfProcessors", CUInt(Environment.ProcessorCount))
        r.Add("TotalPhysicalMemory", MemInfo("MemTotal") * 1024UL)
        r.Add("UserName", Environment.UserName)
        Return New List(Of ManagementObject) From {r}
    End Function

    Private Function OsRelease(ByVal key As String) As String
        Dim m As Match = Regex.Match(If(ReadText("/etc/os-release"), ""), "^" & key & "=""?([^""\n]*)", RegexOptions.Multiline)
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    Private Function OperatingSystem() As List(Of ManagementObject)
        Dim r As ManagementObject = Row("Win32_OperatingSystem", "0")
        Dim uptime As Double = Double.Parse(ReadText("/proc/uptime").Split(" "c)(0), Globalization.CultureInfo.InvariantCulture)
        r.Add("Caption", OsRelease("PRETTY_NAME")) : r.Add("Name", OsRelease("PRETTY_NAME"))
        r.Add("Manufacturer", OsRelease("NAME")) : r.Add("Version", ReadText("/proc/sys/kernel/osrelease"))
        r.Add("BuildNumber", OsRelease("VERSION_ID"))
        r.Add("SerialNumber", If(ReadText("/etc/machine-id"), ""))
        r.Add("CSName", Environment.MachineName)
        r.Add("OSArchitecture", If(Environment.Is64BitOperatingSystem, "64-bit", "32-bit"))
        r.Add("TotalVisibleMemorySize", MemInfo("MemTotal")) : r.Add("FreePhysicalMemory", MemInfo("MemAvailable"))
        r.Add("TotalVirtualMemorySize", MemInfo("MemTotal") + MemInfo("SwapTotal"))
        r.Add("FreeVirtualMemory", MemInfo("MemAvailable") + MemInfo("SwapFree"))
        r.Add("LastBootUpTime", Now.AddSeconds(-uptime).ToUniversalTime().ToString("yyyyMMddHHmmss.ffffff") & "+000")
        r.Add("NumberOfProcesses", CUInt(Directory.GetDirectories("/proc").Count(Function(d) Path.GetFileName(d).All(AddressOf Char.IsDigit))))
        Return New List(Of ManagementObject) From {r}
    End Function

    ''' <summary>Busy and total jiffies of all CPUs from /proc/stat.</summary>
    Private Function CpuTimes() As ULong()
        Dim f As String() = File.ReadAllLines("/proc/stat")(0).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim total As ULong = 0
        For i As Integer = 1 To Math.Min(8, f.Length - 1)
            total += CULng(f(i))
        Next
        Return {total - CULng(f(4)) - CULng(f(5)), total}
    End Function

    Private Function Processor() As List(Of ManagementObject)
        Dim info As String = ReadText("/proc/cpuinfo")
        Dim field = Function(k As String) Regex.Match(info, "^" & k & "\s*:\s*(.*)$", RegexOptions.Multiline).Groups(1).Value.Trim()
        Dim a As ULong() = CpuTimes()
        Threading.Thread.Sleep(250)
        Dim b As ULong() = CpuTimes()
        Dim r As ManagementObject = Row("Win32_Processor", "CPU0")
        r.Add("DeviceID", "CPU0") : r.Add("Name", field("model name")) : r.Add("Manufacturer", field("vendor_id"))
        Dim mhz As Double = 0
        Double.TryParse(field("cpu MHz"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, mhz)
        r.Add("CurrentClockSpeed", CUInt(mhz)) : r.Add("MaxClockSpeed", CUInt(mhz))
        r.Add("NumberOfLogicalProcessors", CUInt(Environment.ProcessorCount))
        r.Add("LoadPercentage", CUShort(If(b(1) = a(1), 0, (b(0) - a(0)) * 100UL \ (b(1) - a(1)))))
        Return New List(Of ManagementObject) From {r}
    End Function

    ''' <summary>WHERE clause: comparisons (=, &lt;&gt;, !=, &lt;, &gt;, &lt;=, &gt;=, LIKE, IS [NOT] NULL) joined by AND, OR, NOT and parentheses.</summary>
    Private Class Parser
        Private ReadOnly mTokens As New List(Of String)
        Private mPos As Integer

        Public Sub New(ByVal text As String)
            For Each t As Match In Regex.Matches(text, "'(?:\\.|[^'\\])*'|""(?:\\.|[^""\\])*""|<>|!=|<=|>=|[=<>()]|[^\s=<>!()'""]+")
                mTokens.Add(t.Value)
            Next
        End Sub

        Public Function Peek() As String
            Return If(mPos < mTokens.Count, mTokens(mPos), Nothing)
        End Function

        Private Function [Next]() As String
            If mPos >= mTokens.Count Then Throw New ManagementException("Invalid query")
            mPos += 1
            Return mTokens(mPos - 1)
        End Function

        Private Function Accept(ByVal word As String) As Boolean
            If String.Equals(Peek(), word, StringComparison.OrdinalIgnoreCase) Then mPos += 1 : Return True
            Return False
        End Function

        Public Function ParseOr() As Func(Of ManagementBaseObject, Boolean)
            Dim left As Func(Of ManagementBaseObject, Boolean) = ParseAnd()
            While Accept("OR")
                Dim l = left, r = ParseAnd()
                left = Function(o) l(o) OrElse r(o)
            End While
            Return left
        End Function

        Private Function ParseAnd() As Func(Of ManagementBaseObject, Boolean)
            Dim left As Func(Of ManagementBaseObject, Boolean) = ParseNot()
            While Accept("AND")
                Dim l = left, r = ParseNot()
                left = Function(o) l(o) AndAlso r(o)
            End While
            Return left
        End Function

        Private Function ParseNot() As Func(Of ManagementBaseObject, Boolean)
            If Accept("NOT") Then
                Dim inner = ParseNot()
                Return Function(o) Not inner(o)
            End If
            If Accept("(") Then
                Dim inner = ParseOr()
                If Not Accept(")") Then Throw New ManagementException("Invalid query")
                Return inner
            End If
            Dim prop As String = [Next]()
            If Accept("IS") Then
                Dim negate As Boolean = Accept("NOT")
                If Not Accept("NULL") Then Throw New ManagementException("Invalid query")
                Return Function(o) (Value(o, prop) Is Nothing) <> negate
            End If
            Dim op As String = [Next]().ToUpperInvariant()
            Dim lit As Object = Literal([Next]())
            If op = "LIKE" Then
                Dim re As New Regex("^" & Regex.Replace(CStr(lit), "\[[^\]]*\]|%|_|[^\[%_]+", Function(t) If(t.Value = "%", ".*", If(t.Value = "_", ".", If(t.Value.StartsWith("["), t.Value, Regex.Escape(t.Value))))) & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Return Function(o) Value(o, prop) IsNot Nothing AndAlso re.IsMatch(Value(o, prop).ToString())
            End If
            Return Function(o) Compare(Value(o, prop), op, lit)
        End Function

        Private Shared Function Value(ByVal o As ManagementBaseObject, ByVal prop As String) As Object
            Return o(prop)
        End Function

        Private Shared Function Literal(ByVal token As String) As Object
            If token.StartsWith("'") OrElse token.StartsWith("""") Then
                Return Regex.Replace(token.Substring(1, token.Length - 2), "\\(.)", "$1")
            End If
            If token.Equals("NULL", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return token
        End Function

        Private Shared Function Compare(ByVal actual As Object, ByVal op As String, ByVal lit As Object) As Boolean
            If actual Is Nothing OrElse lit Is Nothing Then Return False
            Dim a As Double, b As Double, c As Integer
            If Double.TryParse(actual.ToString(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, a) AndAlso
               Double.TryParse(lit.ToString(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, b) Then
                c = a.CompareTo(b)
            Else
                c = String.Compare(actual.ToString(), lit.ToString(), StringComparison.OrdinalIgnoreCase)
            End If
            Select Case op
                Case "=" : Return c = 0
                Case "<>", "!=" : Return c <> 0
                Case "<" : Return c < 0
                Case ">" : Return c > 0
                Case "<=" : Return c <= 0
                Case ">=" : Return c >= 0
            End Select
            Throw New ManagementException("Invalid query")
        End Function
    End Class
End Module
