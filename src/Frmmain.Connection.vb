Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text.RegularExpressions

Partial Public Class Frmmain
    Inherits System.Windows.Forms.Form

    ' Each Bevestig_* that the TFTP server starts off the UI thread hands itself to the UI thread
    ' through one of these, with its progress value.
    Delegate Sub DelegateTrace(ByVal value As Integer)
    Delegate Sub DelegateTrace2(ByVal value As Integer)
    Delegate Sub DelegateTrace3(ByVal value As Integer)
    Delegate Sub DelegateTrace5(ByVal value As Integer)
    Delegate Sub DelegateTrace6(ByVal value As Integer)

    Dim b_maxiInstall As Boolean
    Dim b_ubootRecover As Boolean
    Dim b_Orgflash As Boolean
    Dim debug_crc As Boolean
    Shared crc_table() As UInteger

    Private Sub Trace(ByVal value As Integer)
        Bevestig()
    End Sub

    Private Sub Trace_mini(ByVal value As Integer)
        Bevestig_mini()
    End Sub

    Private Sub Trace_maxi(ByVal value As Integer)
        Bevestig_maxi()
    End Sub

    Private Sub Trace_original(ByVal value As Integer)
        Bevestig_original()
    End Sub

    Private Sub Trace_AT7000(ByVal value As Integer)
        Bevestig_AT7000()
    End Sub

    Private Sub Trace_E2flash(ByVal value As Integer)
        Bevestig_E2flash()
    End Sub

    Private Sub Trace_Orgflash(ByVal value As Integer)
        Bevestig_Orgflash()
    End Sub

    Private Sub Frmmain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The images that the TFTP server sends lie in the program's folder, under the names that
        ' the box asks for.
        fileMini = Path.Combine(My.Application.Info.DirectoryPath, "ubootflasher")
        fileMaxi = Path.Combine(My.Application.Info.DirectoryPath, "uflasherHDbox.app")
        fileUrecover = Path.Combine(My.Application.Info.DirectoryPath, "ubootflasherOrg.app")
        fileUrecAT7000 = Path.Combine(My.Application.Info.DirectoryPath, "urecoverAT_7000.app")
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ValvaNia")
        If key IsNot Nothing Then
            For Each field As TextBox In Network_fields()
                field.Text = key.GetValue(field.Name, field.Text)
            Next
            key.Close()
        End If
    End Sub

    Private Function Network_fields() As TextBox()
        Return {TxtIp, TxtGateway, TxtServerip, TxtSubmask, TxtMac}
    End Function

    Private Sub CmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdSave.Click
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\ValvaNia")
        For Each field As TextBox In Network_fields()
            key.SetValue(field.Name, field.Text)
        Next
        key.Close()
    End Sub

    Private Sub CmdSearchCom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdSearchCom.Click
        CmbPort.Items.Clear()
        CmbPort.Items.AddRange(IO.Ports.SerialPort.GetPortNames())
        If CmbPort.Items.Count > 0 Then CmbPort.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Connect: opens the serial port in CmbPort and the TFTP server, and stops the box's autoboot
    ''' through Timer3. Clicked while connected, it disconnects.
    ''' </summary>
    Private Sub CmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdStart.Click
        If B_Connect Then
            Disconnect()
            Exit Sub
        End If
        Try
            Serial = New IO.Ports.SerialPort(CmbPort.Text, 115200, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
            Serial.Open()
            tftpListener = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
            tftpListener.Bind(New IPEndPoint(IPAddress.Any, 69))
        Catch ex As Exception
            Disconnect()
            MsgBox("Connect failed !!!" & n & n & ex.Message, MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End Try
        TxtSerial.Text = ""
        Dim port As IO.Ports.SerialPort = Serial
        Dim listener As Socket = tftpListener
        Dim reader As New Thread(Sub() Serial_Read(port))
        reader.IsBackground = True
        reader.Start()
        Dim server As New Thread(Sub() Tftp_Listen(listener))
        server.IsBackground = True
        server.Start()
        B_Connect = True
        b_Connected = True
        b_wait_ping = False
        ReDim Stap(20)
        Stap(0) = True
        I_bootstop = 0
        Timer3.Enabled = True
        CmdStart.Text = "Disconnect"
        Enable_box_controls(True)
    End Sub

    Private Sub Disconnect()
        Timer3.Enabled = False
        B_Connect = False
        b_Connected = False
        If Serial IsNot Nothing Then Serial.Close()
        If tftpListener IsNot Nothing Then tftpListener.Close()
        CmdStart.Text = "Connect"
        Enable_box_controls(False)
    End Sub

    Private Sub Enable_box_controls(ByVal enable As Boolean)
        For Each c As Control In New Control() {CmdRead, CmdReadip, CmdReadGate, CmdReadServer, CmdReadSubm, CmdReadMac, CmdMac, CmdBoot, CmdReboot,
                                               GroupBox2, GroupBox3, GroupBox5, GroupBox6, GroupBox7, GroupBox10, GroupBox14, GroupBox17}
            c.Enabled = enable
        Next
    End Sub

    ' Mono raises no DataReceived, so this thread polls the port and hands its text to TxtSerial.
    ' It ends when Disconnect closes the port.
    Private Sub Serial_Read(ByVal port As IO.Ports.SerialPort)
        Try
            Do While port.IsOpen
                If port.BytesToRead > 0 Then
                    TxtSerial.BeginInvoke(New Action(Of String)(AddressOf TxtSerial.AppendText), port.ReadExisting())
                Else
                    Thread.Sleep(10)
                End If
            Loop
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The TFTP server on UDP port 69. The box's read request gives its source port and block size
    ''' and starts, on a thread of its own, the Bevestig_* of the flow that is running; the box's
    ''' acknowledgements go to Oacknr, and its error packet stops the transfer. It ends when
    ''' Disconnect closes the socket.
    ''' </summary>
    Private Sub Tftp_Listen(ByVal listener As Socket)
        Dim packet(65535) As Byte
        Dim remote As EndPoint = New IPEndPoint(IPAddress.Any, 0)
        Try
            Do
                Dim size As Integer = listener.ReceiveFrom(packet, remote)
                Select Case packet(1)
                    Case 1
                        ' File name, mode and option pairs, each ending in a zero byte.
                        Dim fields() As String = System.Text.Encoding.ASCII.GetString(packet, 2, size - 2).Split(Chr(0))
                        SrcP = CType(remote, IPEndPoint).Port
                        L_Blksize = 0
                        For i As Integer = 2 To fields.Length - 2 Step 2
                            If fields(i).ToLower = "blksize" Then L_Blksize = Val(fields(i + 1))
                        Next
                        b_send = True
                        Dim transfer As ThreadStart = Nothing
                        Select Case True
                            Case b_miniInstall : transfer = AddressOf Bevestig_mini
                            Case b_maxiInstall : transfer = AddressOf Bevestig_maxi
                            Case b_ubootRecover : transfer = AddressOf Bevestig_original
                            Case b_recovery : transfer = AddressOf Bevestig_AT7000
                            Case b_E2flash : transfer = AddressOf Bevestig_E2flash
                            Case b_Orgflash : transfer = AddressOf Bevestig_Orgflash
                        End Select
                        If transfer IsNot Nothing Then
                            Dim sender As New Thread(transfer)
                            sender.IsBackground = True
                            sender.Start()
                        End If
                    Case 4
                        Oacknr = packet(2) * 256 + packet(3)
                    Case 5
                        b_send = False
                End Select
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Serial_Write(ByVal command As String)
        Serial.Write(command)
    End Sub

    ' True while the boot loader's prompt ends the serial text.
    Private Function Prompt() As Boolean
        Dim last As String = TxtSerial.Text.TrimEnd()
        Return last.EndsWith("HDBOX>") Or last.EndsWith("STi710x>")
    End Function

    ' The Maxi U-boot answers with HDBOX>, the original loader with STi710x>.
    Private Sub Check_MaxiUboot()
        b_at7000_org = TxtSerial.Text.Contains("STi710x>")
    End Sub

    ' The box's start banner names its reseller-id and loader.
    Private Sub Check_Reseller()
        Dim found As Match = Regex.Match(TxtSerial.Text, "reseller-id:[ \t]*(\S+)[ \t]+(\S+)")
        If found.Success Then
            TxtCReseller.Text = found.Groups(1).Value
            TxtCLoader.Text = found.Groups(2).Value
        End If
    End Sub

    Private Sub Read_BoxSettings()
        TxtSerial.Text = ""
        Serial_Write("printenv" & vbLf)
        Do Until Prompt()
            Application.DoEvents()
        Loop
        TextBox5.Text = Env_value("ipaddr")
        TextBox4.Text = Env_value("gatewayip")
        TextBox3.Text = Env_value("serverip")
        TextBox2.Text = Env_value("netmask")
        TextBox1.Text = Env_value("ethaddr")
    End Sub

    ' The value of a name=value line that printenv left in TxtSerial.
    Private Function Env_value(ByVal name As String) As String
        Return Regex.Match(TxtSerial.Text, "^" & name & "=(.*?)\r?$", RegexOptions.Multiline).Groups(1).Value
    End Function

    ''' <summary>
    ''' "Write to ...": the field beside the button is set and saved on the box, then Timer2 reads
    ''' the box's settings back.
    ''' </summary>
    Private Sub CmdReadip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdReadip.Click, CmdReadGate.Click, CmdReadServer.Click, CmdReadSubm.Click, CmdReadMac.Click
        Dim setting As String = ""
        Select Case True
            Case sender Is CmdReadip : setting = "ipaddr " & IP_adres(Trim(TxtIp.Text))
            Case sender Is CmdReadGate : setting = "gatewayip " & IP_adres(Trim(TxtGateway.Text))
            Case sender Is CmdReadServer : setting = "serverip " & IP_adres(Trim(TxtServerip.Text))
            Case sender Is CmdReadSubm : setting = "netmask " & IP_adres(Trim(TxtSubmask.Text))
            Case sender Is CmdReadMac : setting = "ethaddr " & Trim(TxtMac.Text)
        End Select
        TxtSerial.Text = ""
        Serial_Write("set " & setting & ";saveenv" & vbLf)
        Do Until Prompt()
            Application.DoEvents()
        Loop
        Timer2.Enabled = True
    End Sub

    Private Sub CmdMac_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdMac.Click
        Read_BoxSettings()
        TxtMac.Text = TextBox1.Text
    End Sub

    ' Drops the leading zeros of each number of a padded address such as 192.168.001.010; any
    ' other text, a MAC address among them, stays as it is.
    Private Function IP_adres(ByVal adres As String) As String
        Dim parts() As String = adres.Split("."c)
        If parts.Length <> 4 Or Not parts.All(Function(p) p <> "" And p.All(AddressOf Char.IsDigit)) Then Return adres
        Return String.Join(".", parts.Select(Function(p) CStr(CInt(p))))
    End Function

    Private Sub Send_settings()
        Serial_Write("set serverip " & TxtServerip.Text & ";set gatewayip " & TxtGateway.Text & ";set ipaddr " & TxtIp.Text & ";set netmask 255.255.255.0" & vbLf)
    End Sub

    Private Function Custom_file() As String
        Return Path.Combine(My.Application.Info.DirectoryPath, "custom_bootargs.txt")
    End Function

    ' Reads the custom bootargs file, name=value a line, into CustomBootargs; a missing file
    ' reads as empty.
    Private Sub Load_Custom_bootargs()
        CustomBootargs = ""
        If IO.File.Exists(Custom_file()) Then CustomBootargs = IO.File.ReadAllText(Custom_file())
    End Sub

    ' Mono's Process.Start opens no document here, so the file goes to the desktop's opener.
    Private Sub CmdCustom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCustom.Click
        If Not IO.File.Exists(Custom_file()) Then IO.File.WriteAllText(Custom_file(), "")
        Process.Start("xdg-open", Custom_file())
    End Sub

    ' The box's environment, name=value a line, into a file chosen with SaveFileDialog1.
    Private Sub CmdSaveBootargs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdSaveBootargs.Click
        TxtSerial.Text = ""
        Serial_Write("printenv" & vbLf)
        Do Until Prompt()
            Application.DoEvents()
        Loop
        SaveFileDialog1.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            IO.File.WriteAllLines(SaveFileDialog1.FileName, TxtSerial.Lines.Where(Function(line) line.Contains("=")).Select(Function(line) line.TrimEnd(vbCr)))
        End If
    End Sub

    ' An E2 image fills flash A0040000 ... A1FFFFFF, &H1FC0000 bytes: True for a file of another size.
    Private Function Check_E2_file(ByVal file As String) As Boolean
        Return New FileInfo(file).Length <> &H1FC0000
    End Function

    ' CmdFullO's caption follows the tab shown, and picks Flash_E2 or Flash_Org.
    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TabControl1.Click
        If TabControl1.SelectedTab Is TabPage6 Then
            CmdFullO.Text = "Flash E2"
            CmdFullO.Enabled = TxtFullO.Text <> "" And B_Connect
        ElseIf TabControl1.SelectedTab Is TabPage7 Then
            CmdFullO.Text = "Flash Original"
            CmdFullO.Enabled = TxtFullO1.Text <> "" And B_Connect
        End If
    End Sub

    ' "Allow Manual Change" lets the reseller-id and loader be typed in.
    Private Sub ChkManual_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkManual.CheckedChanged
        TxtReseller.ReadOnly = Not ChkManual.Checked
        TxtLoader.ReadOnly = Not ChkManual.Checked
    End Sub

    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdExit.Click
        Disconnect()
        Close()
    End Sub

    ' Appends a time-stamped line to the log in the program's folder.
    Private Sub Debug_log(ByVal line As String)
        IO.File.AppendAllText(Path.Combine(My.Application.Info.DirectoryPath, "debug.log"), Now.ToString("yyyy-MM-dd HH:mm:ss ") & line & n)
    End Sub

    Private Function GetCRC32(ByVal file As String) As String
        Return GetCRC32_bootarg(IO.File.ReadAllBytes(file))
    End Function

    ' The CRC-32 that the box's crc command computes, as eight upper-case hex digits.
    Private Function GetCRC32_bootarg(ByVal data() As Byte) As String
        If crc_table Is Nothing Then
            Dim table(255) As UInteger
            For i As UInteger = 0 To 255
                Dim c As UInteger = i
                For k As Integer = 1 To 8
                    c = If((c And 1UI) <> 0, &HEDB88320UI Xor (c >> 1), c >> 1)
                Next
                table(i) = c
            Next
            crc_table = table
        End If
        Dim crc As UInteger = &HFFFFFFFFUI
        For Each b As Byte In data
            crc = crc_table((crc Xor b) And &HFFUI) Xor (crc >> 8)
        Next
        Return Hex(crc Xor &HFFFFFFFFUI).PadLeft(8, "0"c)
    End Function

End Class
