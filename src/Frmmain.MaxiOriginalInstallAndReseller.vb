' Drives a board over the serial line through a fixed sequence: set its network settings, ping the
' server, load an image by TFTP or from USB, check the image's CRC, then boot it with bootm so it
' flashes a boot loader. CmdMaxiInstall_Click and CmdUrecover_Click share one step array, Stap,
' and the flags b_wait_ping and b_start_transfer, and each step runs only when the step before it
' set its flag. Every exchange clears TxtSerial, writes a command with Serial_Write, then pumps
' Application.DoEvents until Prompt() returns True or the expected text shows up in TxtSerial. The
' rest of the file covers the reseller-id command, two one-shot timers and helpers that hide, show
' and reorder tab pages.
Imports System.Threading.Thread
Imports System.Diagnostics

Imports System.IO.Ports

Partial Public Class Frmmain


#Region "Voorbereiding Maxi"

    ''' <summary>
    ''' Runs the install as a chain of Stap flags: 0 network setup and ping, 1 load image, 2 run
    ''' crc, 3 compare CRC, 4 bootm, 5 done. Every failure jumps to Maxiexit, which restores the UI
    ''' and re-arms Stap(0). Success is only reported when Stap(5) was reached.
    ''' </summary>
    Private Sub CmdMaxiInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMaxiInstall.Click

        ' b_wait_ping is cleared here, so the network block below always runs when Stap(0) is set,
        ' and the ping block follows it in the same click.
        b_maxiInstall = True
        b_wait_ping = False

        ' These group boxes are disabled so no other command can reach the serial line while this
        ' sequence runs. Maxiexit re-enables exactly the same set.
        CmdMaxiInstall.Enabled = False
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        GroupBox3.Enabled = False
        GroupBox5.Enabled = False
        GroupBox7.Enabled = False
        GroupBox8.Enabled = False
        GroupBox10.Enabled = False
        GroupBox14.Enabled = False
        GroupBox17.Enabled = False
        b_start_transfer = True


        ' crcfault counts CRC retries already used. With Retries = 1, one bad CRC causes a single
        ' re-upload, and a second bad CRC ends the run.
        Dim crcfault As Integer
        Dim destination As String = "a4000000"
        Dim CRC_bad As Boolean = False
        Const Retries As Integer = 1

        crcfault = 0

        TxtStatus3.Text = ""


        'Ip instellen
        If ChkUSBmaxi.Checked = True Then Stap(0) = False : Stap(1) = True

        ' When loading from USB, the line above has already cleared Stap(0), so neither the
        ' network setup nor the ping is done.
        If b_wait_ping = False And Stap(0) = True And b_Connected Then

            TxtSerial.Text = ""
            TxtStatus3.AppendText("Set IP-adress and serverIP...")

            ' When b_at7000_org is False, the full set of network values goes in and saveenv makes
            ' it persist. Otherwise only serverip and ipaddr are set, without saveenv.
            If b_at7000_org = False Then
                Serial_Write("set serverip " + TxtServerip.Text + ";set gatewayip " + TxtGateway.Text + ";set ipaddr " + TxtIp.Text + ";set netmask 255.255.255.0" + vbLf)
                System.Threading.Thread.Sleep(200)
                While Not Prompt()
                    Application.DoEvents()
                End While
                TxtSerial.Text = ""
                ' TxtSerial is cleared first so the next prompt check only sees the reply to
                ' saveenv.
                Serial_Write("saveenv" + vbLf)
                System.Threading.Thread.Sleep(100)
            Else
                Serial_Write("set serverip " + TxtServerip.Text + ";set ipaddr " + TxtIp.Text + vbLf)
                'Dit mag de eerste keer in het oorspronkelijk boot-scherm niet bewaard worden !!
                System.Threading.Thread.Sleep(100)
            End If

            TxtStatus3.AppendText(vbTab + "Done" + vbCrLf)
            While Not Prompt()
                Application.DoEvents()
            End While

            b_wait_ping = True

        End If
        ' With b_at7000_org, the ping is skipped and the flow goes straight to the image load.
        If b_at7000_org Then Stap(0) = False : Stap(1) = True
        'Ip instellen

        If b_wait_ping = True And Stap(0) = True And b_Connected Then

            TxtSerial.Text = ""
            TxtStatus3.AppendText("Ping ServerIP ( " + TxtServerip.Text + " )...")
            ' The reply must contain "is alive" for the flow to reach Stap(1). Any other reply,
            ' including a timeout message, ends the run at Maxiexit.
            Serial_Write("ping " + TxtServerip.Text + vbLf)
            While Not Prompt()
                Application.DoEvents()
            End While

            TxtStatus3.AppendText(vbTab + "Done" + vbCrLf)

            If TxtSerial.Text.Contains("is alive") = False Then
                TxtStatus3.AppendText("Ping to serverIP (PC) Failed !!!" + vbCrLf)
                MsgBox("Ping to serverIP (PC) Failed !!!" + vbCrLf + vbCrLf + "Please check your network", MsgBoxStyle.Exclamation, Me.Text)
                GoTo Maxiexit
            Else
                Stap(0) = False : Stap(1) = True
                TxtStatus3.AppendText("Host is alive" + vbCrLf)
            End If

        End If

' The re-upload paths jump back to this label: the low-port restart inside the wait loop and the
' CRC retry further down. Both set Stap(1) True before jumping.
fourthWhile:
        ' The loop body sets Stap(1) False once the load finishes, so it normally runs once per
        ' entry. It only starts when Prompt() is True and b_Connected holds.
        While Stap(1) = True And Prompt() And b_Connected
            If ChkUSBmaxi.Checked Then
                TxtStatus3.AppendText("Reading image from USB device" + vbCrLf)
                Debug_log("Uploading image using USB")
            Else
                TxtStatus3.AppendText("Uploading image...")
                Debug_log("Uploading image using TFTP")
            End If
            TxtStatus3.Refresh()

            ' TxtSerial is cleared so the completion strings tested below can only come from this
            ' load.
            TxtSerial.Text = ""
            b_installing = True
            If Not ChkUSBmaxi.Checked Then
                Serial_Write("tftp " + destination + " uflasherHDbox.app" + vbLf)
            Else
                ' In the USB path, the expected checksum is computed from the local file fileMaxi
                ' and kept in CRC32 for the comparison after the crc command.
                CRC32 = GetCRC32(fileMaxi)
                ' The USB bus is reset and then left to settle for 5 seconds before fatload reads
                ' the file into the same address the TFTP path uses.
                Serial_Write("usb reset" & vbLf)
                While Not Prompt()
                    Application.DoEvents()
                End While
                Sleep(5000)
                TxtSerial.Text = ""
                Serial_Write("fatload usb 0:1 " + destination + " uflasherHDbox.app" + vbLf)
            End If

            ' t1 marks the start of the load. The wait below gives up once 60 seconds have passed
            ' since then.
            Dim t1 As DateTime = DateAndTime.Now

            ' The wait ends when either the TFTP completion text or the fatload byte-count text
            ' appears in TxtSerial.
            While Not TxtSerial.Text.Contains("Bytes transferred") And Not TxtSerial.Text.Contains("327680 bytes read")
                Application.DoEvents()
                ' A source port SrcP between 1 and 1023 restarts a TFTP load, but only once per
                ' distinct port value. old_SrcP remembers the value already acted on. For example,
                ' if SrcP reads 512 twice, only the first time causes a restart.
                If SrcP < 1024 And SrcP > 0 And SrcP <> old_SrcP And Not ChkUSBmaxi.Checked Then
                    old_SrcP = SrcP
                    Debug.Print("Restart upload, port number to low: " + Str(SrcP))
                    Debug_log("Restart upload, port number to low: " + Str(SrcP))
                    TxtStatus3.AppendText(vbTab + vbTab + "Aborted !!!" + vbCrLf)
                    TxtStatus3.AppendText("Restart upload, port number to low: " + Str(SrcP) + vbCrLf)
                    CRC_bad = False
                    Stap(3) = False
                    Stap(4) = False
                    Stap(1) = True
                    If Serial.IsOpen Then
                        ' Chr(3), Ctrl-C, stops the running transfer on the board. The code then
                        ' waits for Prompt() before going back to the label to start the load
                        ' again.
                        Serial_Write(Chr(3) + vbLf)
                    End If
                    While Not Prompt()
                        Application.DoEvents()
                    End While
                    GoTo fourthWhile
                End If

                Dim t2 As DateTime = DateAndTime.Now
                Dim t As TimeSpan = t2.Subtract(t1)
                Dim s As Double = t.TotalSeconds
                ' After 60 seconds without a completion string, the board is sent Ctrl-C and the
                ' run ends without reaching the CRC step.
                If s > 60 Then
                    TxtStatus3.AppendText(vbTab + vbTab + "Uploading image failed" + vbCrLf)
                    MsgBox("Uploading Maxi U-boot failed !!!" + vbCrLf + TxtSerial.Text, MsgBoxStyle.Exclamation, Me.Text)
                    TxtStatus3.AppendText(vbCrLf & "End Uploading Maxi U-boot" & vbCrLf)

                    If Serial.IsOpen Then
                        Serial_Write(Chr(3) + vbLf)
                    End If

                    GoTo Maxiexit
                End If

            End While

            ' Even after the completion text appears, the code waits for Prompt() before moving
            ' on, so the next command is not sent while the board is still busy.
            While Not Prompt()
                Application.DoEvents()
            End While

            Stap(1) = False : Stap(2) = True
            TxtStatus3.AppendText(vbTab + vbTab + "Done" + vbCrLf)

            ' "Unable to read" in the output means the load failed even though a completion string
            ' was seen, so the run stops before the CRC step.
            If TxtSerial.Text.Contains("Unable to read") Then
                MsgBox("Upload Failed !!!" + vbCrLf + vbCrLf + TxtSerial.Text, MsgBoxStyle.Exclamation, Me.Text)
                GoTo Maxiexit
            End If
        End While

        ' Because Stap(2) is cleared inside the body, this While runs at most once. It waits 1.5
        ' seconds and then asks the board for a CRC over the loaded region.
        While Stap(2) = True And Prompt() And b_Connected
            'CRC controleren
            TxtStatus3.AppendText("Check CRC...")
            TxtSerial.Text = ""
            crc = ""
            TxtStatus3.Refresh()
            Sleep(1500)
            Serial_Write("crc " + destination + " 50000" + vbLf)
            While Not Prompt()
                Application.DoEvents()
            End While
            Stap(2) = False : Stap(3) = True
            TxtStatus3.AppendText(vbTab + vbTab + "Done" + vbCrLf)
        End While

        ' This step only runs if the crc reply contains the "CRC32 for a4000000 ..." header. If
        ' that header is missing, Stap(4) is never set, and the check at the end sends the run to
        ' Maxiexit.
        While Stap(3) = True And TxtSerial.Text.Contains("CRC32 for " + destination + " ...") And b_Connected
            ' Reads the 8 characters that start 4 positions after "==>", skipping the arrow and
            ' one space, and upper-cases them. For example, "... ==> 1a2b3c4d" gives "1A2B3C4D",
            ' which is then compared with CRC32.
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            Debug.Print("CRC: " + crc)
            ' A result that is empty or not 8 characters long counts as a failed check with no
            ' retry.
            If crc = "" Or crc = Nothing Or crc.Length <> 8 Then
                Debug.Print("CRC check (string) Failed !!!")
                TxtStatus3.AppendText("CRC check Failed !!!" + vbTab + crc + " - " + CRC32 + vbCrLf)
                CRC_bad = True
                MsgBox("CRC check Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
                GoTo Maxiexit
            End If

            If crc = CRC32 Then
                Debug.Print("CRC check OK")
                TxtStatus3.AppendText("CRC check OK  ==> " + crc + vbCrLf)
            Else
                Debug.Print("CRC check Failed !!!")
                TxtStatus3.AppendText("CRC check Failed !!!" + vbTab + crc + " - " + CRC32 + vbCrLf)
                CRC_bad = True
                MsgBox("CRC check Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
                ' On the first mismatch, crcfault is 0 and below Retries, so Exit While leaves the
                ' loop with CRC_bad set and the retry block below re-uploads. On a second
                ' mismatch, crcfault is 1 and the run ends.
                If crcfault < Retries Then Exit While Else GoTo Maxiexit
            End If

            While Not Prompt()
                Application.DoEvents()
            End While
            Stap(3) = False : Stap(4) = True
        End While

        ' This block is only reached through the Exit While above. It uses up one retry, clears
        ' CRC_bad and resets the steps so the load starts over.
        If CRC_bad = True And crcfault < Retries Then
            crcfault += 1
            Debug.Print("CRC fault" + Str(crcfault) + " upload it again")
            Sleep(1000)
            Debug_log("CRC fault" + Str(crcfault) + " upload it again")
            CRC_bad = False
            Stap(3) = False : Stap(4) = False : Stap(1) = True
            Sleep(200)
            GoTo fourthWhile
        End If


        ' bootm starts the loaded image. The wait ends on Prompt() or on either flasher message,
        ' and gives up after 15 seconds.
        If Stap(4) And Prompt() And b_Connected Then

            Dim t1 As DateTime = DateAndTime.Now

            TxtStatus3.AppendText("Start installing Ubootflasher..." + vbCrLf)
            TxtSerial.Text = ""
            Serial_Write("bootm " + destination + vbLf)
            Dim cnt As Integer = 0
            While Not Prompt() And Not (TxtSerial.Text.Contains("ready with flashing uboot") Or TxtSerial.Text.Contains("Copy to Flash... .done"))
                cnt += 1
                Application.DoEvents()
                TxtStatus3.AppendText(".")
                ' A status dot is added every 200 ms pass, and cnt wraps to a new line after 120
                ' dots.
                If cnt > 120 Then cnt = 0 : TxtStatus3.AppendText(vbCrLf)
                Sleep(200)

                Dim t2 As DateTime = DateAndTime.Now
                Dim t As TimeSpan = t2.Subtract(t1)
                Dim s As Double = t.TotalSeconds
                If s > 15 Then
                    TxtStatus3.AppendText(vbTab + vbTab + "Installing U-boot failed" + vbCrLf)
                    MsgBox("Maxi U-boot installed failed !!!" + vbCrLf + TxtSerial.Text, MsgBoxStyle.Exclamation, Me.Text)
                    TxtStatus3.AppendText(vbCrLf & "End installing Maxi U-boot" & vbCrLf)
                    GoTo Maxiexit
                End If
            End While

            TxtStatus3.AppendText(vbTab + vbTab + "Done" + vbCrLf)

            Stap(4) = False : Stap(5) = True
        End If

        ' Only a run whose flasher step ran is reported as installed.
        If Not Stap(5) Then GoTo Maxiexit
        ' Waits a fixed 4 seconds before the success message, giving the board time after the
        ' flasher finishes.
        Sleep(4000)
        b_start_transfer = False


        MsgBox("Maxi U-boot installed." + vbCrLf + "Your AT7000 is now booting with Maxi U-boot", MsgBoxStyle.Information, Me.Text)

        TxtStatus3.AppendText(vbCrLf & "End installing Maxi U-boot" & vbCrLf)


' Every outcome passes through this label: success, timeouts, failed ping, bad CRC and a missing
' step.
Maxiexit:
        If CRC_bad = True Then
            ' debug_crc is only True while this single Debug_log call runs.
            debug_crc = True
            Debug_log("CRC check Failed !!! crc: '" & crc & "' - Must be: '" + CRC32 + "'")
            debug_crc = False
        End If

        CmdMaxiInstall.Enabled = True
        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        GroupBox3.Enabled = True
        GroupBox5.Enabled = True
        GroupBox7.Enabled = True
        GroupBox8.Enabled = True
        GroupBox10.Enabled = True
        GroupBox14.Enabled = True
        GroupBox17.Enabled = True

        b_maxiInstall = False
        b_start_transfer = False

        ' Clears Stap indices 0 through 10, so Stap needs at least 11 elements. When B_Connect is
        ' set, Stap(0) and a cleared b_wait_ping make the next click start with network setup
        ' again.
        For cntr = 0 To 10 : Stap(cntr) = False : Next
        If B_Connect Then
            b_wait_ping = False
            Stap(0) = True
        End If
    End Sub

#End Region

#Region "Ubootflasher org installeren"

    ''' <summary>
    ''' Follows the same step chain as CmdMaxiInstall_Click, with these differences: a different
    ''' image and size text, a longer crc range, a 500 ms pause after the load command, no CRC
    ''' retry, and single-pass If blocks for steps 2 to 4. Output goes to TxtStatus4, and every exit
    ''' goes through urexit.
    ''' </summary>
    Private Sub CmdUrecover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUrecover.Click

        b_ubootRecover = True
        b_wait_ping = False

        CmdUrecover.Enabled = False
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        GroupBox3.Enabled = False
        GroupBox5.Enabled = False
        GroupBox6.Enabled = False
        GroupBox8.Enabled = False
        GroupBox10.Enabled = False
        GroupBox14.Enabled = False
        GroupBox17.Enabled = False
        b_start_transfer = True

        ' The image is loaded at the same address, a4000000, as in the other install, and the crc
        ' and bootm commands use the same address.
        Const destination As String = "a4000000"

        TxtStatus4.Text = ""

        'Ip instellen

        If ChkUSBorg.Checked Then Stap(0) = False : Stap(1) = True

        If b_wait_ping = False And Stap(0) = True And b_Connected Then

            TxtSerial.Text = ""
            TxtStatus4.AppendText("Set IP-adress and serverIP...")

            If b_at7000_org = False Then
                Serial_Write("set serverip " + TxtServerip.Text + ";set gatewayip " + TxtGateway.Text + ";set ipaddr " + TxtIp.Text + ";set netmask 255.255.255.0" + vbLf)
                System.Threading.Thread.Sleep(200)
                While Not Prompt()
                    Application.DoEvents()
                End While
                TxtSerial.Text = ""
                Serial_Write("saveenv" + vbLf)
                System.Threading.Thread.Sleep(100)
            Else
                Serial_Write("set serverip " + TxtServerip.Text + ";set ipaddr " + TxtIp.Text + vbLf)
                'Dit mag de eerste keer in het oorspronkelijk boot-scherm niet bewaard worden !!
                System.Threading.Thread.Sleep(100)
            End If

            TxtStatus4.AppendText(vbTab + "Done" + vbCrLf)
            While Not Prompt()
                Application.DoEvents()
            End While

            b_wait_ping = True

        End If
        ' As in the other handler, b_at7000_org skips the ping and goes straight to the image
        ' load.
        If b_at7000_org Then Stap(0) = False : Stap(1) = True

        'Ip instellen

        If b_wait_ping = True And Stap(0) = True And b_Connected Then

            TxtSerial.Text = ""
            TxtStatus4.AppendText("Ping ServerIP ( " + TxtServerip.Text + " )...")
            Serial_Write("ping " + TxtServerip.Text + vbLf)
            While Not Prompt()
                Application.DoEvents()
            End While

            TxtStatus4.AppendText(vbTab + "Done" + vbCrLf)

            ' Without "is alive" in the ping reply, the run goes to urexit before any image is
            ' loaded.
            If TxtSerial.Text.Contains("is alive") = False Then
                TxtStatus4.AppendText("Ping to serverIP (PC) Failed !!!" + vbCrLf)
                MsgBox("Ping to serverIP (PC) Failed !!!" + vbCrLf + vbCrLf + "Please check your network", MsgBoxStyle.Exclamation, Me.Text)
                GoTo urexit
            Else
                Stap(0) = False : Stap(1) = True
                TxtStatus4.AppendText("Host is alive" + vbCrLf)
            End If

        End If

' Only the low-port restart below jumps back here. This handler has no CRC retry.
fourthWhile:
        While Stap(1) = True And Prompt() And b_Connected
            If ChkUSBorg.Checked Then
                TxtStatus4.AppendText("Reading image from USB device" + vbCrLf)
                Debug_log("Uploading image using USB")
            Else
                TxtStatus4.AppendText("Uploading image...")
                Debug_log("Uploading image using TFTP")
            End If
            TxtStatus4.Refresh()

            TxtSerial.Text = ""
            b_installing = True
            If Not ChkUSBorg.Checked Then
                Serial_Write("tftp " + destination + " ubootflasher" + vbLf)
            Else
                ' In the USB path, CRC32 is computed from fileUrecover before loading, so the
                ' later comparison uses this file's checksum.
                CRC32 = GetCRC32(fileUrecover)
                Serial_Write("usb reset" & vbLf)
                While Not Prompt()
                    Application.DoEvents()
                End While
                Sleep(5000)
                TxtSerial.Text = ""
                Serial_Write("fatload usb 0:1 " + destination + " ubootflasherOrg.app" + vbLf)
            End If
            ' Waits half a second after sending the load command and before starting the 60-second
            ' timer.
            Sleep(500)
            Dim t1 As DateTime = DateAndTime.Now

            ' As in the Maxi install, the load has 60 seconds from t1 to end with either text.
            While Not TxtSerial.Text.Contains("Bytes transferred") And Not TxtSerial.Text.Contains("589824 bytes read")
                Application.DoEvents()
                ' Here the timeout is checked before the low-port test, so a run past 60 seconds
                ' ends even if a restart is also due.
                If DateAndTime.Now.Subtract(t1).TotalSeconds > 60 Then
                    TxtStatus4.AppendText(vbTab + vbTab + "Uploading image failed" + vbCrLf)
                    MsgBox("Uploading Original U-boot failed !!!" + vbCrLf + TxtSerial.Text, MsgBoxStyle.Exclamation, Me.Text)
                    If Serial.IsOpen Then Serial_Write(Chr(3) + vbLf)
                    GoTo urexit
                End If
                ' Restarts a TFTP load once per distinct source port between 1 and 1023, in the
                ' same way as the other handler.
                If SrcP < 1024 And SrcP > 0 And SrcP <> old_SrcP And Not ChkUSBorg.Checked Then
                    old_SrcP = SrcP
                    Debug.Print("Restart upload, port number to low: " + Str(SrcP))
                    Debug_log("Restart upload, port number to low: " + Str(SrcP))
                    TxtStatus4.AppendText(vbTab + vbTab + "Aborted !!!" + vbCrLf)
                    TxtStatus4.AppendText("Restart upload, port number to low: " + Str(SrcP) + vbCrLf)
                    Stap(3) = False
                    Stap(4) = False
                    Stap(1) = True
                    If Serial.IsOpen Then
                        Serial_Write(Chr(3) + vbLf)
                    End If
                    While Not Prompt()
                        Application.DoEvents()
                    End While
                    GoTo fourthWhile
                End If

            End While

            While Not Prompt()
                Application.DoEvents()
            End While

            Stap(1) = False : Stap(2) = True
            TxtStatus4.AppendText(vbTab + vbTab + "Done" + vbCrLf)

            ' "Unable to read" after the load ends the run before the CRC step.
            If TxtSerial.Text.Contains("Unable to read") Then
                MsgBox("Upload Failed !!!" + vbCrLf + vbCrLf + TxtSerial.Text, MsgBoxStyle.Exclamation, Me.Text)
                GoTo urexit
            End If
        End While
        'Stap1-> end

        If Stap(2) = True And Prompt() And b_Connected Then

            TxtStatus4.AppendText("Check CRC...")
            TxtSerial.Text = ""
            crc = ""
            ' Asks for a CRC over a longer range than the other handler, to suit this image. The
            ' reply is handled by the next block.
            Serial_Write("crc " + destination + " 90000" + vbLf)
            While Not Prompt()
                Application.DoEvents()
            End While
            Stap(2) = False : Stap(3) = True
            TxtStatus4.AppendText(vbTab + vbTab + "Done" + vbCrLf)
        End If

        'Stap2-> end
        If Stap(3) = True And TxtSerial.Text.Contains("CRC32 for " + destination + " ...") And b_Connected Then
            ' The same parsing as in the other handler: the 8 characters after "==> ",
            ' upper-cased.
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            Debug.Print("CRC: " + crc)
            If crc = CRC32 Then
                Debug.Print("CRC check OK")
                TxtStatus4.AppendText("CRC check OK  ==> " + crc + vbCrLf)
            Else
                Debug.Print("CRC check Failed !!!")
                TxtStatus4.AppendText("CRC check Failed !!!" + vbTab + crc + " - " + CRC32 + vbCrLf)
                MsgBox("CRC check Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
                ' Any mismatch ends the run. Because Stap(4) is never set, no flashing is
                ' attempted.
                GoTo urexit
            End If
            While Not Prompt()
                Application.DoEvents()
            End While
            Stap(3) = False : Stap(4) = True
        End If

        If Stap(4) And Prompt() And b_Connected Then

            Dim t1 As DateTime = DateAndTime.Now

            TxtStatus4.AppendText("Start installing Ubootflasher..." + vbCrLf)
            TxtSerial.Text = ""
            Serial_Write("bootm " + destination + vbLf)
            Dim cnt As Integer = 0
            ' The wait ends on Prompt() or on a flasher message, or after 15 seconds. The "Copy to
            ' Flash" text it checks for has two dots before "done", unlike the other handler.
            While Not Prompt() And Not (TxtSerial.Text.Contains("ready with flashing uboot") Or TxtSerial.Text.Contains("Copy to Flash... ..done"))
                cnt += 1
                Application.DoEvents()
                TxtStatus4.AppendText(".")
                If cnt > 120 Then cnt = 0 : TxtStatus4.AppendText(vbCrLf)
                Sleep(200)

                Dim t2 As DateTime = DateAndTime.Now
                Dim t As TimeSpan = t2.Subtract(t1)
                Dim s As Double = t.TotalSeconds
                If s > 15 Then
                    TxtStatus4.AppendText(vbTab + vbTab + "Installing U-boot failed" + vbCrLf)
                    MsgBox("Original U-boot installed failed !!!" + vbCrLf + TxtSerial.Text, MsgBoxStyle.Exclamation, Me.Text)
                    TxtStatus4.AppendText(vbCrLf & "End installing Original U-boot" & vbCrLf)
                    GoTo urexit
                End If

            End While
            TxtStatus4.AppendText(vbTab + vbTab + "Done" + vbCrLf)

            Stap(4) = False : Stap(5) = True
        End If

        ' Only a run whose flasher step ran is reported as installed.
        If Not Stap(5) Then GoTo urexit
        Sleep(4000)
        b_start_transfer = False

        MsgBox("Original U-boot 1.1.2 installed." + vbCrLf + "Your AT7000 is now booting with Original U-boot 1.1.2", MsgBoxStyle.Information, Me.Text)

        TxtStatus4.AppendText(vbCrLf & "End installing Original U-boot 1.1.2" & vbCrLf)

' Re-enables the group boxes disabled at the start, clears b_ubootRecover and b_start_transfer,
' and resets the steps the same way as Maxiexit.
urexit:

        CmdUrecover.Enabled = True
        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        GroupBox3.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        GroupBox8.Enabled = True
        GroupBox10.Enabled = True
        GroupBox14.Enabled = True
        GroupBox17.Enabled = True

        b_ubootRecover = False
        b_start_transfer = False

        For cntr = 0 To 10 : Stap(cntr) = False : Next
        If B_Connect Then
            b_wait_ping = False
            Stap(0) = True
        End If
    End Sub

#End Region

#Region "Reseller install"

    ''' <summary>
    ''' Sends a single reseller command built from TxtReseller and TxtLoader. It does not read the
    ''' reply: after a fixed 5-second pause it reports success.
    ''' </summary>
    Private Sub CmdSetreseller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSetreseller.Click

        'Disable buttons
        CmdSetreseller.Enabled = False
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        GroupBox3.Enabled = False
        GroupBox5.Enabled = False
        GroupBox6.Enabled = False
        GroupBox7.Enabled = False
        GroupBox8.Enabled = False
        GroupBox10.Enabled = False
        GroupBox14.Enabled = False

        Debug_log("Set reseller-id button pressed")
        Cursor.Current = Cursors.WaitCursor
        TxtSerial.Text = ""
        TxtStatus13.Text = ""
        TxtStatus13.AppendText("Set reseller-id for " + CmbReseller.Text + "...")
        TxtStatus13.Refresh()
        ' The id and loader values are sent as two space-separated arguments, exactly as they were
        ' typed.
        Serial_Write("reseller " + TxtReseller.Text + " " + TxtLoader.Text + vbLf)
        Sleep(5000)
        TxtStatus13.AppendText(vbTab + "Done !" + vbCrLf)
        TxtStatus13.Refresh()
        ' The values just sent are copied into the current-value fields without reading them back
        ' from the board.
        TxtCReseller.Text = TxtReseller.Text
        TxtCLoader.Text = TxtLoader.Text

        Cursor.Current = Cursors.Default
        MsgBox("reseller-id is set for " + CmbReseller.Text + vbCrLf + "Your AT7000 is now rebooting", MsgBoxStyle.Information, Me.Text)
        TxtStatus13.AppendText(vbCrLf & "End setting reseller-id" & vbCrLf)
        TxtStatus13.Refresh()

        'Buttons status 
        CmdSetreseller.Enabled = True
        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        GroupBox3.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        GroupBox7.Enabled = True
        GroupBox8.Enabled = True
        GroupBox10.Enabled = True
        GroupBox14.Enabled = True

    End Sub

#End Region

#Region "Timers"

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabling the timer first makes this a one-shot tick: each Enable produces a single
        ' Refresh.
        Timer1.Enabled = False
        Me.Refresh()
    End Sub


#End Region


    'Open verwijzing forum
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        'Open website
        Process.Start("xdg-open", "http://www.boxforum.example/wbb2/index.php")
    End Sub


    'Muisaanwijzer verwisselen
    Private Sub PictureBox1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseHover
        Me.Cursor = System.Windows.Forms.Cursors.Hand
    End Sub

    'Muisaanwijzer terug naar normale stand bij verlaten van de pictureBox met onze muis
    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    'Hiermee TabPages verwijderen
    Private Sub HideTabPage(ByVal tp As TabPage)

        ' Removing a page that is not in TabControl1 does nothing, so this can be called more than
        ' once.
        If TabControl1.TabPages.Contains(tp) Then
            TabControl1.TabPages.Remove(tp)

        End If
    End Sub

    'Hiermee TabPages toevoegen
    Private Sub ShowTabPage(ByVal tp As TabPage)
        ' Without an index, the page goes after the last one present.
        ShowTabPage(tp, TabControl1.TabPages.Count)
    End Sub
    Private Sub ShowTabPage(ByVal tp As TabPage, ByVal index As Integer)
        ' A page that is already shown keeps its position. Only absent pages are inserted.
        If TabControl1.TabPages.Contains(tp) Then
        Else
            InsertTabPage(tp, index)
        End If
    End Sub

    Private Sub InsertTabPage(ByVal tabpage As TabPage, ByVal index As Integer)
        ' Valid indexes run from 0 to TabCount. An index equal to TabCount appends the page, and
        ' anything outside that range throws ArgumentException.
        If index < 0 Or index > TabControl1.TabCount Then
            Throw New ArgumentException("Index out of Range.")
        End If

        ' The page is always added at the end first and then moved left into place.
        TabControl1.TabPages.Add(tabpage)

        If index < TabControl1.TabCount - 1 Then
            ' Each swap moves the page one slot to the left. For example, with 3 pages and index
            ' 1, the page is added at 3, swapped to 2, then to 1, and the loop stops.
            Do Until TabControl1.TabPages.IndexOf(tabpage) = index
                SwapTabPages(tabpage, TabControl1.TabPages(TabControl1.TabPages.IndexOf(tabpage) - 1))
            Loop
        End If

        ' The inserted page becomes the selected tab.
        TabControl1.SelectedTab = tabpage
    End Sub

    Private Sub SwapTabPages(ByVal tp1 As TabPage, ByVal tp2 As TabPage)
        ' Both pages must already be in TabControl1. Otherwise IndexOf would give -1, which could
        ' not be used as an index.
        If Not TabControl1.TabPages.Contains(tp1) Or Not TabControl1.TabPages.Contains(tp2) Then
            Throw New ArgumentException("TabPages must be in the TabCotrols TabPageCollection.")
        End If

        ' Both positions are read before either assignment, so the second assignment still uses
        ' the original slot of tp2.
        Dim index1 As Integer = TabControl1.TabPages.IndexOf(tp1)
        Dim index2 As Integer = TabControl1.TabPages.IndexOf(tp2)

        TabControl1.TabPages(index1) = tp2
        TabControl1.TabPages(index2) = tp1

    End Sub

    ''' <summary>
    ''' Reads the box settings on demand, through the same routine that Timer2 uses.
    ''' </summary>
    Private Sub CmdRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRead.Click
        Read_BoxSettings()
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Disabling the timer first makes this a one-shot: each time Timer2 is enabled, the
        ' settings are read once.
        Timer2.Enabled = False
        Read_BoxSettings()
    End Sub


End Class
