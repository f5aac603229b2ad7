' Drives a boot-loader console over the serial link to install a firmware image. The file pickers
' and text-box handlers enable the single flash button, and its caption chooses Flash_E2 or
' Flash_Org. Both routines run as stages held in the shared Stap array. A stage fires only when
' its flag is set, the console shows a prompt and the link is up; it then clears its flag and sets
' the next one. Each stage writes a command with Serial_Write and spins on Prompt() with
' Application.DoEvents, so TxtSerial keeps filling while the UI thread waits. Timer3_Tick
' separately sends line feeds until a known loader prompt appears.
Imports System.Threading

Partial Public Class Frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True only while Flash_E2 runs: set at its start and cleared at its shared exit E_.
    ''' </summary>
    Dim b_E2flash As Boolean
    ''' <summary>
    ''' Counts the line feeds sent by Timer3_Tick; once it exceeds 20 the stop attempt is given up.
    ''' It is not reset here, so a later attempt starts from the old count.
    ''' </summary>
    Dim I_bootstop As Integer
    ''' <summary>
    ''' Set when Timer3_Tick stops, whether a prompt was seen or the count ran out.
    ''' </summary>
    Dim B_bootstop As Boolean

    ''' <summary>
    ''' Read in Timer3_Tick for the wrong-hardware warning, which shows only while B_Connect is set.
    ''' </summary>
    Dim b_WHbox As Boolean

    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents ChkUSBflashE2 As System.Windows.Forms.CheckBox

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        If Timer4.Enabled Then Timer4.Enabled = False
        ' Either prompt text means the loader is waiting for input. After 21 ticks without one,
        ' the counter exceeds 20 and this same branch ends the attempt, so Check_MaxiUboot and
        ' Check_Reseller still run before the failure message.
        If TxtSerial.Text.Contains("HDBOX>") Or TxtSerial.Text.Contains("STi710x>") Or I_bootstop > 20 Then
            Timer3.Enabled = False
            B_bootstop = True
            Check_MaxiUboot()
            Check_Reseller()
            If B_Connect And b_WHbox Then MsgBox("Wrong Box Hardware detection !!! This ART is for the AV7000" & vbNewLine & vbNewLine & "Please check if you have the correct box", vbExclamation, Text)
            If I_bootstop > 20 Then
                Debug_log("Bootstop Failed !!!")
                MsgBox("Bootstop Failed !!!" & vbNewLine & vbNewLine & "Pleas close WELRERIO Recovery Tool and try again.", vbExclamation, Text)
            End If
        Else
            I_bootstop += 1
            Debug.Print("BOOTSTOP" + Str(I_bootstop))
            Debug_log("Send stop" + Str(I_bootstop))
            ' A bare line feed is sent on each tick until a prompt shows up in TxtSerial.
            Serial_Write(vbLf)
        End If
    End Sub

    ''' <summary>
    ''' A cancelled dialog leaves TxtFullO unchanged.
    ''' </summary>
    Private Sub CmdSelFullO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSelFullO.Click
        OpenFileDialog1.Filter = "E2-images (*.img)|*.img|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = "Select image"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TxtFullO.Text = OpenFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' Clearing the path fires TxtFullO_TextChanged, which disables CmdFullO.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        TxtFullO.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TxtFullO1.Text = ""
    End Sub

    ''' <summary>
    ''' VB compares a string with Nothing as with the empty string, so an empty path or no
    ''' connection disables the button.
    ''' </summary>
    Private Sub TxtFullO_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtFullO.TextChanged
        If TxtFullO.Text <> Nothing And B_Connect Then
            CmdFullO.Enabled = True
        Else
            CmdFullO.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Drives the same CmdFullO as TxtFullO_TextChanged, so whichever box changed last decides
    ''' whether the button is enabled.
    ''' </summary>
    Private Sub TxtFullO1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtFullO1.TextChanged
        If TxtFullO1.Text <> Nothing And B_Connect Then
            CmdFullO.Enabled = True
        Else
            CmdFullO.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The button's caption, not which path box is filled, chooses the routine.
    ''' </summary>
    Private Sub CmdFullO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFullO.Click
        If CmdFullO.Text = "Flash E2" Then
            Flash_E2()
        Else
            Flash_Org()
        End If
    End Sub

    Private Sub CmdSelFullO1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSelFullO1.Click
        OpenFileDialog1.Filter = "Original-images (*.img)|*.img|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = "Select image"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TxtFullO1.Text = OpenFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' Installs the E2 image in stages 0 to 9 of Stap: ping and network settings, load into RAM by
    ''' TFTP or from USB, RAM CRC, erase, write, flash CRC and boot entries. Any failure jumps to
    ''' E_, which restores the controls and re-arms Stap(0).
    ''' </summary>
    Private Sub Flash_E2()
        ' Controls stay disabled for the whole run, because DoEvents keeps the form live while the
        ' waits spin.
        CmdFullO.Enabled = False
        CmdBoot.Enabled = False
        CmdReboot.Enabled = False
        ChkUSBflashE2.Enabled = False
        ' b_start_transfer stays True until success or the exit. b_wait_ping False forces a ping
        ' unless b_at7000_org is set.
        b_E2flash = True
        b_wait_ping = False
        b_start_transfer = True
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        GroupBox11.Enabled = False
        GroupBox3.Enabled = False
        GroupBox5.Enabled = False
        GroupBox6.Enabled = False
        GroupBox7.Enabled = False
        GroupBox8.Enabled = False
        GroupBox14.Enabled = False
        GroupBox17.Enabled = False
        TxtStatus11.Text = ""
        TxtSerial.Text = ""
        TxtStatus11.AppendText("Install E2 flash image" + vbNewLine)
        ' Check_E2_file returns True for a bad size. For USB the check is skipped, because the box
        ' loads the file itself.
        If ChkUSBflashE2.Checked = False Then
            If Check_E2_file(TxtFullO.Text) Then
                TxtStatus11.AppendText(vbNewLine & "Wrong filesize !  Install aborted" & vbNewLine)
                MsgBox("E2 flash file wrong filesize !!!" & vbNewLine & vbNewLine & "Please check your E2 flash file", vbExclamation, Me.Text)
                GoTo E_
            End If
        End If
        ' With b_at7000_org the ping is skipped and the next block goes straight to the network
        ' settings.
        If b_at7000_org Then b_wait_ping = True
        If Not b_wait_ping And Stap(0) And b_Connected Then
            TxtStatus11.AppendText("Ping ServerIP ( " & TxtServerip.Text & " )...")
            TxtSerial.Refresh()
            Serial_Write("ping " & TxtServerip.Text & vbLf)
            ' Prompt() turning True marks the end of the ping output, so TxtSerial then holds the
            ' reply tested below.
            Do Until Prompt()
                Application.DoEvents()
            Loop
            TxtStatus11.AppendText(vbTab & "Done" + vbNewLine)
            If Not TxtSerial.Text.Contains("is alive") Then
                TxtStatus11.AppendText("Ping to serverIP (PC) Failed !!!" + vbNewLine)
                MsgBox("Ping to serverIP (PC) Failed !!!" & vbNewLine & vbNewLine & "Please check your network", vbExclamation, Me.Text)
                GoTo E_
            End If
            b_wait_ping = True
            TxtStatus11.AppendText("Host is alive" + vbNewLine)
        End If
        If b_wait_ping And Stap(0) And b_Connected Then
            TxtSerial.Text = ""
            TxtStatus11.AppendText("Set IP-adress and serverIP...")
            ' Only this branch stores the settings with saveenv; the other branch just sets
            ' serverip and ipaddr.
            If Not b_at7000_org Then
                Serial_Write("set serverip " & TxtServerip.Text & ";set gatewayip " & TxtGateway.Text & ";set ipaddr " & TxtIp.Text & ";set netmask 255.255.255.0" & vbLf)
                Thread.Sleep(200)
                Do Until Prompt()
                    Application.DoEvents()
                Loop
                TxtSerial.Text = ""
                Serial_Write("saveenv" & vbLf)
                Thread.Sleep(100)
            Else
                Serial_Write("set serverip " & TxtServerip.Text & ";set ipaddr " & TxtIp.Text & vbLf)
                Thread.Sleep(100)
            End If
            TxtStatus11.AppendText(vbTab & "Done" + vbNewLine)
            Do Until Prompt()
                Application.DoEvents()
            Loop
            ' Each stage clears its own flag and sets the next, so the stages run in order within
            ' this one call.
            Stap(0) = False
            Stap(1) = True
        End If

' Target of the port restart below; jumping here runs the load again with Stap(1) set.
Upload_:
        If Stap(1) And Prompt() And b_Connected Then
            If ChkUSBflashE2.Checked = True Then
                TxtStatus11.AppendText("Reading image from USB device" + vbNewLine)
                Debug_log("Uploading image using USB")
            Else
                TxtStatus11.AppendText("Uploading image...")
                Debug_log("Uploading image using TFTP")
            End If
            TxtStatus11.Refresh()
            TxtSerial.Text = ""
            b_installing = True
            B_Pauze_log = True
            ' b_at7000_org picks RAM at a4000000 instead of a5000000, and every later RAM command
            ' uses the same base.
            If Not b_at7000_org Then
                If ChkUSBflashE2.Checked = False Then
                    ' TFTP asks for a fixed file name; the path in TxtFullO is only size-checked
                    ' and is not sent.
                    Serial_Write("tftp a5000000 urecoverAT_7000.app" & vbLf)
                Else
                    Serial_Write("usb reset" & vbLf)
                    Do Until Prompt()
                        Application.DoEvents()
                    Loop
                    ' After usb reset returns, the code waits five more seconds before fatload.
                    ' TxtSerial is cleared so that the Unable to read test sees only fatload's
                    ' output.
                    Thread.Sleep(5000)
                    TxtSerial.Text = ""
                    Serial_Write("fatload usb 0:1 a5000000 e2flash_7000.img" & vbLf)
                End If
            Else
                If ChkUSBflashE2.Checked = False Then
                    Serial_Write("tftp a4000000 urecoverAT_7000.app" & vbLf)
                Else
                    Serial_Write("usb reset" & vbLf)
                    Do Until Prompt()
                        Application.DoEvents()
                    Loop
                    Thread.Sleep(5000)
                    TxtSerial.Text = ""
                    Serial_Write("fatload usb 0:1 a4000000 e2flash_7000.img" & vbLf)
                End If
            End If
            Thread.Sleep(500)
            Dim i As Integer = Nothing
            Do Until Prompt()
                Application.DoEvents()
                ' A source port from 1 to 1023 restarts the TFTP load once per distinct port.
                ' old_SrcP remembers the port, Chr(3) breaks the running command, and the prompt
                ' must return before the jump.
                If SrcP < 1024 And SrcP > 0 And SrcP <> old_SrcP And ChkUSBflashE2.Checked = False Then
                    old_SrcP = SrcP
                    Debug.Print("Restart upload, port number to low: " & Str(SrcP))
                    Debug_log("Restart upload, port number to low: " & Str(SrcP))
                    TxtStatus11.AppendText(vbTab & vbTab & "Aborted !!!" + vbNewLine)
                    TxtStatus11.AppendText("Restart upload, port number to low: " & Str(SrcP) & n)
                    Stap(3) = False
                    Stap(4) = False
                    Stap(1) = True
                    If Serial.IsOpen Then Serial_Write(Chr(3) & vbLf)
                    Do Until Prompt()
                        Application.DoEvents()
                    Loop
                    GoTo Upload_
                End If
                ' One dot is added every 200 ms; when i reaches 121 a line break is added and the
                ' count starts over.
                i += 1
                TxtStatus11.AppendText(".")
                If i > 120 Then
                    i = 0
                    TxtStatus11.AppendText(vbNewLine)
                End If
                Thread.Sleep(200)
                If ChkUSBflashE2.Checked = True And TxtSerial.Text.Contains("Unable to read") Then
                    Debug.Print("USB Upload Failed !!!")
                    TxtStatus11.AppendText("USB Upload Failed !!!" & crc & n)
                    MsgBox("USB Upload Failed !!!" & vbNewLine & vbNewLine & "Unable to read from USB 0:1" & vbNewLine & "Please Check Filename ""e2flash_7000.img""", vbExclamation, Me.Text)
                    GoTo E_
                End If
            Loop
            B_Pauze_log = False
            Stap(1) = False
            Stap(2) = True
            TxtStatus11.AppendText(vbTab & vbTab & "Done" + vbNewLine)
        End If
        If Stap(2) And Prompt() And b_Connected Then
            TxtStatus11.AppendText("Check CRC...")
            TxtSerial.Text = ""
            crc = ""
            If Not b_at7000_org Then
                ' The length sets the range the loader reports: a5000000 + 1FC0000 − 1 = a6fbffff,
                ' the text stage 3 looks for (a5fbffff from a4000000).
                Serial_Write("crc a5000000 1FC0000" & vbLf)
            Else
                Serial_Write("crc a4000000 1FC0000" & vbLf)
            End If
            Do Until Prompt()
                Application.DoEvents()
            Loop
            Stap(2) = False
            Stap(3) = True
            TxtStatus11.AppendText(vbTab & vbTab & "Done" + vbNewLine)
        End If
        ' If neither range line is found, Stap(3) stays set and no later stage runs. The run then
        ' ends at E_ without a message.
        If Stap(3) And (TxtSerial.Text.Contains("CRC32 for a5000000 ... a6fbffff") Or TxtSerial.Text.Contains("CRC32 for a4000000 ... a5fbffff")) And b_Connected Then
            ' InStr is 1-based and +4 skips "==> ". If "==>" starts at 40, Mid takes characters 44
            ' to 51, the eight hex digits.
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            ' For USB the expected value is taken from this RAM CRC, so this check passes and
            ' stage 7 compares the flash against what was loaded.
            If ChkUSBflashE2.Checked = True Then CRC32 = crc
            Debug.Print("CRC: " & crc)
            If crc = CRC32 Then
                Debug.Print("CRC check OK")
                TxtStatus11.AppendText("CRC check OK" & "  ==> " & crc & n)
            Else
                Debug.Print("CRC check Failed !!!")
                TxtStatus11.AppendText("CRC check Failed !!! " & crc & n)
                MsgBox("CRC check Failed !!!", vbExclamation, Me.Text)
                GoTo E_
            End If
            Do Until Prompt()
                Application.DoEvents()
            Loop
            Stap(3) = False
            Stap(4) = True
        End If
        If Stap(4) And Prompt() And b_Connected Then
            TxtStatus11.AppendText("Erase data" + vbNewLine)
            TxtSerial.Text = ""
            ' The erase range matches the write range: A0040000 + 1FC0000 − 1 = A1FFFFFF.
            Serial_Write("erase A0040000 A1FFFFFF" & vbLf)
            Dim n As Integer = Nothing
            ' Same dot progress as the load, with a line break after 201 dots.
            Do Until Prompt()
                n += 1
                Application.DoEvents()
                TxtStatus11.AppendText(".")
                If n > 200 Then
                    n = 0
                    TxtStatus11.AppendText(vbNewLine)
                End If
                Thread.Sleep(200)
            Loop
            Stap(4) = False
            Stap(5) = True
            TxtStatus11.AppendText("Done" + vbNewLine)
        End If
        If Stap(5) And Prompt() And b_Connected Then
            TxtStatus11.AppendText("Write data" + vbNewLine)
            TxtSerial.Text = ""
            If Not b_at7000_org Then
                ' Copies 1FC0000 bytes from the RAM base used for the load to flash at A0040000.
                Serial_Write("cp.b a5000000 A0040000 1FC0000" & vbLf)
            Else
                Serial_Write("cp.b a4000000 A0040000 1FC0000" & vbLf)
            End If
            Dim n As Integer = Nothing
            Do Until Prompt()
                n += 1
                Application.DoEvents()
                TxtStatus11.AppendText(".")
                If n > 200 Then
                    n = 0
                    TxtStatus11.AppendText(vbNewLine)
                End If
                Thread.Sleep(200)
                TxtStatus11.Focus()
            Loop
            Stap(5) = False
            Stap(6) = True
            TxtStatus11.AppendText("Done" + vbNewLine)
        End If
        If Stap(6) And Prompt() And b_Connected Then
            TxtStatus11.AppendText("Check CRC...")
            TxtSerial.Text = ""
            crc = ""
            ' CRC over the written flash range; stage 7 expects the loader to report a0040000 ...
            ' a1ffffff.
            Serial_Write("crc A0040000 1FC0000" & vbLf)
            TxtStatus11.Focus()
            Do Until Prompt()
                Application.DoEvents()
            Loop
            Stap(6) = False
            Stap(7) = True
            TxtStatus11.AppendText(vbTab & vbTab & "Done" + vbNewLine)
        End If
        If Stap(7) And TxtSerial.Text.Contains("CRC32 for a0040000 ... a1ffffff") And b_Connected Then
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            Debug.Print("CRC: " & crc)
            ' Compared with CRC32, which for USB is the RAM CRC taken in stage 3.
            If crc = CRC32 Then
                Debug.Print("CRC check OK")
                TxtStatus11.AppendText("CRC check OK" & "  ==> " & crc & n)
            Else
                Debug.Print("CRC check Failed !!!")
                TxtStatus11.AppendText("CRC check Failed !!!" + vbNewLine)
                MsgBox("CRC check Failed !!!", vbExclamation, Me.Text)
                GoTo E_
            End If
            TxtStatus11.Focus()
            Do Until Prompt()
                Application.DoEvents()
            Loop
            Stap(7) = False
            Stap(8) = True
        End If
        If Stap(8) And Prompt() And b_Connected Then
            ' Defines boot entry 9 to boot from flash at a0040000, makes it the default and saves
            ' the environment. The loop below sends the six lines in order.
            Dim bootargs() As String = {"set bootdesc_9 '---e2-flash---'", _
                    "set bootcmd_9 'run bootargs_9;bootm a0040000'", _
                    "set bootargs_9 'set bootargs console=ttyAS1,115200 root=/dev/mtdblock2 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=0 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'", _
                    "set default 9", _
                    "set menutimeout 2000", _
                    "saveenv"}
            TxtStatus11.AppendText("Set bootargs for E2..." & vbNewLine & vbNewLine)
            TxtSerial.Text = ""
            TxtStatus11.Focus()
            ' Each line waits for the prompt and then 200 ms more before the next one is sent.
            For i As Integer = 0 To 5
                TxtSerial.Text = ""
                TxtStatus11.AppendText(bootargs(i) & n)
                TxtStatus11.SelectionStart = TxtStatus11.TextLength
                TxtStatus11.Focus()
                Serial_Write(bootargs(i) & vbLf)
                Do Until Prompt()
                    Application.DoEvents()
                Loop
                Thread.Sleep(200)
            Next
            TxtStatus11.AppendText(vbNewLine & "Done" + vbNewLine)
            TxtStatus11.Focus()
            Stap(8) = False
            Stap(9) = True
        End If
        ' Only a run that reached the boot entries is reported as installed.
        If Not Stap(9) Then GoTo E_
        b_start_transfer = False
        MsgBox("Enigma2 Image installed." & vbNewLine & "Press the 'boot' button or power off - power on your AT7000", vbInformation, Me.Text)
' Shared exit for success and abort; GroupBox11 comes back only when USB was not chosen.
E_:
        CmdFullO.Enabled = True
        CmdBoot.Enabled = True
        CmdReboot.Enabled = True
        ChkUSBflashE2.Enabled = True
        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        If ChkUSBflashE2.Checked = False Then GroupBox11.Enabled = True
        GroupBox3.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        GroupBox7.Enabled = True
        GroupBox8.Enabled = True
        GroupBox14.Enabled = True
        GroupBox17.Enabled = True
        b_start_transfer = False
        b_E2flash = False
        ' Stap needs at least 21 entries. All flags are cleared, then Stap(0) is set again only
        ' while connected, so the next run starts at the ping.
        For n As Integer = 0 To 20
            Stap(n) = False
        Next
        If B_Connect Then
            b_wait_ping = False
            Stap(0) = True
        End If
    End Sub

    ''' <summary>
    ''' Flashes an original 32 MiB image like Flash_E2: its part from 3 MiB on, &H1D00000 bytes, goes
    ''' to RAM through Bevestig_Orgflash and from there to flash A0300000 ... A1FFFFFF, as in
    ''' Recovery_AT7000. Stages in Stap: 0 ping and network, 1 load, 2 and 3 RAM CRC, 4 erase, 5
    ''' write, 6 and 7 flash CRC. A failed step jumps to O_.
    ''' </summary>
    Private Sub Flash_Org()
        CmdFullO.Enabled = False
        CmdBoot.Enabled = False
        CmdReboot.Enabled = False
        ' b_Orgflash marks this install as running until O_ clears it.
        b_Orgflash = True
        b_wait_ping = False
        b_start_transfer = True
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        GroupBox15.Enabled = False
        GroupBox3.Enabled = False
        GroupBox5.Enabled = False
        GroupBox6.Enabled = False
        GroupBox7.Enabled = False
        GroupBox8.Enabled = False
        GroupBox10.Enabled = False
        GroupBox17.Enabled = False
        TxtStatus12.Text = ""
        TxtSerial.Text = ""
        TxtStatus12.AppendText("Install original flash image" + vbNewLine)
        ' The file must be exactly &H2000000 bytes (33,554,432).
        If New System.IO.FileInfo(TxtFullO1.Text).Length <> &H2000000 Then
            TxtStatus12.AppendText(vbNewLine & "Wrong filesize !  Install aborted" & vbNewLine)
            MsgBox("Original flash file wrong filesize !!!" & vbNewLine & vbNewLine & "Please check your original flash file", vbExclamation, Me.Text)
            GoTo O_
        End If
        ' As in Flash_E2, b_at7000_org skips the ping.
        If b_at7000_org Then b_wait_ping = True
        If Not b_wait_ping And Stap(0) And b_Connected Then
            TxtStatus12.AppendText("Ping ServerIP ( " & TxtServerip.Text & " )...")
            Serial_Write("ping " & TxtServerip.Text & vbLf)
            Do Until Prompt()
                Application.DoEvents()
            Loop
            TxtStatus12.AppendText(vbTab & "Done" + vbNewLine)
            If Not TxtSerial.Text.Contains("is alive") Then
                TxtStatus12.AppendText("Ping to serverIP (PC) Failed !!!" + vbNewLine)
                MsgBox("Ping to serverIP (PC) Failed !!!" & vbNewLine & vbNewLine & "Please check your network", vbExclamation, Me.Text)
                GoTo O_
            End If
            b_wait_ping = True
            TxtStatus12.AppendText("Host is alive" + vbNewLine)
        End If
        If b_wait_ping And Stap(0) And b_Connected Then
            TxtSerial.Text = ""
            TxtStatus12.AppendText("Set IP-adress and serverIP...")
            ' Unlike Flash_E2, the network variables are sent by Send_settings.
            Send_settings()
            TxtStatus12.AppendText(vbTab & "Done" + vbNewLine)
            Do Until Prompt()
                Application.DoEvents()
            Loop
            Stap(0) = False
            Stap(1) = True
        End If

Upload_O:
        If Stap(1) And Prompt() And b_Connected Then
            TxtStatus12.AppendText("Uploading image...")
            TxtStatus12.Refresh()
            TxtSerial.Text = ""
            b_installing = True
            B_Pauze_log = True
            ' As in Flash_E2, b_at7000_org selects RAM at a4000000 instead of a5000000.
            If Not b_at7000_org Then
                ' Only the file name without its folder is sent, so the TFTP server must offer the
                ' selected file under that name.
                Serial_Write("tftp a5000000 " & System.IO.Path.GetFileName(TxtFullO1.Text) & vbLf)
            Else
                Serial_Write("tftp a4000000 " & System.IO.Path.GetFileName(TxtFullO1.Text) & vbLf)
            End If
            Thread.Sleep(500)
            Do Until Prompt()
                Application.DoEvents()
                ' Same one-restart-per-port rule as Flash_E2, applied on every run because this
                ' path has no USB option.
                If SrcP < 1024 And SrcP > 0 And SrcP <> old_SrcP Then
                    old_SrcP = SrcP
                    Debug_log("Restart upload, port number to low: " & Str(SrcP))
                    TxtStatus12.AppendText(vbTab & vbTab & "Aborted !!!" + vbNewLine)
                    Stap(3) = False
                    Stap(4) = False
                    Stap(1) = True
                    If Serial.IsOpen Then Serial_Write(Chr(3) & vbLf)
                    Do Until Prompt()
                        Application.DoEvents()
                    Loop
                    GoTo Upload_O
                End If
                TxtStatus12.AppendText(".")
                Thread.Sleep(200)
            Loop
            B_Pauze_log = False
            Stap(1) = False
            Stap(2) = True
            TxtStatus12.AppendText(vbTab & vbTab & "Done" + vbNewLine)
        End If
        If Stap(2) And Prompt() And b_Connected Then
            TxtStatus12.AppendText("Check CRC...")
            TxtSerial.Text = ""
            If Not b_at7000_org Then
                ' a5000000 + 1D00000 − 1 = a6cfffff, the range stage 3 looks for; from a4000000 it
                ' is a5cfffff.
                Serial_Write("crc a5000000 1d00000" & vbLf)
            Else
                Serial_Write("crc a4000000 1d00000" & vbLf)
            End If
            Do Until Prompt()
                Application.DoEvents()
            Loop
            Stap(2) = False
            Stap(3) = True
            TxtStatus12.AppendText(vbTab & vbTab & "Done" + vbNewLine)
        End If
        ' A missing range line leaves Stap(3) set, and the run ends at O_ without a message.
        ' Unlike Flash_E2, no wait for the prompt follows a match.
        If Stap(3) And (TxtSerial.Text.Contains("CRC32 for a5000000 ... a6cfffff") Or TxtSerial.Text.Contains("CRC32 for a4000000 ... a5cfffff")) And b_Connected Then
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            If crc = CRC32 Then
                TxtStatus12.AppendText("CRC check OK" & "  ==> " & crc & n)
            Else
                TxtStatus12.AppendText("CRC check Failed !!! " & crc & n)
                MsgBox("CRC check Failed !!!", vbExclamation, Me.Text)
                GoTo O_
            End If
            Stap(3) = False
            Stap(4) = True
        End If
        If Stap(4) And Prompt() And b_Connected Then
            TxtStatus12.AppendText("Erase data" + vbNewLine)
            TxtSerial.Text = ""
            ' A0300000 + 1D00000 − 1 = A1FFFFFF, so the erase covers exactly the bytes the copy
            ' writes.
            Serial_Write("erase A0300000 A1FFFFFF" & vbLf)
            Do Until Prompt()
                Application.DoEvents()
                TxtStatus12.AppendText(".")
                Thread.Sleep(200)
            Loop
            Stap(4) = False
            Stap(5) = True
            TxtStatus12.AppendText("Done" + vbNewLine)
        End If
        If Stap(5) And Prompt() And b_Connected Then
            TxtStatus12.AppendText("Write data" + vbNewLine)
            TxtSerial.Text = ""
            If Not b_at7000_org Then
                Serial_Write("cp.b a5000000 A0300000 1d00000" & vbLf)
            Else
                Serial_Write("cp.b a4000000 A0300000 1d00000" & vbLf)
            End If
            Do Until Prompt()
                Application.DoEvents()
                TxtStatus12.AppendText(".")
                Thread.Sleep(200)
            Loop
            Stap(5) = False
            Stap(6) = True
            TxtStatus12.AppendText("Done" + vbNewLine)
        End If
        If Stap(6) And Prompt() And b_Connected Then
            TxtStatus12.AppendText("Check CRC...")
            TxtSerial.Text = ""
            Serial_Write("crc A0300000 1d00000" & vbLf)
            Do Until Prompt()
                Application.DoEvents()
            Loop
            Stap(6) = False
            Stap(7) = True
            TxtStatus12.AppendText(vbTab & vbTab & "Done" + vbNewLine)
        End If
        ' Both CRC checks compare against the same CRC32, so RAM and flash must hold identical
        ' data.
        If Stap(7) And TxtSerial.Text.Contains("CRC32 for a0300000 ... a1ffffff") And b_Connected Then
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            If crc = CRC32 Then
                TxtStatus12.AppendText("CRC check OK" & "  ==> " & crc & n)
            Else
                TxtStatus12.AppendText("CRC check Failed !!!" + vbNewLine)
                MsgBox("CRC check Failed !!!", vbExclamation, Me.Text)
                GoTo O_
            End If
            Stap(7) = False
            Stap(8) = True
        End If
        ' Stap(8) is set only after the flash CRC matches, so any stage that did not finish ends
        ' here without the success message.
        If Not Stap(8) Then GoTo O_
        b_start_transfer = False
        MsgBox("Original Image installed." & vbNewLine & "Press the 'boot' button or power off - power on your AT7000", vbInformation, Me.Text)
' Shared exit for both success and abort.
O_:
        CmdFullO.Enabled = True
        CmdBoot.Enabled = True
        CmdReboot.Enabled = True
        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        GroupBox15.Enabled = True
        GroupBox3.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        GroupBox7.Enabled = True
        GroupBox8.Enabled = True
        GroupBox10.Enabled = True
        GroupBox17.Enabled = True
        b_start_transfer = False
        b_Orgflash = False
        ' Same reset as in Flash_E2: flags 0 to 20 are cleared, and Stap(0) is re-armed while
        ' connected.
        For n As Integer = 0 To 20
            Stap(n) = False
        Next
        If B_Connect Then
            b_wait_ping = False
            Stap(0) = True
        End If
    End Sub

End Class
