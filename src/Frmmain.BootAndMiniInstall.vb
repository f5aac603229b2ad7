' Drives a boot loader over the serial console through the form's buttons: it sets the default
' boot entry and the menu timeout, boots, resets and reconnects, and flashes a small loader image
' fetched by TFTP. Every action sends a text command with Serial_Write and then spins on Prompt()
' with Application.DoEvents, so the UI keeps running while it waits. Replies collect in TxtSerial,
' which is cleared before each command so Contains checks see only the latest output. The mini
' install is a chain of steps gated by the Stap flags: each step runs only when its flag is set
' and the link is up, then hands over to the next. Control groups are disabled and
' b_start_transfer is raised for the length of each operation.
Imports System.IO.Ports
Imports System.Threading
Imports System.Net.Sockets
Imports System.Runtime.InteropServices

Partial Public Class Frmmain
    Inherits System.Windows.Forms.Form

#Region "Indo"

    ''' <summary>
    ''' CR+LF line ending appended after each "Done" or message in the status boxes.
    ''' </summary>
    Const n As String = ControlChars.CrLf
    ''' <summary>
    ''' True only while CmdMiniInstall_Click is running; cleared at L3 on every exit path.
    ''' </summary>
    Dim b_miniInstall As Boolean
#End Region


    ''' <summary>
    ''' Maps the checked radio button to a boot-entry digit, sends "set default" and then saveenv,
    ''' and waits for Prompt() after each. For example, RadioButton5 gives "3", which is sent as
    ''' "set default 3" and logged as "USB3 boot". If no listed button is checked, "0" and "Original
    ''' Flash boot" stay.
    ''' </summary>
    Private Sub CmdDefault_Click(sender As Object, e As EventArgs) Handles CmdDefault.Click


        CmdDefault.Enabled = False
        CmdBootdesc.Enabled = False
        CmdSetBoottimeout.Enabled = False
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        GroupBox5.Enabled = False
        GroupBox6.Enabled = False
        GroupBox7.Enabled = False
        GroupBox8.Enabled = False
        GroupBox10.Enabled = False
        GroupBox14.Enabled = False

        b_start_transfer = True

        Dim button As String = "0"
        Dim txt As String = "Original Flash boot"

        ' Select Case True takes the first checked button in this order. RadioButton2 maps to "9"
        ' rather than "1", so the digits don't follow the button numbers.
        Select Case True
            Case RadioButton2.Checked : button = "9"
            Case RadioButton3.Checked : button = "1"
            Case RadioButton4.Checked : button = "2"
            Case RadioButton5.Checked : button = "3"
            Case RadioButton6.Checked : button = "4"
            Case RadioButton7.Checked : button = "5"
            Case RadioButton8.Checked : button = "6"
            Case RadioButton9.Checked : button = "7"
            Case RadioButton10.Checked : button = "8"
        End Select

        Select Case button
            Case "9" : txt = "E2 Flash boot"
            Case "1" : txt = "USB1 boot"
            Case "2" : txt = "USB2 boot"
            Case "3" : txt = "USB3 boot"
            Case "4" : txt = "USB4 boot"
            Case "5" : txt = "S-USB1 boot"
            Case "6" : txt = "S-USB2 boot"
            Case "7" : txt = "S-USB3 boot"
            Case "8" : txt = "S-USB4 boot"
        End Select


        TxtSerial.Text = ""
        TxtStatus1.AppendText("Set boot default to " & txt)
        TxtStatus1.SelectionStart = TxtStatus1.TextLength
        TxtStatus1.Focus()
        ' The environment change is only persisted by the saveenv that follows, and that is sent
        ' only after this command returns to Prompt().
        Serial_Write("set default " & button & ControlChars.Lf)
        While Not Prompt()
            Application.DoEvents()
        End While
        Serial_Write("saveenv" & ControlChars.Lf)
        While Not Prompt()
            Application.DoEvents()
        End While

        TxtStatus1.AppendText(vbTab & "Done" & n)

        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        GroupBox7.Enabled = True
        GroupBox8.Enabled = True
        GroupBox10.Enabled = True
        GroupBox14.Enabled = True


        b_start_transfer = False

        CmdDefault.Enabled = True
        CmdBootdesc.Enabled = True
        CmdSetBoottimeout.Enabled = True
    End Sub

    ''' <summary>
    ''' Sends the contents of TxtMenuTimeout exactly as typed in "set menutimeout" and persists it
    ''' with saveenv, using the same disable, wait and re-enable pattern as CmdDefault_Click.
    ''' </summary>
    Private Sub CmdSetBoottimeout_Click(sender As Object, e As EventArgs) Handles CmdSetBoottimeout.Click

        CmdDefault.Enabled = False
        CmdBootdesc.Enabled = False
        CmdSetBoottimeout.Enabled = False
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        GroupBox5.Enabled = False
        GroupBox6.Enabled = False
        GroupBox7.Enabled = False
        GroupBox8.Enabled = False
        GroupBox10.Enabled = False
        GroupBox14.Enabled = False

        b_start_transfer = True


        TxtSerial.Text = ""
        TxtStatus1.AppendText("Set boot menu timeout to " & TxtMenuTimeout.Text)
        TxtStatus1.SelectionStart = TxtStatus1.TextLength
        TxtStatus1.Focus()
        Serial_Write("set menutimeout " & TxtMenuTimeout.Text & ControlChars.Lf)
        While Not Prompt()
            Application.DoEvents()
        End While
        Serial_Write("saveenv" & ControlChars.Lf)
        While Not Prompt()
            Application.DoEvents()
        End While

        TxtStatus1.AppendText(vbTab & "Done" & n)

        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        GroupBox7.Enabled = True
        GroupBox8.Enabled = True
        GroupBox10.Enabled = True
        GroupBox14.Enabled = True

        b_start_transfer = False

        CmdDefault.Enabled = True
        CmdBootdesc.Enabled = True
        CmdSetBoottimeout.Enabled = True
    End Sub

    ''' <summary>
    ''' Sends "boot" and keeps the button disabled until Prompt() returns True.
    ''' </summary>
    Private Sub CmdBoot_Click(sender As Object, e As EventArgs) Handles CmdBoot.Click
        CmdBoot.Enabled = False

        Debug_log("Boot button pressed")
        TxtSerial.Text = ""
        Serial_Write("boot" & ControlChars.Lf)
        While Not Prompt()
            Application.DoEvents()
        End While
        CmdBoot.Enabled = True

    End Sub


    ''' <summary>
    ''' Waits only for "reset" to appear in TxtSerial, not for Prompt(), then drops the connection
    ''' and reruns the start handler with the same sender and args to reconnect.
    ''' </summary>
    Private Sub CmdReboot_Click(sender As Object, e As EventArgs) Handles CmdReboot.Click
        CmdReboot.Enabled = False

        Debug_log("Reboot button pressed")
        TxtSerial.Text = ""
        Serial_Write("reset" & ControlChars.Lf)
        While Not TxtSerial.Text.Contains("reset")
            Application.DoEvents()
        End While
        Disconnect()
        Debug_log("Connect again")

        CmdStart_Click(sender, e)

        CmdReboot.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs the install steps in order: ping, network settings, TFTP upload to RAM, RAM CRC,
    ''' unprotect, erase, copy to flash, flash CRC, and re-protect. A failed check jumps to L3,
    ''' which re-enables the UI and clears every Stap flag.
    ''' </summary>
    Private Sub CmdMiniInstall_Click(sender As Object, e As EventArgs) Handles CmdMiniInstall.Click
        b_miniInstall = True
        ' Resetting b_wait_ping here means every click starts with a fresh ping.
        b_wait_ping = False
        CmdMiniInstall.Enabled = False
        GroupBox2.Enabled = False
        GroupBox3.Enabled = False
        GroupBox6.Enabled = False
        GroupBox7.Enabled = False
        GroupBox8.Enabled = False
        GroupBox10.Enabled = False
        GroupBox14.Enabled = False
        GroupBox17.Enabled = False

        b_start_transfer = True

        TxtStatus2.Text = ""

        TxtSerial.Text = ""
        If Not b_wait_ping And Stap(0) And b_Connected Then
            TxtStatus2.AppendText("Ping ServerIP ( " & TxtServerip.Text & " )...")
            Serial_Write("ping " & TxtServerip.Text & ControlChars.Lf)
            While Not Prompt()
                Application.DoEvents()
            End While
            TxtStatus2.AppendText(vbTab & "Done" & n)
            ' The ping counts as successful only if the reply text contains "is alive"; anything
            ' else aborts to L3.
            If Not TxtSerial.Text.Contains("is alive") Then
                TxtStatus2.AppendText("Ping to serverIP (PC) Failed !!!" & n)
                MsgBox("Ping to serverIP (PC) Failed !!!" & vbCrLf & vbCrLf & "Please check your network", MsgBoxStyle.Exclamation, Me.Text)
                GoTo L3
            Else
                b_wait_ping = True
                TxtStatus2.AppendText("Host is alive" & n)
            End If
        End If

        If b_wait_ping And Stap(0) And b_Connected Then

            TxtSerial.Text = ""
            TxtStatus2.AppendText("Set IP-adress and serverIP...")
            ' The four settings go as one line joined by ";", so a single Prompt() wait covers all
            ' of them. The netmask is always 255.255.255.0.
            Serial_Write("set serverip " & TxtServerip.Text & ";" & _
                        "set gatewayip " & TxtGateway.Text & ";" & _
                        "set ipaddr " & TxtIp.Text & ";" & _
                        "set netmask 255.255.255.0" & vbLf)
            Thread.Sleep(200)
            While Not Prompt()
                Application.DoEvents()
            End While
            TxtSerial.Text = ""
            Serial_Write("saveenv" & vbLf)
            Thread.Sleep(100)
            TxtStatus2.AppendText(vbTab & "Done" & n)
            While Not Prompt()
                Application.DoEvents()
            End While
            ' Hands over from the network step to the upload step.
            Stap(0) = False : Stap(1) = True
        End If

' Re-entry point for restarting the upload after a low SrcP value.
T1:

        If Stap(1) And Prompt() And b_Connected Then
            TxtStatus2.AppendText("Uploading image...")
            TxtStatus2.Refresh()
            TxtSerial.Text = ""
            b_installing = True
            ' Loads the file ubootflasher by TFTP into RAM at a4000000, which later steps check
            ' and copy from.
            Serial_Write("tftp a4000000 ubootflasher" & ControlChars.Lf)
            Thread.Sleep(500)
            While Not Prompt()
                Application.DoEvents()
                ' A SrcP between 1 and 1023 cancels the transfer with Chr(3), resets the step
                ' flags to the upload step and jumps back to T1. Recording old_SrcP means the same
                ' value triggers only one restart. For example, SrcP 800 restarts once, and if it
                ' stays 800 the loop just keeps waiting.
                If SrcP < 1024 And SrcP > 0 And SrcP <> old_SrcP Then
                    old_SrcP = SrcP
                    Debug.Print("Restart upload, port number to low: " & Str(SrcP))
                    Debug_log("Restart upload, port number to low: " & Str(SrcP))
                    TxtStatus3.AppendText(vbTab & vbTab & "Aborted !!!" & n)
                    TxtStatus3.AppendText("Restart upload, port number to low: " & Str(SrcP) & n)
                    Stap(3) = False : Stap(4) = False : Stap(1) = True
                    If Serial.IsOpen Then Serial_Write(Chr(3) & ControlChars.Lf)
                    While Not Prompt()
                        Application.DoEvents()
                    End While
                    GoTo T1
                End If
            End While
            Stap(1) = False : Stap(2) = True
            TxtStatus2.AppendText(vbTab & vbTab & "Done" & n)
        End If

        If Stap(2) And Prompt() And b_Connected Then

            TxtStatus2.AppendText("Check CRC...")

            TxtSerial.Text = ""
            crc = ""
            ' FF21 hex is 65313 bytes, the length that is both CRC-checked and copied to flash.
            Serial_Write("crc a4000000 ff21" & vbLf)
            While Not Prompt()
                Application.DoEvents()
            End While
            Stap(2) = False : Stap(3) = True
            TxtStatus2.AppendText(vbTab & vbTab & "Done" & n)
        End If

        ' Runs only if the reply holds the header for the RAM address, so an unexpected reply
        ' silently skips the rest of the steps.
        If Stap(3) And TxtSerial.Text.Contains("CRC32 for a4000000 ...") And b_Connected Then
            ' Takes the 8 characters that start 4 after "==>", skipping the arrow and one space.
            ' If "==>" is at position 50, the checksum is read from positions 54 to 61 and
            ' upper-cased so the comparison with CRC32 ignores case.
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            Debug.Print("CRC: " & crc)
            If crc = CRC32 Then
                Debug.Print("CRC check OK")
                TxtStatus2.AppendText("CRC check OK  ==> " & crc & n)
            Else
                Debug.Print("CRC check Failed !!!")
                TxtStatus2.AppendText("CRC check Failed !!!" & n)
                MsgBox("CRC check Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
                GoTo L3
            End If
            While Not Prompt()
                Application.DoEvents()
            End While
            Stap(3) = False : Stap(4) = True
        End If

        If Stap(4) And Prompt() And b_Connected Then
            TxtStatus2.AppendText("protect off...")
            TxtSerial.Text = ""
            ' The range a0030000–A003FFFF is 0x10000 bytes. The step succeeds only if the reply
            ' says exactly one sector was unprotected.
            Serial_Write("protect off a0030000 A003FFFF" & vbLf) 'Un-Protect 
            While Not Prompt()
                Application.DoEvents()
            End While
            TxtStatus2.AppendText(vbTab & vbTab & "Done" & n)
            If Not TxtSerial.Text.Contains("Un-Protected 1 sectors") Then
                TxtStatus2.AppendText("Un-Protected 1 sectors Failed !!!" & n)
                MsgBox("Un-Protected 1 sectors Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
                GoTo L3
            End If
            TxtStatus2.AppendText("Un-Protected 1 sectors" & n)
            Stap(4) = False : Stap(5) = True
        End If

        If Stap(5) And Prompt() And b_Connected Then
            TxtStatus2.AppendText("Erase data")
            TxtSerial.Text = ""
            ' Each wait cycle prints one dot and sleeps 200 ms.
            Serial_Write("erase a0030000 A003FFFF" & vbLf) 'erase
            Dim t As Integer
            While Not Prompt()
                t += 1
                Application.DoEvents()
                TxtStatus2.AppendText(".")
                ' After 121 dots, about 24 seconds, t resets and a line break is added so the
                ' progress dots wrap.
                If t > 120 Then t = 0 : TxtStatus2.AppendText(n)
                Thread.Sleep(200)
            End While
            Stap(5) = False : Stap(6) = True
            TxtStatus2.AppendText("Done" & n)
        End If

        If Stap(6) And Prompt() And b_Connected Then
            TxtStatus2.AppendText("Write data")
            TxtSerial.Text = ""
            ' Copies the 65313 bytes from RAM at a4000000 into the erased flash at a0030000.
            Serial_Write("cp.b a4000000 a0030000 FF21" & vbLf)
            Dim t As Integer
            While Not Prompt()
                t += 1
                Application.DoEvents()
                TxtStatus2.AppendText(".")
                If t > 120 Then t = 0 : TxtStatus2.AppendText(n)
                Thread.Sleep(200)
            End While
            Stap(6) = False : Stap(7) = True
            TxtStatus2.AppendText("Done" & n)
        End If

        If Stap(7) And Prompt() And b_Connected Then
            TxtStatus2.AppendText("Check CRC...")
            TxtSerial.Text = ""
            crc = ""
            ' Repeats the CRC over the same length in flash, to compare with the same CRC32 as the
            ' RAM image.
            Serial_Write("crc a0030000 FF21" & vbLf)
            While Not Prompt()
                Application.DoEvents()
            End While
            Stap(7) = False : Stap(8) = True
            TxtStatus2.AppendText(vbTab & vbTab & "Done" & n)
        End If

        If Stap(8) And TxtSerial.Text.Contains("CRC32 for a0030000 ...") And b_Connected Then
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            Debug.Print("CRC: " & crc)
            ' Unlike the RAM check, a mismatch here doesn't jump away, so the sector is still
            ' re-protected in step 9.
            If crc = CRC32 Then
                Debug.Print("CRC check OK")
                TxtStatus2.AppendText("CRC check OK  ==> " & crc & n)
            Else
                Debug.Print("CRC check Failed !!!")
                TxtStatus2.AppendText("CRC check Failed !!!" & n)
                MsgBox("CRC check Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            While Not Prompt()
                Application.DoEvents()
            End While
            Stap(8) = False : Stap(9) = True
        End If

        If Stap(9) And Prompt() And b_Connected Then
            TxtStatus2.AppendText("protect on...")
            TxtSerial.Text = ""
            Serial_Write("protect on a0030000 A003FFFF" & vbLf) 'protect 
            While Not Prompt()
                Application.DoEvents()
            End While
            TxtStatus2.AppendText(vbTab & vbTab & "Done" & n)
            Stap(9) = False : Stap(10) = True

        End If
        ' A skipped step or a flash CRC that failed ends here, before the loader can be set active.
        If Not Stap(10) Or crc <> CRC32 Then GoTo L3
        b_start_transfer = False
        ' Yes points bootcmd at the new image at a0030000; No points it at a0040000. Either way
        ' the choice is persisted by the saveenv that follows.
        Select Case MsgBox("Mini U-boot installed." & vbCrLf & "Do you want to set it active?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, Me.Text)
            Case MsgBoxResult.Yes
                b_start_transfer = True
                TxtStatus2.AppendText("Enable Mini U-boot")
                Serial_Write("set bootcmd 'bootm a0030000'" & vbLf) 'enable Mini U-boot
            Case MsgBoxResult.No
                b_start_transfer = True
                TxtStatus2.AppendText("Disable Mini U-boot")
                Serial_Write("set bootcmd 'bootm a0040000'" & vbLf) 'disable Mini U-boot
        End Select
        Thread.Sleep(200)
        ' saveenv is not followed by a Prompt() wait here; the fixed 200 ms and 2000 ms sleeps
        ' around it are the only delay.
        Serial_Write("saveenv" & vbLf)
        TxtStatus2.AppendText(vbTab & "Done" & n)
        Thread.Sleep(2000)
        b_start_transfer = False
        MsgBox("Mini U-boot installed." & vbCrLf & "Press the 'boot' button or power off - power on your UFS910", MsgBoxStyle.Information, Me.Text)

        TxtStatus2.AppendText(n & "End installing Mini U-boot" & n)
' Shared exit for success and every abort: it restores the controls and clears the install and
' transfer flags.
L3:
        CmdMiniInstall.Enabled = True
        GroupBox2.Enabled = True
        GroupBox3.Enabled = True
        GroupBox6.Enabled = True
        GroupBox7.Enabled = True
        GroupBox8.Enabled = True
        GroupBox10.Enabled = True
        GroupBox14.Enabled = True
        GroupBox17.Enabled = True
        b_miniInstall = False
        b_start_transfer = False

        ' Clears all eleven step flags, Stap(0) through Stap(10), so a later run can't resume
        ' partway.
        For t As Integer = 0 To 10
            Stap(t) = False
        Next

        ' Re-arms Stap(0) only when B_Connect is set, so the next click starts again at the ping
        ' step.
        If B_Connect Then
            b_wait_ping = False
            Stap(0) = True
        End If

    End Sub


End Class
