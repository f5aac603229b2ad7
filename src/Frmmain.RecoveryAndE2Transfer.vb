' Runs a flash recovery for a device's boot monitor over a serial console, and sends a file in
' numbered blocks over UDP through tftpListener. Recovery_AT7000 treats the shared Stap flags as a
' one-way stage machine. Each stage sends one console command with Serial_Write and pumps DoEvents
' until Prompt() returns True. It then checks TxtSerial for the expected reply, clears its own
' flag and sets the next one. Any failed check jumps to end_recovery, which restores the controls
' and clears the stages. Recovery_AT7000 sets CRC32 only on its USB path, while Bevestig_E2flash
' sets it from the bytes it sends, and the CRC stages compare against whichever value was stored
' last.
Option Explicit On

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System
Imports System.IO.Ports

Partial Public Class Frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Progress of the block transfer, from 0 to 100, rounded on assignment from a Double. From
    ''' block 1 of 3 it holds 33. A call made off the UI thread passes it to Trace_E2flash.
    ''' </summary>
    Dim percent5 As Integer

    ''' <summary>
    ''' When True, the image is loaded at a4000000 instead of a5000000, the ping stage is skipped,
    ''' and stages 11 to 13 (the 1-sector protect and erase) are skipped.
    ''' </summary>
    Dim b_at7000_org As Boolean
    ''' <summary>
    ''' Set True for the whole upload wait in stage 1 and cleared once the prompt returns.
    ''' </summary>
    Public B_Pauze_log As Boolean

    '---------------------------------------------
    Private Sub Recovery_AT7000()
        Dim cntUpload As Integer
        Dim cntErase As Integer
        Dim cntWrite As Integer
        Dim cntEraseE2 As Integer
        Dim cntEraseBootargs As Integer
        Dim i As Integer

        ' Controls stay disabled for the whole run, so the user cannot start a second command
        ' sequence while this method pumps DoEvents; end_recovery re-enables them on every exit
        ' path.
        CmdInstall.Enabled = False
        CmdBoot.Enabled = False
        CmdReboot.Enabled = False
        b_recovery = True
        b_start_transfer = True
        GroupBox3.Enabled = False
        GroupBox5.Enabled = False
        GroupBox6.Enabled = False
        GroupBox7.Enabled = False
        GroupBox8.Enabled = True
        GroupBox10.Enabled = False
        GroupBox14.Enabled = False
        GroupBox17.Enabled = False
        TxtStatus.Text = ""

        ' The USB source needs no network, so the ping and settings stage 0 is bypassed and the
        ' run starts at the upload.
        If ChkUSBrecovery.Checked Then
            Stap(0) = False
            Stap(1) = True
        End If
        TxtStatus.AppendText("Recovery for AT7000" & vbCrLf)
        ' Marking the ping as done sends an original-model run straight to the settings stage.
        If b_at7000_org Then b_wait_ping = True

        ' The ping result is judged by the "is alive" text captured in TxtSerial. TxtSerial is
        ' cleared first so that only this command's output is searched.
        If Not b_wait_ping And Stap(0) And b_Connected Then
            TxtSerial.Text = ""
            TxtStatus.AppendText("Ping ServerIP ( " & TxtServerip.Text & " )...")
            TxtSerial.Refresh()
            Serial_Write("ping " & TxtServerip.Text & vbLf)
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            TxtStatus.AppendText(vbTab & "Done" & vbCrLf)
            If Not TxtSerial.Text.Contains("is alive") Then
                TxtStatus.AppendText("Ping to serverIP (PC) Failed !!!" & vbCrLf)
                MsgBox("Ping to serverIP (PC) Failed !!!" & vbCrLf & vbCrLf & "Please check your network", MsgBoxStyle.Exclamation, Me.Text)
                GoTo end_recovery
            End If
            b_wait_ping = True
            TxtStatus.AppendText("Host is alive" & vbCrLf)
        End If

        ' Stage 0 ends by pushing the settings and waiting for the prompt before the upload stage
        ' may run.
        If b_wait_ping And Stap(0) And b_Connected Then
            TxtSerial.Text = ""
            Send_settings()
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            Stap(0) = False
            Stap(1) = True
        End If

upload_image:
        ' Each stage guard also needs Prompt() and b_Connected. If the prompt is not showing, the
        ' stage is silently skipped and its flag stays set, which leaves every later stage
        ' unreachable.
        If Stap(1) And Prompt() And b_Connected Then
            If ChkUSBrecovery.Checked Then
                TxtStatus.AppendText("Reading image from USB device" & vbCrLf)
                Debug_log("Uploading image using USB")
            Else
                TxtStatus.AppendText("Uploading image...")
                Debug_log("Uploading image using TFTP")
            End If
            TxtStatus.Refresh()
            TxtSerial.Text = ""
            b_installing = True
            B_Pauze_log = True
            ' The load address follows b_at7000_org: a5000000 for the default model and a4000000
            ' for the original. The later CRC and copy commands must use the same address.
            If Not b_at7000_org Then
                If Not ChkUSBrecovery.Checked Then
                    Serial_Write("tftp a5000000 urecoverAT_7000" & vbLf)
                Else
                    ' On the USB path, the expected checksum comes from the local image file. The
                    ' TFTP path leaves CRC32 as last set elsewhere.
                    CRC32 = GetCRC32(fileUrecAT7000)
                    Serial_Write("usb reset" & vbLf)
                    While Not Prompt()
                        System.Windows.Forms.Application.DoEvents()
                    End While
                    ' A fixed 5 second pause follows the USB reset before fatload is issued.
                    System.Threading.Thread.Sleep(5000)
                    TxtSerial.Text = ""
                    Serial_Write("fatload usb 0:1 a5000000 urecoverAT_7000.app" & vbLf)
                End If
            Else
                If Not ChkUSBrecovery.Checked Then
                    Serial_Write("tftp a4000000 urecoverAT_7000" & vbLf)
                Else
                    CRC32 = GetCRC32(fileUrecAT7000)
                    Serial_Write("usb reset" & vbLf)
                    While Not Prompt()
                        System.Windows.Forms.Application.DoEvents()
                    End While
                    System.Threading.Thread.Sleep(5000)
                    TxtSerial.Text = ""
                    Serial_Write("fatload usb 0:1 a4000000 urecoverAT_7000.app" & vbLf)
                End If
            End If
            ' While the transfer runs, the loop prints one dot per 200 ms and breaks the status
            ' line after every 121 dots.
            System.Threading.Thread.Sleep(500)
            cntUpload = 0
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
                ' On TFTP only, a source port between 1 and 1023 aborts the upload. Character code
                ' 3 and a line feed are sent, and control jumps back to upload_image with Stap(1)
                ' set again. old_SrcP stores the port, so the same port triggers only one restart.
                If SrcP < 1024 And SrcP > 0 And SrcP <> old_SrcP And Not ChkUSBrecovery.Checked Then
                    old_SrcP = SrcP
                    Debug.Print("Restart upload, port number to low: " & Str(SrcP))
                    Debug_log("Restart upload, port number to low: " & Str(SrcP))
                    TxtStatus.AppendText(vbTab & vbTab & "Aborted !!!" & vbCrLf)
                    TxtStatus.AppendText("Restart upload, port number to low: " & Str(SrcP) & n)
                    Stap(3) = False
                    Stap(4) = False
                    Stap(1) = True
                    If Serial.IsOpen Then Serial_Write(Chr(3) & vbLf)
                    While Not Prompt()
                        System.Windows.Forms.Application.DoEvents()
                    End While
                    GoTo upload_image
                End If
                cntUpload = cntUpload + 1
                TxtStatus.AppendText(".")
                If cntUpload > 120 Then
                    cntUpload = 0
                    TxtStatus.AppendText(n)
                End If
                System.Threading.Thread.Sleep(200)
            End While
            ' Once the upload wait has seen the prompt, this second wait passes at once unless
            ' Prompt() has changed in the meantime.
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            B_Pauze_log = False
            Stap(1) = False
            Stap(2) = True
            TxtStatus.AppendText(vbTab & vbTab & "Done" & vbCrLf)
            ' The upload's failure is detected only by the text "Unable to read" in the console
            ' output.
            If TxtSerial.Text.Contains("Unable to read") Then
                TxtStatus.AppendText("Upload Failed !!!" & vbCrLf & vbCrLf & TxtSerial.Text & n)
                MsgBox("Upload Failed !!!" & vbCrLf & vbCrLf & TxtSerial.Text, MsgBoxStyle.Exclamation, Me.Text)
                GoTo end_recovery
            End If
        End If

        If Stap(2) And Prompt() And b_Connected Then
            TxtStatus.AppendText("Check CRC...")
            TxtSerial.Text = ""
            crc = ""
            If Not b_at7000_org Then
                ' The length 1d00000 covers exactly the range the reply names. For example,
                ' a5000000 + 1d00000 − 1 = a6cfffff, which is the string matched in stage 3.
                Serial_Write("crc a5000000 1d00000" & vbLf)
            Else
                Serial_Write("crc a4000000 1d00000" & vbLf)
            End If
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            Stap(2) = False
            Stap(3) = True
            TxtStatus.AppendText(vbTab & vbTab & "Done" & vbCrLf)
        End If

        ' Stage 3 runs only if the reply text names one of the two expected ranges. If neither
        ' appears, no later stage can run and the method ends as not installed.
        If Stap(3) And (TxtSerial.Text.Contains("CRC32 for a5000000 ... a6cfffff") Or TxtSerial.Text.Contains("CRC32 for a4000000 ... a5cfffff")) And b_Connected Then
            ' Takes the 8 characters that start one position after "==>", skipping the separating
            ' space, and upper-cases them. This matches the form used by the stored CRC32. If
            ' "==>" is missing, InStr returns 0 and the read starts at character 4.
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            Debug.Print("CRC: " & crc)
            If crc = CRC32 Then
                Debug.Print("CRC check OK")
                TxtStatus.AppendText("CRC check OK  ==> " & crc & n)
            Else
                Debug.Print("CRC check Failed !!!")
                TxtStatus.AppendText("CRC check Failed !!! " & vbTab & crc & " - " & CRC32 & n)
                MsgBox("CRC check Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
                GoTo end_recovery
            End If
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            Stap(3) = False
            Stap(4) = True
        End If

        ' Erases A0300000 to A1FFFFFF, the same span that stage 5 copies into: A0300000 + 1d00000
        ' − 1 = A1FFFFFF.
        If Stap(4) And Prompt() And b_Connected Then
            TxtStatus.AppendText("Erase data" & vbCrLf)
            TxtSerial.Text = ""
            Serial_Write("erase A0300000 A1FFFFFF" & vbLf)
            cntErase = 0
            While Not Prompt()
                cntErase = cntErase + 1
                System.Windows.Forms.Application.DoEvents()
                TxtStatus.AppendText(".")
                If cntErase > 120 Then
                    cntErase = 0
                    TxtStatus.AppendText(n)
                End If
                System.Threading.Thread.Sleep(200)
            End While
            Stap(4) = False
            Stap(5) = True
            TxtStatus.AppendText("Done" & vbCrLf)
        End If

        If Stap(5) And Prompt() And b_Connected Then
            TxtStatus.AppendText("Write data" & vbCrLf)
            TxtSerial.Text = ""
            If Not b_at7000_org Then
                ' Copies 1d00000 bytes from the load address into the erased flash region.
                Serial_Write("cp.b a5000000 A0300000 1d00000" & vbLf)
            Else
                Serial_Write("cp.b a4000000 A0300000 1d00000" & vbLf)
            End If
            cntWrite = 0
            While Not Prompt()
                cntWrite = cntWrite + 1
                System.Windows.Forms.Application.DoEvents()
                TxtStatus.AppendText(".")
                If cntWrite > 120 Then
                    cntWrite = 0
                    TxtStatus.AppendText(n)
                End If
                System.Threading.Thread.Sleep(200)
                TxtStatus.Focus()
            End While
            Stap(5) = False
            Stap(6) = True
            TxtStatus.AppendText("Done" & vbCrLf)
        End If

        If Stap(6) And Prompt() And b_Connected Then
            TxtStatus.AppendText("Check CRC...")
            TxtSerial.Text = ""
            crc = ""
            Serial_Write("crc A0300000 1d00000" & vbLf)
            TxtStatus.Focus()
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            Stap(6) = False
            Stap(7) = True
            TxtStatus.AppendText(vbTab & vbTab & "Done" & vbCrLf)
        End If

        ' Reading the flash back must give the same CRC32 as the uploaded image. A mismatch ends
        ' the run before any protection is changed.
        If Stap(7) And TxtSerial.Text.Contains("CRC32 for a0300000 ... a1ffffff") And b_Connected Then
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            Debug.Print("CRC: " & crc)
            If crc = CRC32 Then
                Debug.Print("CRC check OK")
                TxtStatus.AppendText("CRC check OK  ==> " & crc & n)
            Else
                Debug.Print("CRC check Failed !!!")
                TxtStatus.AppendText("CRC check Failed !!!" & vbCrLf)
                MsgBox("CRC check Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
                GoTo end_recovery
            End If
            TxtStatus.Focus()
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            Stap(7) = False
            Stap(8) = True
        End If

        ' Success is judged by the exact reply "Un-Protected 22 sectors". A different sector count
        ' stops the run even if the unprotect worked.
        If Stap(8) And Prompt() And b_Connected Then
            TxtStatus.AppendText("protect off...")
            TxtSerial.Text = ""
            TxtStatus.Focus()
            Serial_Write("protect off A0040000 A02FFFFF" & vbLf)
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            TxtStatus.AppendText(vbTab & vbTab & "Done" & vbCrLf)
            If Not TxtSerial.Text.Contains("Un-Protected 22 sectors") Then
                TxtStatus.AppendText("Un-Protected 22 sectors Failed !!!" & vbCrLf)
                MsgBox("Un-Protected 22 sectors Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
                GoTo end_recovery
            End If
            TxtStatus.AppendText("Un-Protected 22 sectors" & vbCrLf)
            TxtStatus.Focus()
            Stap(8) = False
            Stap(9) = True
        End If

        ' This range is erased only after stage 8 has confirmed it is unprotected.
        If Stap(9) And Prompt() And b_Connected Then
            TxtStatus.AppendText("Erase E2 flash image..." & vbCrLf)
            TxtSerial.Text = ""
            TxtStatus.Focus()
            Serial_Write("erase A0040000 A02FFFFF" & vbLf)
            cntEraseE2 = 0
            While Not Prompt()
                cntEraseE2 = cntEraseE2 + 1
                System.Windows.Forms.Application.DoEvents()
                TxtStatus.AppendText(".")
                If cntEraseE2 > 120 Then
                    cntEraseE2 = 0
                    TxtStatus.AppendText(n)
                End If
                System.Threading.Thread.Sleep(200)
            End While
            Stap(9) = False
            Stap(10) = True
            TxtStatus.AppendText("Done" & vbCrLf)
            TxtStatus.Focus()
        End If

        ' Protection is restored without checking the reply text.
        If Stap(10) And Prompt() And b_Connected Then
            TxtStatus.AppendText("protect on...")
            TxtSerial.Text = ""
            TxtStatus.Focus()
            Serial_Write("protect on A0040000 A02FFFFF" & vbLf)
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            TxtStatus.AppendText(vbTab & vbTab & "Done" & vbCrLf)
            TxtStatus.Focus()
            Stap(10) = False
            Stap(11) = True
        End If

        ' For the original model, the run jumps from stage 10 straight to the final stage, so
        ' stages 11 to 13 never run.
        If b_at7000_org Then
            Stap(11) = False
            Stap(14) = True
        End If

        ' This is the same unprotect, erase and protect pattern as stages 8 to 10, applied to the
        ' single sector A0020000 to A003FFFF. It expects the reply "Un-Protected 1 sectors".
        If Stap(11) And Prompt() And b_Connected Then
            TxtStatus.AppendText("protect off...")
            TxtSerial.Text = ""
            TxtStatus.Focus()
            Serial_Write("protect off A0020000 A003FFFF" & vbLf)
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            TxtStatus.AppendText(vbTab & vbTab & "Done" & vbCrLf)
            If Not TxtSerial.Text.Contains("Un-Protected 1 sectors") Then
                TxtStatus.AppendText("Un-Protected 1 sectors Failed !!!" & vbCrLf)
                MsgBox("Un-Protected 1 sectors Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
                GoTo end_recovery
            End If
            TxtStatus.AppendText("Un-Protected 1 sectors" & vbCrLf)
            TxtStatus.Focus()
            Stap(11) = False
            Stap(12) = True
        End If

        ' Erases the same single sector that stage 11 unprotected.
        If Stap(12) And Prompt() And b_Connected Then
            TxtStatus.AppendText("Erase bootargs sector..." & vbCrLf)
            TxtSerial.Text = ""
            TxtStatus.Focus()
            Serial_Write("erase A0020000 A003FFFF" & vbLf)
            cntEraseBootargs = 0
            While Not Prompt()
                cntEraseBootargs = cntEraseBootargs + 1
                System.Windows.Forms.Application.DoEvents()
                TxtStatus.AppendText(".")
                If cntEraseBootargs > 120 Then
                    cntEraseBootargs = 0
                    TxtStatus.AppendText(n)
                End If
                System.Threading.Thread.Sleep(200)
                TxtStatus.Focus()
            End While
            Stap(12) = False
            Stap(13) = True
            TxtStatus.AppendText("Done" & vbCrLf)
        End If

        ' Protection is restored on the single sector without checking the reply.
        If Stap(13) And Prompt() And b_Connected Then
            TxtStatus.AppendText("protect on...")
            TxtSerial.Text = ""
            TxtStatus.Focus()
            Serial_Write("protect on A0020000 A003FFFF" & vbLf)
            While Not Prompt()
                System.Windows.Forms.Application.DoEvents()
            End While
            TxtStatus.AppendText(vbTab & vbTab & "Done" & vbCrLf)
            Stap(13) = False
            Stap(14) = True
            TxtStatus.Focus()
        End If

        ' Only a run that reached the last stage is reported as installed.
        If Not Stap(14) Then GoTo end_recovery
        ' Only the success path reaches this point; every failure jumps straight to end_recovery.
        b_start_transfer = False
        MsgBox("Recovery Image installed." & vbCrLf & "Press the 'boot' button or power off - power on your AT7000", MsgBoxStyle.Information, Me.Text)

' Every exit path restores the controls here. GroupBox8 stays enabled on both paths.
end_recovery:
        CmdInstall.Enabled = True
        CmdBoot.Enabled = True
        CmdReboot.Enabled = True
        GroupBox3.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        GroupBox7.Enabled = True
        GroupBox8.Enabled = True
        GroupBox10.Enabled = True
        GroupBox14.Enabled = True
        GroupBox17.Enabled = True
        b_start_transfer = False
        b_recovery = False
        ' Clears stages 0 to 20, so a rerun never resumes from a middle stage.
        For i = 0 To 20
            Stap(i) = False
        Next
        ' With B_Connect set, the next run starts over at stage 0 and pings again.
        If B_Connect Then
            b_wait_ping = False
            Stap(0) = True
        End If
    End Sub
    '---------------------------------------------
    Private Sub Bevestig_E2flash()
        ' Off the UI thread, only percent5 is handed to Trace_E2flash and no data is sent.
        ' The transfer body runs only on the UI thread, because it writes Label21 and pumps DoEvents
        ' while waiting.
        If Label21.InvokeRequired Then
            ' When called from a worker thread, this branch only marshals the progress value to
            ' the UI thread through Trace_E2flash.
            Dim d As New DelegateTrace6(AddressOf Trace_E2flash)
            Me.Label21.Invoke(d, New Object() {percent5})
        Else


            Dim FileBytes() As Byte
            Dim txtInput As String

            Dim SendBuff3(3) As Byte
            Dim Buffer() As Byte
            Dim sendBuff() As Byte

            Dim z As Integer
            Dim rep As Integer
            Dim dtStart As New DateTime
            Dim Block As Integer
            Dim Startblock As Long
            Dim BlockSize As Integer
            Dim TimeoutSecond As Integer
            Dim Sendtime As Double
            Dim tim As String
            Dim Bytes_blksize() As Byte
            Dim sendArrayCheck() As Boolean

            ' BlockSize starts at the default 512 and is replaced by L_Blksize when that is
            ' non-zero and different.
            Block = 1
            Startblock = 1
            BlockSize = 512
            TimeoutSecond = 10

            rep = 0
            txtInput = Trim(TxtIp.Text)

            ' Packets go to the address typed in TxtIp, at the port stored in SrcP when this
            ' method starts.
            Dim ReceivePoint1 As New System.Net.IPEndPoint(IPAddress.Parse(txtInput), SrcP)
            Debug.Print("Sourceport: " & Str(SrcP))
            If L_Blksize <> BlockSize And L_Blksize <> 0 Then
                BlockSize = L_Blksize
            End If
            ' Each packet has room for 4 header bytes plus one block, so 516 bytes for 512-byte
            ' blocks.
            ReDim sendBuff(BlockSize + 4 - 1)
            ReDim FileBytes(BlockSize - 1)
            ReDim SendBuff3(3)


            Dim MyFileStream As System.IO.FileStream
            Dim s As BinaryReader


            MyFileStream = New System.IO.FileStream(TxtFullO.Text, IO.FileMode.Open, IO.FileAccess.Read)

            s = New BinaryReader(MyFileStream)

            ' The whole file is held in memory. Every block is cut from FileBytes, and the CRC is
            ' computed over it.
            FileBytes = s.ReadBytes(MyFileStream.Length)
            'BUFFER MET INHOUD FILE
            s.Close()
            MyFileStream.Dispose()
            System.Threading.Thread.Sleep(200)
            ' When Chk512 is unchecked and L_Blksize is non-zero, a packet is sent with a fixed
            ' byte prefix, then the ASCII digits of L_Blksize, then a zero byte. For example, 1024
            ' gives the digit bytes for "1","0","2","4".
            If Chk512.Checked = False Then
                If L_Blksize <> 0 Then
                    Dim blksize As String

                    blksize = Trim(Str(L_Blksize))

                    ReDim Bytes_blksize(1)

                    ' Only 3- or 4-digit sizes build a full packet. Any other length sends the two
                    ' zero bytes left by the ReDim.
                    If Len(blksize) = 4 Then
                        Bytes_blksize = {0, 6, 98, 108, 107, 115, 105, 122, 101, 0, (Asc(Mid(blksize, 1, 1))), (Asc(Mid(blksize, 2, 1))), (Asc(Mid(blksize, 3, 1))), (Asc(Mid(blksize, 4, 1))), 0}

                    ElseIf Len(blksize) = 3 Then
                        Bytes_blksize = {0, 6, 98, 108, 107, 115, 105, 122, 101, 0, (Asc(Mid(blksize, 1, 1))), (Asc(Mid(blksize, 2, 1))), (Asc(Mid(blksize, 3, 1))), 0}

                    End If
                    ' The packet is sent once, with no wait for a reply before the data blocks
                    ' start.
                    tftpListener.SendTo(Bytes_blksize, 0, Bytes_blksize.Length, SocketFlags.None, ReceivePoint1)
                End If

            Else
                ' Checking Chk512 forces 512-byte blocks whatever L_Blksize holds, and no size
                ' packet is sent.
                BlockSize = 512
                ReDim sendBuff(BlockSize + 4 - 1)
            End If

            ' filesize is read from disk again, and the debug line computes a CRC of the file.
            filesize = New System.IO.FileInfo(TxtFullO.Text).Length
            Debug.Print("Filesize: " & Str(filesize) & " - crc32: " & GetCRC32(TxtFullO.Text))
            ' A file shorter than one block is sent as block 1 in a single packet, with no wait
            ' for an ack.
            If filesize < BlockSize Then
                Dim MyFileStream2 As System.IO.FileStream
                Dim s2 As BinaryReader

                MyFileStream2 = New System.IO.FileStream(TxtFullO.Text, IO.FileMode.Open, IO.FileAccess.Read)

                s2 = New BinaryReader(MyFileStream2)

                sendBuff3 = s2.ReadBytes(MyFileStream2.Length)
                s2.Close()
                MyFileStream2.Dispose()


                'Buffer toevoegen
                ReDim Buffer(sendBuff3.Length + 3)
                ' The header is 0 and 3 followed by the block number. Only its low byte is stored
                ' here, which is 1 in this branch.
                Buffer(0) = 0
                Buffer(1) = 3
                Buffer(2) = 0
                Buffer(3) = Block
                For z = 0 To sendBuff3.Length - 1
                    Buffer(z + 4) = sendBuff3(z)
                Next
                tftpListener.SendTo(Buffer, 0, Buffer.Length, SocketFlags.None, ReceivePoint1)
            Else


                ' Rounds the block count up. Assigning the Double to a Long rounds to nearest, so
                ' 1300/512 = 2.54 gives 3 and stays 3, while 1100/512 = 2.15 gives 2, fails the
                ' check, and becomes 3. An exact multiple such as 1024 gives 2.
                Startblock = filesize / BlockSize
                If Startblock < filesize / BlockSize Then
                    Startblock = Startblock + 1
                End If

                percent5 = 0
                ' sendArrayCheck is indexed by acknowledged block number, 0 to Startblock. It
                ' records which earlier acknowledgement has already caused one resend.
                ReDim sendArrayCheck(Startblock)
                ' This is the block number whose acknowledgement counts as a repeat. It starts at
                ' 1, so for block 1 a matching ack ends the wait before the repeat check is
                ' reached.
                Dim oldBlockAck As Long = 1

                'CRC
                CRC32 = GetCRC32_bootarg(FileBytes)
                Debug.Print("Memory CRC32: " & CRC32)
                ' CRC32 is set over the same bytes that are sent, so the device's later CRC reply
                ' can be compared against it.
                For Block = 1 To Startblock
                    percent5 = (Block / Startblock) * 100
                    Label21.Text = Str(percent5) & " % - " & Str(Block) & "/" & Str(Startblock) & " - Sourceport: " & Str(SrcP)

                    ' The last block carries only the remaining bytes. For 1300 bytes at 512,
                    ' block 3 holds 1300 − 1024 = 276 bytes, and sendBuff is resized to 280.
                    If Block = Startblock Then
                        ReDim sendBuff(((FileBytes.Length - ((Block - 1) * BlockSize)) + 3))
                        System.Buffer.BlockCopy(FileBytes, (Block - 1) * BlockSize, sendBuff, 4, (FileBytes.Length - ((Block - 1) * BlockSize)))
                        Debug.Print("Lastbytes: " & Str((FileBytes.Length - ((Block - 1) * BlockSize))))

                    Else
                        System.Buffer.BlockCopy(FileBytes, (Block - 1) * BlockSize, sendBuff, 4, BlockSize)

                    End If

                    ' The block number is written as two big-endian bytes through a 4-digit hex
                    ' string. Block 300 gives "012C", so the bytes are 01 and 2C.
                    tim = Hex(Block).PadLeft(4, "0")
                    sendBuff(0) = 0
                    sendBuff(1) = 3
                    sendBuff(2) = Int("&h" & Mid(tim, 1, 2))
                    sendBuff(3) = Int("&h" & Mid(tim, 3, 2))

resend_data:
                    ' The label resend_data resends the same sendBuff, header and data unchanged.
                    tftpListener.SendTo(sendBuff, 0, sendBuff.Length, SocketFlags.None, ReceivePoint1)

                    dtStart = DateAndTime.Now
                    B_Timeout = False
                    ' Waits until Oacknr equals this block. Oacknr is not changed in this loop; it
                    ' is only read here while DoEvents runs.
                    While ((Oacknr <> Block))
                        My.Application.DoEvents()

                        Sendtime = DateAndTime.Now.Subtract(dtStart).TotalSeconds
                        ' A block that gets no matching ack for more than 65 seconds, or a cleared
                        ' b_send, ends the transfer through time_out.
                        If Sendtime > 65 Then
                            B_Timeout = True

                        End If
                        If b_send = False Or B_Timeout = True Then
                            GoTo time_out
                        End If
                        ' A repeat of the previous block's acknowledgement triggers a resend. rep
                        ' counts these, and a 6th repeat aborts the transfer.
                        If Oacknr = oldBlockAck Then
                            If Oacknr < Startblock Then
                                ' Below the last block, the first repeat of an ack value is marked
                                ' and resent. A second repeat of the same value leaves the wait
                                ' and moves on to the next block without an ack for this one.
                                If sendArrayCheck(Oacknr) = False Then
                                    sendArrayCheck(Oacknr) = True
                                Else
                                    Debug.Print("Don't Send Block " & Str(Block) & " again because was already sent")
                                    Exit While
                                End If

                            End If
                            rep = rep + 1
                            If rep > 5 Then
                                GoTo time_out
                            Else
                                Debug.Print("Send Block Again " & Str(Block) & " size: " & Str(Block * BlockSize) & "/" & Str(filesize) & " - Sourceport: " & Str(SrcP))
                                ' Cleared, so that only a new acknowledgement ends the wait after
                                ' the resend.
                                Oacknr = 0
                                GoTo resend_data
                            End If
                        End If

                    End While


                    ' After a block is accepted, it becomes the ack value that counts as a repeat
                    ' for the next block, and the retry count and stored ack are reset.
                    oldBlockAck = Block
                    rep = 0
                    Oacknr = 0
                Next
                ' After the loop, Block is Startblock + 1. If the last block was full (for example
                ' 1024 bytes as two 512-byte blocks), a 4-byte header-only packet numbered
                ' Startblock + 1 is sent.
                If sendBuff.Length = BlockSize + 4 Then
                    'padding
                    tim = Hex(Block).PadLeft(4, "0")
                    SendBuff3(0) = 0
                    SendBuff3(1) = 3
                    SendBuff3(2) = Int("&h" & Mid(tim, 1, 2))
                    SendBuff3(3) = Int("&h" & Mid(tim, 3, 2))
                    tftpListener.SendTo(SendBuff3, 0, SendBuff3.Length, SocketFlags.None, ReceivePoint1)
                    Debug.Print("Send ACK " & Str(Block) & " - " & tim)
                    Debug.Print("Using Port: " & Str(SrcP))
                Else
                    ' A short final block needs no extra packet, so this branch only logs the last
                    ' block number.
                    tim = Hex(Block - 1).PadLeft(4, "0")
                    Debug.Print("Send ACK " & Str(Block - 1) & " - " & tim)
                    Debug.Print("Using Port: " & Str(SrcP))

                End If

' The label time_out is shared by normal completion, timeout, retry exhaustion and a cleared
' b_send. In every case b_send ends False.
time_out:
                If B_Timeout = True Then
                    Debug.Print("Time-out !!!")
                End If
                b_send = False
                System.Threading.Thread.Sleep(200)

            End If

            Debug.Print("Close listenTrace1")


        End If
    End Sub
End Class
