' Stand-in for the AT7000/AV7000 receiver, a device that is not rebuilt here: its boot loader
' (U-Boot) as ValvaNia sees it on the serial console, for the tests and the start command. It talks
' on standard input and output, which socat joins to a pty that ValvaNia opens as its serial port.
' It keeps an environment, RAM from A4000000 (64 MiB) and flash from A0000000 to A1FFFFFF (32 MiB,
' 128 KiB sectors) in files of its state folder, and computes for real what ValvaNia checks: the
' TFTP transfer from ValvaNia's own server, the CRC-32 of its memory, the sectors a range touches
' and the files read from the folder that stands for the USB stick.
'
'   mono Box.exe STATE [SECONDS] [original]
'     STATE     folder of flash.bin, ram.bin, env.txt (saved environment) and reseller.txt;
'               STATE/usb stands for the USB stick
'     SECONDS   autoboot countdown after each start, 3 by default
'     original  the original loader (U-Boot 1.1.2, prompt STi710x>) instead of the Maxi U-boot
Module Box
    Const nl As String = vbCrLf
    Const sector As Integer = &H20000
    Dim state As String
    Dim countdown As Integer = 3
    Dim prompt As String = "HDBOX> "
    Dim banner As String = "U-Boot 1.3.1 (Maxi U-boot)"
    Dim env As SortedDictionary(Of String, String)
    Dim ram, flash As Memory
    Dim keys As New Concurrent.BlockingCollection(Of Integer)
    Dim output As Stream = Console.OpenStandardOutput()
    Dim booted As Boolean
    Dim restarted As Boolean

    Sub Main(ByVal args() As String)
        state = args(0)
        If args.Length > 1 Then countdown = CInt(args(1))
        If args.Contains("original") Then
            prompt = "STi710x> "
            banner = "U-Boot 1.1.2"
        End If
        Directory.CreateDirectory(Path.Combine(state, "usb"))
        ram = New Memory(Path.Combine(state, "ram.bin"), &HA4000000L, &H4000000, 0)
        flash = New Memory(Path.Combine(state, "flash.bin"), &HA0000000L, &H2000000, &HFF)
        Dim input As New Threading.Thread(AddressOf Read_input)
        input.IsBackground = True
        input.Start()
        Power_on()
        Dim line As New Text.StringBuilder
        Dim last As Integer
        For Each key As Integer In keys.GetConsumingEnumerable()
            If booted Then Continue For
            Select Case key
                Case 10, 13
                    If key = 10 And last = 13 Then Continue For
                    Send(nl)
                    restarted = False
                    Run_line(line.ToString())
                    line.Clear()
                    If Not booted And Not restarted Then Send(prompt)
                Case 3
                    line.Clear()
                    Send("<INTERRUPT>" & nl & prompt)
                ' Backspace only shortens the buffered line and echoes nothing, whereas U-Boot
                ' also erases the character on the terminal.
                Case 8, 127
                    If line.Length > 0 Then line.Length -= 1
                Case Else
                    line.Append(ChrW(key))
                    Send(ChrW(key))
            End Select
            last = key
        Next
    End Sub

    Sub Read_input()
        Dim input As Stream = Console.OpenStandardInput()
        Dim key As Integer = input.ReadByte()
        Do While key >= 0
            keys.Add(key)
            key = input.ReadByte()
        Loop
        keys.CompleteAdding()
    End Sub

    Sub Send(ByVal message As String)
        Dim bytes() As Byte = Text.Encoding.ASCII.GetBytes(message)
        output.Write(bytes, 0, bytes.Length)
        output.Flush()
    End Sub

    ' A (re)start: the saved environment, the banner, and the countdown that a key stops; without
    ' a key the box boots and shows no prompt any more.
    Sub Power_on()
        restarted = True
        env = New SortedDictionary(Of String, String)(StringComparer.Ordinal)
        Dim saved As String = Path.Combine(state, "env.txt")
        Dim lines() As String = If(File.Exists(saved), File.ReadAllLines(saved),
            {"baudrate=115200", "bootcmd=bootm a0040000", "bootdelay=" & countdown, "ethaddr=00:1e:b8:00:70:00", "stderr=serial", "stdin=serial", "stdout=serial"})
        For Each pair As String In lines.Where(Function(l) l.Contains("="))
            env(pair.Substring(0, pair.IndexOf("="))) = pair.Substring(pair.IndexOf("=") + 1)
        Next
        Dim reseller As String = Path.Combine(state, "reseller.txt")
        Send(nl & nl & banner & " - box stand-in" & nl & nl & "reseller-id: " & If(File.Exists(reseller), File.ReadAllText(reseller), "00000000 00000000") & nl & nl & "Hit any key to stop autoboot:")
        For second As Integer = countdown To 1 Step -1
            Send(" " & second)
            Dim key As Integer
            If keys.TryTake(key, 1000) Then
                Send(nl & prompt)
                Return
            End If
        Next
        Send(" 0" & nl & "## Booting image at a0040000 ..." & nl & "Starting kernel ..." & nl)
        booted = True
    End Sub

    ' Commands split at ; and words at blanks, both outside single quotes, which are dropped.
    Sub Run_line(ByVal line As String)
        Dim commands As New List(Of List(Of String)) From {New List(Of String)}
        Dim word As New Text.StringBuilder
        Dim quoted, inword As Boolean
        For Each c As Char In line & ";"
            If c = "'"c Then
                quoted = Not quoted
                inword = True
            ElseIf Not quoted And (c = " "c Or c = vbTab Or c = ";"c) Then
                If inword Then commands.Last.Add(word.ToString())
                word.Clear()
                inword = False
                If c = ";"c Then commands.Add(New List(Of String))
            Else
                word.Append(c)
                inword = True
            End If
        Next
        For Each words As List(Of String) In commands.Where(Function(w) w.Count > 0)
            Try
                Run(words)
            Catch ex As Exception
                Send("Error: " & ex.Message & nl)
            End Try
            If restarted Or booted Then Exit For
        Next
    End Sub

    Sub Run(ByVal w As List(Of String))
        Select Case w(0)
            Case "set", "setenv"
                If w.Count = 2 Then env.Remove(w(1)) Else env(w(1)) = String.Join(" ", w.Skip(2))
            Case "printenv"
                If w.Count = 1 Then
                    Send(Env_text() & nl & "Environment size: " & Env_text().Length & "/65532 bytes" & nl)
                End If
                For Each name As String In w.Skip(1)
                    Send(If(env.ContainsKey(name), name & "=" & env(name), "## Error: """ & name & """ not defined") & nl)
                Next
            Case "saveenv"
                File.WriteAllText(Path.Combine(state, "env.txt"), Env_text())
                Send("Saving Environment to Flash..." & nl & "Writing to Flash... done" & nl)
            Case "ping"
                ' No packet is sent here: the host counts as alive only if it is a loopback
                ' address or one of this machine's own addresses, unlike U-Boot's ping, which
                ' sends an ICMP echo request.
                Send("Using STMAC device" & nl & If(Is_local(w(1)), "host " & w(1) & " is alive", "ping failed; host " & w(1) & " is not alive") & nl)
            Case "tftp"
                Tftp(Hex_value(w(1)), w(2))
            Case "usb"
                ' The scan always reports one storage device, whatever the usb folder holds, where
                ' U-Boot reports what it actually finds on the bus.
                Send("(Re)start USB..." & nl & "USB:   scanning bus for devices... 1 Storage Device(s) found" & nl)
            Case "fatload"
                ' The interface and device arguments only appear in the error text, and an
                ' optional byte count is ignored; the file always comes from STATE/usb and is read
                ' whole.
                Dim file As String = Path.Combine(state, "usb", w(4))
                If IO.File.Exists(file) Then
                    Dim data() As Byte = IO.File.ReadAllBytes(file)
                    Region_of(Hex_value(w(3)), data.Length).Write(Hex_value(w(3)), data)
                    Send("reading " & w(4) & nl & nl & data.Length & " bytes read" & nl)
                Else
                    Send("** Unable to read """ & w(4) & """ from usb " & w(2) & " **" & nl)
                End If
            Case "crc"
                Dim first As Long = Hex_value(w(1))
                Dim length As Long = Hex_value(w(2))
                Send("CRC32 for " & first.ToString("x8") & " ... " & (first + length - 1).ToString("x8") & " ==> " & Crc32(Region_of(first, length).Read(first, length)).ToString("x8") & nl)
            Case "protect"
                ' Protection is only reported and no state is kept, so erase and cp.b below write
                ' to any sector, whereas U-Boot refuses to erase or write protected sectors.
                Send(If(w(1) = "off", "Un-Protected ", "Protected ") & Sectors(w(2), w(3)) & " sectors" & nl)
            Case "erase"
                Dim first As Long = Hex_value(w(1)) And Not CLng(sector - 1)
                Dim count As Long = Sectors(w(1), w(2))
                Region_of(first, count * sector).Write(first, Enumerable.Repeat(CByte(&HFF), count * sector).ToArray())
                Send("Erasing sectors " & w(1) & " ... " & w(2) & " ... done" & nl & "Erased " & count & " sectors" & nl)
            Case "cp.b"
                Dim target As Long = Hex_value(w(2))
                Dim length As Long = Hex_value(w(3))
                ' Flash is overwritten byte for byte like RAM, unlike NOR flash under U-Boot,
                ' where programming can only clear bits, so the target must be erased first.
                Region_of(target, length).Write(target, Region_of(Hex_value(w(1)), length).Read(Hex_value(w(1)), length))
                Send(If(flash.Holds(target, length), "Copy to Flash... done", "") & nl)
            Case "bootm"
                Bootm(Hex_value(w(1)))
            Case "boot"
                If env.ContainsKey("bootcmd") Then Run_line(env("bootcmd"))
            Case "reset"
                Send("resetting ..." & nl)
                Power_on()
            Case "reseller"
                File.WriteAllText(Path.Combine(state, "reseller.txt"), w(1) & " " & w(2))
                Send("reseller-id " & w(1) & " " & w(2) & " written" & nl & "resetting ..." & nl)
                Power_on()
            Case Else
                Send("Unknown command '" & w(0) & "' - try 'help'" & nl)
        End Select
    End Sub

    Function Env_text() As String
        Return String.Join(nl, env.Select(Function(pair) pair.Key & "=" & pair.Value)) & nl
    End Function

    Function Hex_value(ByVal text As String) As Long
        Return Convert.ToInt64(text.Replace("0x", ""), 16)
    End Function

    ' The flash sectors that the range from first to last touches.
    Function Sectors(ByVal first As String, ByVal last As String) As Long
        Return (Hex_value(last) - flash.Start) \ sector - (Hex_value(first) - flash.Start) \ sector + 1
    End Function

    Function Region_of(ByVal address As Long, ByVal length As Long) As Memory
        If ram.Holds(address, length) Then Return ram
        If flash.Holds(address, length) Then Return flash
        Throw New ArgumentException("address " & address.ToString("x8") & " ... " & (address + length - 1).ToString("x8") & " out of memory")
    End Function

    Function Is_local(ByVal address As String) As Boolean
        Dim ip As IPAddress = Nothing
        Return IPAddress.TryParse(address, ip) AndAlso (IPAddress.IsLoopback(ip) OrElse
            NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().Any(Function(nic) nic.GetIPProperties().UnicastAddresses.Any(Function(a) a.Address.Equals(ip))))
    End Function

    Function Crc32(ByVal data() As Byte) As UInteger
        Dim table(255) As UInteger
        For i As UInteger = 0 To 255
            Dim c As UInteger = i
            For k As Integer = 1 To 8
                c = If((c And 1UI) <> 0, (c >> 1) Xor &HEDB88320UI, c >> 1)
            Next
            table(i) = c
        Next
        Dim crc As UInteger = &HFFFFFFFFUI
        For Each b As Byte In data
            crc = (crc >> 8) Xor table((crc Xor b) And &HFFUI)
        Next
        Return Not crc
    End Function

    ' A legacy image starts with the magic 27051956: in RAM it is a flasher, which writes the
    ' loader and restarts the box; in flash it is a kernel, which boots.
    Sub Bootm(ByVal address As Long)
        Send("## Booting image at " & address.ToString("x8") & " ..." & nl)
        ' Only the four magic bytes are checked, while U-Boot also verifies the image header and
        ' data checksums before it runs an image.
        If Not Region_of(address, 4).Read(address, 4).SequenceEqual(New Byte() {&H27, &H5, &H19, &H56}) Then
            Send("Bad Magic Number" & nl)
        ElseIf ram.Holds(address) Then
            Send("Starting flasher ..." & nl & "Copy to Flash... done" & nl & "ready with flashing uboot" & nl)
            Power_on()
        Else
            Send("Starting kernel ..." & nl)
            booted = True
        End If
    End Sub

    ' A read request to serverip port 69 asking for blksize 1468, taking 512 when no option
    ' acknowledgement comes; each block is acknowledged and stored from address on.
    Sub Tftp(ByVal address As Long, ByVal name As String)
        Send("Using STMAC device" & nl & "TFTP from server " & env("serverip") & "; our IP address is " & env("ipaddr") & nl & "Filename '" & name & "'." & nl & "Load address: 0x" & address.ToString("x8") & nl & "Loading: ")
        Dim total As Long = 0
        Using udp As New UdpClient(0)
            ' One 30 second wait with no resend of the request or of any acknowledgement, where
            ' U-Boot times out sooner and retransmits several times before giving up.
            udp.Client.ReceiveTimeout = 30000
            Dim request() As Byte = New Byte() {0, 1}.Concat(Text.Encoding.ASCII.GetBytes(name & Chr(0) & "octet" & Chr(0) & "blksize" & Chr(0) & "1468" & Chr(0))).ToArray()
            udp.Send(request, request.Length, New IPEndPoint(IPAddress.Parse(env("serverip")), 69))
            Dim blksize As Integer = 512
            Dim expected As Integer = 1
            Do
                Dim peer As IPEndPoint = Nothing
                Dim packet() As Byte
                Try
                    packet = udp.Receive(peer)
                Catch ex As SocketException
                    Send(nl & "Retry count exceeded; giving up" & nl)
                    Return
                End Try
                Select Case packet(1)
                    Case 6
                        Dim options() As String = Text.Encoding.ASCII.GetString(packet, 2, packet.Length - 2).Split(Chr(0))
                        If options(0).ToLower() = "blksize" Then blksize = CInt(options(1))
                        udp.Send(New Byte() {0, 4, 0, 0}, 4, peer)
                    Case 3
                        Dim block As Integer = packet(2) * 256 + packet(3)
                        If block = expected Then
                            Region_of(address + total, packet.Length - 4).Write(address + total, packet.Skip(4).ToArray())
                            total += packet.Length - 4
                            expected += 1
                            If block Mod 100 = 0 Then Send("#")
                        End If
                        udp.Send(New Byte() {0, 4, packet(2), packet(3)}, 4, peer)
                        If block = expected - 1 And packet.Length - 4 < blksize Then Exit Do
                    Case 5
                        Send(nl & "TFTP error: '" & Text.Encoding.ASCII.GetString(packet, 4, packet.Length - 4).TrimEnd(Chr(0)) & "'" & nl)
                        Return
                End Select
            Loop
        End Using
        Send(nl & "done" & nl & "Bytes transferred = " & total & " (" & total.ToString("x") & " hex)" & nl)
    End Sub

    ' RAM or flash, kept in a file of the state folder.
    Class Memory
        ReadOnly file As FileStream
        ReadOnly Property Start As Long
        ReadOnly size As Long

        Sub New(ByVal name As String, ByVal start As Long, ByVal size As Long, ByVal blank As Byte)
            Me.Start = start
            Me.size = size
            file = New FileStream(name, FileMode.OpenOrCreate)
            If file.Length <> size Then
                file.SetLength(0)
                file.Write(Enumerable.Repeat(blank, size).ToArray(), 0, size)
                file.Flush()
            End If
        End Sub

        Function Holds(ByVal address As Long, Optional ByVal length As Long = 1) As Boolean
            Return address >= Start And address + length <= Start + size
        End Function

        Function Read(ByVal address As Long, ByVal length As Long) As Byte()
            Dim data(length - 1) As Byte
            file.Position = address - Start
            file.Read(data, 0, length)
            Return data
        End Function

        Sub Write(ByVal address As Long, ByVal data() As Byte)
            file.Position = address - Start
            file.Write(data, 0, data.Length)
            file.Flush()
        End Sub
    End Class
End Module
