' ControllerStub: a STAND-IN for the temperature controller device, not part of the program.
' It lets the program's transfers be tried on a machine without the hardware: a small Modbus RTU
' slave on a pseudo-terminal, holding register memory for one or more stations.
'
'   mono ControllerStub.exe [--link /dev/ttyUSB0] [--stations 1,2] [--mode pxf|pxr]
'        [--version F13] [--lot TEXT] [--serial TEXT] [--data DIR] [--missing 40005,...]
'        [--dump FILE]
'
' --link     symlink made to the pty (default /dev/ttyUSB0; such a name is in the port list).
' --stations station numbers served; others get no reply (default 1).
' --mode     start mode of every station (default pxf).
' --version  firmware text in 30017..30020, one character a word (default F13).
' --lot      lot number text in 30071..30090; --serial serial number text in 30091..30100
'            (default STUB00000n, n = station).
' --data     folder holding Data.xml and Data_PXR.xml, the start values (rows with Adress and
'            PCValue); default: src/Resources found upward from the current or program folder.
' --missing  registers no station holds, to provoke exception replies.
' --dump     file rewritten after each write and at exit, lines "station,set,register,value"
'            with set COM (registers of both modes), PXF or PXR.
'
' Function 04 address A reads input register 30000+A; functions 03 and 16 address A are holding
' register 40000+A (the program's ChangeAdress rule). A register not held gives exception 02, a
' bad quantity or byte count 03, another function 01; a frame with a bad CRC gets no reply.
' Writing F864h to 40525 enters maintenance mode (0 leaves it); only there do 49251 (PXR flag,
' 1 = PXR) and 49501 (reset) exist. The flag chooses the register set served (Data_PXR.xml or
' Data.xml). 40530 (mode, 0 = PXR) can be written only while 40908 = 1 and 40900 = 0 (else
' exception 04) and takes effect at the reset: any write to 49501 sets the flag from it and
' leaves maintenance mode. Each request is logged to stderr. SIGTERM or SIGINT stops it.
Module ControllerStub

    <StructLayout(LayoutKind.Sequential)>
    Structure PollFd
        Public fd As Integer
        Public events As Short
        Public revents As Short
    End Structure

    <DllImport("libc", SetLastError:=True)>
    Private Function posix_openpt(ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function grantpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function unlockpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function ptsname(ByVal fd As Integer) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function open(ByVal path As String, ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function tcgetattr(ByVal fd As Integer, ByVal termios() As Byte) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Sub cfmakeraw(ByVal termios() As Byte)
    End Sub
    <DllImport("libc", SetLastError:=True)>
    Private Function tcsetattr(ByVal fd As Integer, ByVal action As Integer, ByVal termios() As Byte) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function poll(ByRef fds As PollFd, ByVal nfds As UIntPtr, ByVal timeout As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function read(ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function write(ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function symlink(ByVal target As String, ByVal link As String) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function unlink(ByVal path As String) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function rename(ByVal oldPath As String, ByVal newPath As String) As Integer
    End Function

    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &H100
    Private Const MAINTENANCE As Integer = &HF864

    ''' <summary>Register memory of one station.</summary>
    Class Station
        Public No As Integer
        Public Com As New Dictionary(Of Integer, Integer)
        Public Pxf As Dictionary(Of Integer, Integer)
        Public Pxr As Dictionary(Of Integer, Integer)

        Function Active() As Dictionary(Of Integer, Integer)
            Return If(Com(49251) = 1, Pxr, Pxf)
        End Function

        ''' <summary>The set holding register reg now, or Nothing.</summary>
        Function Holder(ByVal reg As Integer) As Dictionary(Of Integer, Integer)
            If reg = 49251 OrElse reg = 49501 Then Return If(Com(40525) = MAINTENANCE, Com, Nothing)
            If Com.ContainsKey(reg) Then Return Com
            If Active().ContainsKey(reg) Then Return Active()
            Return Nothing
        End Function
    End Class

    Private Stations As New Dictionary(Of Integer, Station)
    Private DumpFile As String = ""
    Private LinkName As String = ""

    Function Main(ByVal args() As String) As Integer
        Dim opt As New Dictionary(Of String, String) From {
            {"--link", "/dev/ttyUSB0"}, {"--stations", "1"}, {"--mode", "pxf"}, {"--version", "F13"},
            {"--lot", "LOT-STUB-0001"}, {"--serial", ""}, {"--data", ""}, {"--missing", ""}, {"--dump", ""}}
        If args.Length Mod 2 <> 0 Then args = {"?"}
        For i = 0 To args.Length - 1 Step 2
            If Not opt.ContainsKey(args(i)) Then
                Console.Error.WriteLine("usage: ControllerStub [" & String.Join(" V] [", opt.Keys) & " V]")
                Return 2
            End If
            opt(args(i)) = args(i + 1)
        Next
        DumpFile = opt("--dump")
        LinkName = opt("--link")

        Dim dataDir = opt("--data")
        If dataDir = "" Then dataDir = FindData()
        Dim pxf = LoadSet(Path.Combine(dataDir, "Data.xml"))
        Dim pxr = LoadSet(Path.Combine(dataDir, "Data_PXR.xml"))
        Dim isPXR = opt("--mode").ToLower = "pxr"
        Dim missing = opt("--missing").Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) CInt(s))
        For Each s In opt("--stations").Split(","c)
            Dim st As New Station With {.No = CInt(s), .Pxf = New Dictionary(Of Integer, Integer)(pxf), .Pxr = New Dictionary(Of Integer, Integer)(pxr)}
            Dim start = If(isPXR, pxr, pxf)
            ' Registers of both modes live in Com only; the resource rows give their start values.
            For Each reg In {40900, 40908, 40525, 40530}
                st.Com(reg) = If(start.ContainsKey(reg), start(reg), 0)
                st.Pxf.Remove(reg) : st.Pxr.Remove(reg)
            Next
            st.Com(40525) = 0
            st.Com(40530) = If(isPXR, 0, 1)
            st.Com(49251) = If(isPXR, 1, 0)
            st.Com(49501) = 0
            PutText(st, 30017, 4, opt("--version"))
            PutText(st, 30071, 20, opt("--lot"))
            PutText(st, 30091, 10, If(opt("--serial") = "", "STUB" & st.No.ToString("000000"), opt("--serial")))
            For Each reg In missing
                st.Com.Remove(reg) : st.Pxf.Remove(reg) : st.Pxr.Remove(reg)
            Next
            Stations(st.No) = st
        Next

        Dim master = posix_openpt(O_RDWR Or O_NOCTTY)
        If master < 0 OrElse grantpt(master) <> 0 OrElse unlockpt(master) <> 0 Then
            Console.Error.WriteLine("stub: cannot open a pseudo-terminal") : Return 1
        End If
        Dim slaveName = Marshal.PtrToStringAnsi(ptsname(master))
        ' The stub keeps the slave side open itself, so the master never sees a hang-up while
        ' the program closes and reopens the port.
        Dim slave = open(slaveName, O_RDWR Or O_NOCTTY)
        Dim tio(255) As Byte
        tcgetattr(slave, tio) : cfmakeraw(tio) : tcsetattr(slave, 0, tio)
        If LinkName <> "" Then
            unlink(LinkName)
            If symlink(slaveName, LinkName) <> 0 Then Console.Error.WriteLine("stub: cannot make link " & LinkName) : Return 1
        End If
        ' On SIGTERM or SIGINT the link is removed and the registers dumped.
        Dim waiter As New Threading.Thread(
            Sub()
                Mono.Unix.UnixSignal.WaitAny({New Mono.Unix.UnixSignal(Mono.Unix.Native.Signum.SIGTERM), New Mono.Unix.UnixSignal(Mono.Unix.Native.Signum.SIGINT)})
                Dump()
                ' The link is removed only while it still names this stub's pty.
                If LinkName <> "" AndAlso New Mono.Unix.UnixSymbolicLinkInfo(LinkName).ContentsPath = slaveName Then unlink(LinkName)
                Environment.Exit(0)
            End Sub) With {.IsBackground = True}
        waiter.Start()
        Console.Error.WriteLine("stub: " & slaveName & If(LinkName = "", "", " as " & LinkName) & ", stations " & String.Join(",", Stations.Keys) &
                                ", mode " & If(isPXR, "PXR", "PXF") & ", " & pxf.Count & " PXF and " & pxr.Count & " PXR registers from " & dataDir)
        Dump()

        Dim buf As New List(Of Byte)
        Dim chunk(511) As Byte
        Do
            Dim pfd As New PollFd With {.fd = master, .events = 1}
            ' A pause of 30 ms ends an incomplete frame.
            Dim n = poll(pfd, New UIntPtr(1), If(buf.Count > 0, 30, -1))
            If n > 0 Then
                Dim got = read(master, chunk, New IntPtr(chunk.Length)).ToInt32
                If got > 0 Then buf.AddRange(chunk.Take(got))
            ElseIf n = 0 Then
                Dim reply = Serve(buf.ToArray)
                If reply IsNot Nothing Then write(master, reply, New IntPtr(reply.Length))
                buf.Clear()
            End If
            Dim need = FrameLength(buf)
            While need > 0 AndAlso buf.Count >= need
                Dim reply = Serve(buf.Take(need).ToArray)
                If reply IsNot Nothing Then write(master, reply, New IntPtr(reply.Length))
                buf.RemoveRange(0, need)
                need = FrameLength(buf)
            End While
        Loop
    End Function

    ''' <summary>Length of the request at the start of buf, or 0 when not yet known.</summary>
    Private Function FrameLength(ByVal buf As List(Of Byte)) As Integer
        If buf.Count < 2 Then Return 0
        Select Case buf(1)
            Case 3, 4
                Return 8
            Case 16
                Return If(buf.Count < 7, 0, 9 + buf(6))
        End Select
        Return 0
    End Function

    Private Function FindData() As String
        For Each start In {Directory.GetCurrentDirectory(), AppDomain.CurrentDomain.BaseDirectory}
            Dim d = New DirectoryInfo(start)
            While d IsNot Nothing
                If File.Exists(Path.Combine(d.FullName, "src", "Resources", "Data.xml")) Then Return Path.Combine(d.FullName, "src", "Resources")
                d = d.Parent
            End While
        Next
        Return "."
    End Function

    ''' <summary>Start values: PCValue of each row by Adress (99999 = no register).</summary>
    Private Function LoadSet(ByVal file As String) As Dictionary(Of Integer, Integer)
        Dim d As New Dictionary(Of Integer, Integer)
        If Not IO.File.Exists(file) Then
            Console.Error.WriteLine("stub: " & file & " not found")
            Return d
        End If
        Dim ds As New DataSet
        ds.ReadXml(file)
        For Each t As DataTable In ds.Tables
            If Not (t.Columns.Contains("Adress") AndAlso t.Columns.Contains("PCValue")) Then Continue For
            For Each r As DataRow In t.Rows
                Dim a As Integer, v As Double
                If Not Integer.TryParse(r("Adress").ToString, a) OrElse a = 99999 OrElse d.ContainsKey(a) Then Continue For
                Double.TryParse(r("PCValue").ToString, v)
                d(a) = CInt(CLng(v) And &HFFFF)
            Next
        Next
        Return d
    End Function

    ''' <summary>Text as one character a word from reg, padded with spaces to count words.</summary>
    Private Sub PutText(ByVal st As Station, ByVal reg As Integer, ByVal count As Integer, ByVal text As String)
        text = text.PadRight(count)
        For i = 0 To count - 1
            st.Com(reg + i) = AscW(text(i)) And &HFF
        Next
    End Sub

    ''' <summary>Answers one request; Nothing means no reply.</summary>
    Private Function Serve(ByVal f() As Byte) As Byte()
        If f.Length < 4 Then Return Nothing
        Dim hex = BitConverter.ToString(f).Replace("-", " ")
        If Crc(f, f.Length - 2) <> f(f.Length - 2) + f(f.Length - 1) * 256 Then
            Console.Error.WriteLine("stub: CRC error, no reply: " & hex)
            Return Nothing
        End If
        If Not Stations.ContainsKey(f(0)) Then
            Console.Error.WriteLine("stub: station " & f(0) & " not served, no reply")
            Return Nothing
        End If
        Dim st = Stations(f(0))
        Dim fn = f(1)
        Dim addr = f(2) * 256 + f(3)
        Dim reply As New List(Of Byte) From {f(0), fn}
        If (fn = 3 OrElse fn = 4) AndAlso f.Length <> 8 OrElse fn = 16 AndAlso f.Length < 9 Then Return ExcReply(f, 3)
        Select Case fn
            Case 3, 4
                Dim qty = f(4) * 256 + f(5)
                Dim reg = addr + If(fn = 4, 30000, 40000)
                Console.Error.WriteLine("stub: st" & st.No & " read " & fn.ToString("00") & " " & reg & " x" & qty)
                If qty < 1 OrElse qty > 125 Then Return ExcReply(f, 3)
                For i = 0 To qty - 1
                    If st.Holder(reg + i) Is Nothing Then Return ExcReply(f, 2, reg + i)
                Next
                reply.Add(CByte(qty * 2))
                For i = 0 To qty - 1
                    Dim v = st.Holder(reg + i)(reg + i)
                    reply.Add(CByte(v >> 8)) : reply.Add(CByte(v And &HFF))
                Next
            Case 16
                Dim qty = f(4) * 256 + f(5)
                Dim reg = addr + 40000
                Console.Error.WriteLine("stub: st" & st.No & " write " & reg & " x" & qty & " =" & hex.Substring(21, Math.Max(0, hex.Length - 27)))
                If qty < 1 OrElse qty > 123 OrElse f(6) <> qty * 2 Then Return ExcReply(f, 3)
                For i = 0 To qty - 1
                    If st.Holder(reg + i) Is Nothing Then Return ExcReply(f, 2, reg + i)
                Next
                If reg <= 40530 AndAlso 40530 < reg + qty AndAlso (st.Com(40908) <> 1 OrElse st.Com(40900) <> 0) Then Return ExcReply(f, 4, 40530)
                For i = 0 To qty - 1
                    Dim v = f(7 + i * 2) * 256 + f(8 + i * 2)
                    If reg + i = 49501 Then
                        st.Com(49251) = If(st.Com(40530) = 0, 1, 0)
                        st.Com(40525) = 0
                        Console.Error.WriteLine("stub: st" & st.No & " reset, now " & If(st.Com(49251) = 1, "PXR", "PXF"))
                    ElseIf st.Holder(reg + i) IsNot Nothing Then
                        st.Holder(reg + i)(reg + i) = v
                    End If
                Next
                Dump()
                reply.AddRange(f.Skip(2).Take(4))
            Case Else
                Console.Error.WriteLine("stub: st" & st.No & " function " & fn & " not served")
                Return ExcReply(f, 1)
        End Select
        Return WithCrc(reply)
    End Function

    Private Function ExcReply(ByVal f() As Byte, ByVal code As Byte, Optional ByVal reg As Integer = 0) As Byte()
        Console.Error.WriteLine("stub: exception " & code.ToString("00") & If(reg = 0, "", " at " & reg))
        Return WithCrc(New List(Of Byte) From {f(0), CByte(f(1) Or &H80), code})
    End Function

    Private Function WithCrc(ByVal b As List(Of Byte)) As Byte()
        Dim c = Crc(b.ToArray, b.Count)
        b.Add(CByte(c And &HFF)) : b.Add(CByte(c >> 8))
        Return b.ToArray
    End Function

    ''' <summary>Modbus RTU CRC-16 of the first count bytes.</summary>
    Private Function Crc(ByVal b() As Byte, ByVal count As Integer) As Integer
        Dim c = &HFFFF
        For i = 0 To count - 1
            c = c Xor b(i)
            For j = 1 To 8
                c = If((c And 1) <> 0, (c >> 1) Xor &HA001, c >> 1)
            Next
        Next
        Return c
    End Function

    Private Sub Dump()
        If DumpFile = "" Then Exit Sub
        Dim sb As New Text.StringBuilder
        For Each st In Stations.Values
            For Each s In {"COM", "PXF", "PXR"}
                Dim d = If(s = "COM", st.Com, If(s = "PXF", st.Pxf, st.Pxr))
                For Each reg In d.Keys.OrderBy(Function(k) k)
                    sb.Append(st.No & "," & s & "," & reg & "," & d(reg) & vbLf)
                Next
            Next
        Next
        File.WriteAllText(DumpFile & ".tmp", sb.ToString)
        rename(DumpFile & ".tmp", DumpFile)
    End Sub

End Module
