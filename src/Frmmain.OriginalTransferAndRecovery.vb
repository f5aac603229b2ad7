' Uploads a recovery file to a device over UDP in numbered blocks, builds a checksummed
' boot-argument sector, and runs a UFS910 recovery sequence over a serial console.
' Bevestig_original loads the file into memory, stores its checksum in CRC32, then sends blocks
' through tftpListener to the endpoint made from TxtIp and SrcP, waiting on the shared Oacknr and
' b_send fields. Recovery_UFS910 moves through numbered steps kept in Stap, each waiting for
' Prompt(), and compares the device's reported checksums with CRC32. The transfer must therefore
' have set CRC32 before the recovery checks can pass.
Imports System.Net.NetworkInformation
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.Permissions
Imports System.Net.Sockets
Imports Microsoft.Win32
Partial Public Class Frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read only at the end of Recovery_UFS910 to decide whether step 0 is armed again.
    ''' </summary>
    Dim B_Connect As Boolean
    ''' <summary>
    ''' Path of the file that Bevestig_original reads and sends.
    ''' </summary>
    Dim fileUrecover As String
    ''' <summary>
    ''' Every recovery step runs only while this is True.
    ''' </summary>
    Dim b_Connected As Boolean
    ''' <summary>
    ''' Transfer progress from 0 to 100, shown in Label19 and passed to Trace_original.
    ''' </summary>
    Dim percent3 As Integer
    ''' <summary>
    ''' Last low source port that caused an upload restart, so each new low port value restarts the
    ''' upload only once.
    ''' </summary>
    Private old_SrcP As Integer

    Private WithEvents Serial As System.IO.Ports.SerialPort

    ''' <summary>
    ''' Sends fileUrecover in blocks of blocklengt bytes, each behind a four-byte header, and waits
    ''' until Oacknr matches the block number before sending the next block. A block is resent when
    ''' the previous acknowledgement arrives again, and the transfer stops after more than 5
    ''' resends, 10 seconds without a matching acknowledgement, or when b_send becomes False.
    ''' </summary>
    Private Sub Bevestig_original()
        ' Off the UI thread this only passes percent3 to Trace_original; the transfer itself runs
        ' only when called on the UI thread.
        If Label19.InvokeRequired Then
            Dim d As New DelegateTrace3(AddressOf Trace_original)
            Label19.Invoke(d, New Object() {percent3})
        Else
            Dim ackmsg(3) As Byte
            Dim block As Integer = 1
            Dim bcount As Long = 1
            Dim blocklengt As Integer = 512
            Dim Timeout As Integer = 10
            Dim retries As Integer = 0
            ' IPAddress.Parse throws if the trimmed TxtIp text is not a valid address.
            Dim remoteString As String = Trim(TxtIp.Text)
            Dim remoteIP As IPAddress = IPAddress.Parse(remoteString)
            Dim Src As IPEndPoint = New IPEndPoint(remoteIP, SrcP)
            Debug.Print("Sourceport: " + Str(SrcP))
            ' A nonzero L_Blksize other than 512 replaces the default block length. Dataout is
            ' then sized for one block plus the four header bytes.
            If (Not (L_Blksize) = blocklengt And Not (L_Blksize) = 0) Then blocklengt = CInt(L_Blksize)
            Dim Dataout(blocklengt - 1 + 4) As Byte
            Dim FileBytes(blocklengt - 1) As Byte
            Dim miniframe(3) As Byte
            Dim fs1 As New FileStream(fileUrecover, FileMode.Open, FileAccess.Read)
            Dim r1 As New BinaryReader(fs1)
            ' FileBytes is replaced by the whole file, so its declared size above has no effect.
            FileBytes = r1.ReadBytes(CInt(fs1.Length))
            r1.Close()
            fs1.Dispose()
            System.Threading.Thread.Sleep(200)
            ' The size packet is sent only when Chk512 is unchecked and L_Blksize is nonzero. When
            ' Chk512 is checked, the length is forced back to 512 and Dataout is resized to match.
            If Chk512.Checked = False Then
                If L_Blksize <> 0 Then
                    Dim BlkSz As String = Trim(Str(L_Blksize))
                    Dim BlkSz1(1) As Byte
                    ' Str adds a leading space that Trim removes. For 1468, the four digit
                    ' characters '1','4','6','8' go into bytes 10 to 13, followed by a zero byte.
                    ' Only three- and four-digit sizes fill a packet. For any other digit count,
                    ' BlkSz1 stays its declared two-byte array.
                    If Len(BlkSz) = 4 Then
                        Dim BlkSz2(14) As Byte
                        BlkSz2(0) = 0
                        BlkSz2(1) = 6
                        BlkSz2(2) = 98
                        BlkSz2(3) = 108
                        BlkSz2(4) = 107
                        BlkSz2(5) = 115
                        BlkSz2(6) = 105
                        BlkSz2(7) = 122
                        BlkSz2(8) = 101
                        BlkSz2(9) = 0
                        BlkSz2(10) = Asc(Mid(BlkSz, 1, 1))
                        BlkSz2(11) = Asc(Mid(BlkSz, 2, 1))
                        BlkSz2(12) = Asc(Mid(BlkSz, 3, 1))
                        BlkSz2(13) = Asc(Mid(BlkSz, 4, 1))
                        BlkSz2(14) = 0
                        BlkSz1 = BlkSz2
                    ElseIf Len(BlkSz) = 3 Then
                        Dim BlkSz2(13) As Byte
                        BlkSz2(0) = 0
                        BlkSz2(1) = 6
                        BlkSz2(2) = 98
                        BlkSz2(3) = 108
                        BlkSz2(4) = 107
                        BlkSz2(5) = 115
                        BlkSz2(6) = 105
                        BlkSz2(7) = 122
                        BlkSz2(8) = 101
                        BlkSz2(9) = 0
                        BlkSz2(10) = Asc(Mid(BlkSz, 1, 1))
                        BlkSz2(11) = Asc(Mid(BlkSz, 2, 1))
                        BlkSz2(12) = Asc(Mid(BlkSz, 3, 1))
                        BlkSz2(13) = 0
                        BlkSz1 = BlkSz2
                    End If
                    tftpListener.SendTo(BlkSz1, 0, BlkSz1.Length, SocketFlags.None, Src)
                End If
            Else
                blocklengt = 512
                ReDim Dataout(blocklengt - 1 + 4)
            End If
            filesize = New System.IO.FileInfo(fileUrecover).Length
            Debug.Print("Filesize: " + Str(filesize) + " - crc32: " + GetCRC32(fileUrecover))
            ' A file shorter than one block goes out as a single packet, with no wait for an
            ' acknowledgement.
            If filesize < blocklengt Then
                'Block is less as blocklentgt
                Dim bf As New FileStream(fileUrecover, FileMode.Open, FileAccess.Read)
                Dim rbf As New BinaryReader(bf)
                Dataout = rbf.ReadBytes(CInt(bf.Length))
                rbf.Close()
                bf.Dispose()
                ' The frame is the data plus four header bytes. For a 300-byte file, that gives
                ' 304 bytes, with block number 1 in the last header byte.
                ReDim miniframe(Dataout.Length - 1 + 3 + 1)
                miniframe(0) = 0
                miniframe(1) = 3
                miniframe(2) = 0
                miniframe(3) = CByte(block)
                For l = 0 To Dataout.Length - 1
                    miniframe(l + 4) = Dataout(l)
                Next
                'send first block  
                tftpListener.SendTo(miniframe, 0, miniframe.Length, SocketFlags.None, Src)
            Else
                'Block is equal or more as blocklentgt
                bcount = CLng(filesize / blocklengt)
                If bcount < filesize / blocklengt Then bcount = bcount + 1
                percent3 = 0
                ' Indexed by acknowledgement number, so it gets bcount + 1 entries. It records
                ' which acknowledgement has already caused one resend.
                Dim restartblock(bcount) As Boolean
                Dim Oacklast As Long = 1
                ' Create CRC32 from image in memory
                CRC32 = GetCRC32_bootarg(FileBytes)
                Debug.Print("Memory CRC32: " + CRC32)
                Dim StrBLcknr As String
                'Send block 
                For block = 1 To bcount
                    percent3 = CInt((block) / bcount * 100)   'Percentage
                    Label19.Text = Str(percent3) + " % - " + Str(block) + "/" + Str(bcount) + " - Sourceport: " + Str(SrcP)

                    Dim lastbytes As Integer
                    If block = bcount Then
                        ' Only the final block is shorter. For 1300 bytes in 512-byte blocks,
                        ' block 3 carries 1300 - 1024 = 276 bytes and Dataout is resized to 280.
                        lastbytes = FileBytes.Length - ((block - 1) * blocklengt)
                        ReDim Dataout(lastbytes - 1 + 4)
                        System.Buffer.BlockCopy(FileBytes, (block - 1) * blocklengt, Dataout, 4, lastbytes)
                        Debug.Print("Lastbytes: " + Str(lastbytes))
                    Else
                        System.Buffer.BlockCopy(FileBytes, (block - 1) * blocklengt, Dataout, 4, blocklengt)
                    End If
                    ' The block number becomes four hex digits split into high and low bytes.
                    ' Block 300 gives "012C", which becomes 0x01 and 0x2C.
                    StrBLcknr = Hex(block).PadLeft(4, "0")
                    Dataout(0) = 0
                    Dataout(1) = 3
                    Dataout(2) = Int("&h" & Mid(StrBLcknr, 1, 2))
                    Dataout(3) = Int("&h" & Mid(StrBLcknr, 3, 2))
' Target of each resend. It also restarts the 10-second timer, because startTime is set again
' after every send.
SendAgain:
                    tftpListener.SendTo(Dataout, 0, Dataout.Length, SocketFlags.None, Src)
                    Dim startTime As System.DateTime = Now
                    B_Timeout = False
                    ' Oacknr, b_send and B_Timeout are shared fields. This loop polls them while
                    ' DoEvents lets queued UI messages run.
                    Do Until (Oacknr) = (block)
                        My.Application.DoEvents()
                        Dim EndTime As System.DateTime = Now
                        Dim Betweentime As System.TimeSpan = EndTime.Subtract(startTime)
                        Dim Betweenseconds As Double = Betweentime.TotalSeconds
                        If Betweenseconds > 10 Then B_Timeout = True
                        ' Both exits jump past the closing packet straight to TransferEnd.
                        If b_send = False Or B_Timeout Then GoTo TransferEnd
                        ' A repeat of the previous block's acknowledgement causes a resend of the
                        ' current block. For block 2 with Oacklast = 1, a second acknowledgement 1
                        ' sends block 2 again. If that acknowledgement number already caused a
                        ' resend, the wait ends and the next block goes out without an
                        ' acknowledgement for this one.
                        If Oacknr = Oacklast Then
                            ' Resend the same block twice
                            If Oacknr < bcount Then 'if lastblock sent again it can end up in an loop
                                If restartblock(Oacknr) = False Then
                                    restartblock(Oacknr) = True
                                Else
                                    Debug.Print("Don't Send Block " + Str(block) + " again because was already sent")
                                    Exit Do
                                End If
                            End If
                            retries += 1
                            If retries > 5 Then
                                GoTo TransferEnd
                            End If
                            Debug.Print("Send Block Again " + Str(block) + " size: " + Str(block * blocklengt) + "/" + Str(filesize) + " - Sourceport: " + Str(SrcP))
                            ' Cleared, so that only a new acknowledgement ends the wait after
                            ' the resend.
                            Oacknr = 0
                            GoTo SendAgain
                        End If
                    Loop
                    ' Oacklast, retries and Oacknr are reset so the wait for the next block starts
                    ' fresh.
                    Oacklast = block
                    retries = 0
                    Oacknr = 0
                Next
                ' After the For loop, block is bcount + 1. If the last block was full size, a
                ' four-byte packet with that number and no data is sent. A 1024-byte file in
                ' 512-byte blocks ends with an empty packet numbered 3. Otherwise the last block
                ' was already short, and only a log line is written.
                If Dataout.Length = (blocklengt + 4) Then
                    ' Done send ACK 
                    StrBLcknr = Hex(block).PadLeft(4, "0")
                    ackmsg(0) = 0
                    ackmsg(1) = 3
                    ackmsg(2) = Int("&h" & Mid(StrBLcknr, 1, 2))
                    ackmsg(3) = Int("&h" & Mid(StrBLcknr, 3, 2))
                    tftpListener.SendTo(ackmsg, 0, ackmsg.Length, SocketFlags.None, Src)
                    Debug.Print("Send ACK " + Str(block) + " - " + StrBLcknr)
                    Debug.Print("Using Port: " + Str(SrcP))
                Else
                    StrBLcknr = Hex(block - 1).PadLeft(4, "0")
                    Debug.Print("Send ACK " + Str(block - 1) + " - " + StrBLcknr)
                    Debug.Print("Using Port: " + Str(SrcP))
                End If
' Reached both on normal completion and on abort. b_send is cleared in either case.
TransferEnd:
                If B_Timeout Then Debug.Print("Time-out !!!")
                b_send = False
                System.Threading.Thread.Sleep(200)
            End If
            Debug.Print("Close listenTrace1")
        End If
    End Sub

    ''' <summary>
    ''' A 65532-byte area of zero-separated name=value strings. Create_bootarg_sector fills it and
    ''' copies it into bootargs_Chk after a four-byte checksum.
    ''' </summary>
    Private bootargs() As Byte
    Private Sub Create_bootarg_sector()
        ReDim bootargs(65531)  'Create bootargs
        ReDim bootargs_Chk(65535)
        Dim Buffer As Long = 0
        Dim filter() As Byte = System.Text.Encoding.ASCII.GetBytes("boot_param_version=21")
        Dim byteCount As Integer = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        ' Each string is followed by one untouched byte. The array is freshly zero-filled by
        ' ReDim, so that byte is the separator. If the strings from the text boxes make the total
        ' exceed 65532 bytes, BlockCopy throws.
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("bootcmd=bootm a0040000")
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("bootdelay=1")
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("ethaddr=" + TxtMac.Text)
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("ipaddr=" + TxtIp.Text)
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("serverip=" + TxtServerip.Text)
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("gateway=" + TxtGateway.Text)
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("gatewayip=" + TxtGateway.Text)
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("netmask=255.255.255.0")
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("bootargs=console=ttyAS0,115200 root=/dev/mtdblock3 mem=41m bigphysarea=2728 coprocessor_mem=2m@0x04000000,2m@0x04200000")
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("stdin=serial")
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("stdout=serial")
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("stderr=serial")
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)
        filter = System.Text.Encoding.ASCII.GetBytes("autoload=n")
        byteCount = filter.Length
        System.Buffer.BlockCopy(filter, 0, bootargs, CInt(Buffer), byteCount)
        Buffer += (byteCount + 1)

        ' Create CRC32 from bootargs in memory
        Dim CRC3 As String = GetCRC32_bootarg(bootargs)
        System.Buffer.BlockCopy(bootargs, 0, bootargs_Chk, 4, 65532)
        ' CRC3 is read as eight hex digits and stored lowest byte first. "1A2B3C4D" becomes 4D,
        ' 3C, 2B, 1A in bytes 0 to 3.
        bootargs_Chk(0) = Long.Parse((Mid(CRC3, 7, 2)), System.Globalization.NumberStyles.HexNumber)
        bootargs_Chk(1) = Long.Parse((Mid(CRC3, 5, 2)), System.Globalization.NumberStyles.HexNumber)
        bootargs_Chk(2) = Long.Parse((Mid(CRC3, 3, 2)), System.Globalization.NumberStyles.HexNumber)
        bootargs_Chk(3) = Long.Parse((Mid(CRC3, 1, 2)), System.Globalization.NumberStyles.HexNumber)
    End Sub
    Private Sub CmdInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInstall.Click
        Recovery_AT7000()

    End Sub

    ''' <summary>
    ''' Set when the image upload command is sent.
    ''' </summary>
    Private b_installing As Boolean


    Dim crc As String
    ''' <summary>
    ''' True once the ping succeeds, so later runs skip the ping until the reset at the end of
    ''' Recovery_UFS910.
    ''' </summary>
    Private b_wait_ping As Boolean

    ''' <summary>
    ''' Step flags with indexes 0 to 10. Each step clears its own flag and sets the next one, so a
    ''' step runs only after the one before it has finished.
    ''' </summary>
    Dim Stap() As Boolean

    Private b_recovery As Boolean
    Private b_start_transfer As Boolean

    ''' <summary>
    ''' Runs the recovery through serial commands. Each stage needs its Stap flag, Prompt() and
    ''' b_Connected, sends one command, then polls Prompt() with DoEvents until the console is ready
    ''' again. Every failure jumps to fault, which re-enables the form and clears all the step
    ''' flags.
    ''' </summary>
    Private Sub Recovery_UFS910()
        Dim i, j, z As Integer

        CmdInstall.Enabled = False
        b_recovery = True
        b_start_transfer = True

        GroupBox3.Enabled = False
        GroupBox5.Enabled = False
        GroupBox6.Enabled = False
        GroupBox7.Enabled = False
        GroupBox8.Enabled = False
        GroupBox10.Enabled = False
        GroupBox14.Enabled = False
        TxtStatus.Text = ""
        TxtSerial.Text = ""

        TxtStatus.AppendText("Recovery for UFS910" + vbCrLf)

        ' The ping runs only if it has not yet succeeded. Success means the console output
        ' contains "is alive".
        If b_wait_ping = False And Stap(0) And b_Connected Then
            TxtStatus.AppendText("Ping ServerIP ( " + TxtServerip.Text + " )...")
            TxtSerial.Refresh()
            Serial_Write("ping " + TxtServerip.Text + vbLf)
            While Prompt() = False

                Application.DoEvents()
            End While
            TxtStatus.AppendText(vbTab + "Done" + vbCrLf)

            If Not TxtSerial.Text.Contains("is alive") Then
                TxtStatus.AppendText("Ping to serverIP (PC) Failed !!!" + vbCrLf)
                MsgBox("Ping to serverIP (PC) Failed !!!" + vbCrLf + vbCrLf + "Please check your network", vbOKOnly Or vbExclamation, Text)
                GoTo fault

            Else
                b_wait_ping = True
                TxtStatus.AppendText("Host is alive" + vbCrLf)
            End If
        End If

        If b_wait_ping And Stap(0) And b_Connected Then
            TxtSerial.Text = ""
            Send_settings()

            While Prompt() = False
                Application.DoEvents()

            End While
            Stap(0) = False
            Stap(1) = True
        End If
        ' The Do loop lets the upload command be sent again. If a source port between 1 and 1023
        ' appears that differs from old_SrcP, the upload is interrupted with Chr(3), the prompt is
        ' awaited and Continue Do starts over. Otherwise Exit Do leaves after one pass.
        Do
            If Stap(1) And Prompt() And b_Connected Then

                TxtStatus.AppendText("Uploading image...")
                TxtSerial.Text = ""

                b_installing = True

                Serial_Write("tftp a4000000 ubootflasher" + vbLf)

                While Prompt() = False
                    Application.DoEvents()
                    If (SrcP < 1024 And SrcP > 0) = True And SrcP <> old_SrcP Then
                        old_SrcP = SrcP
                        Debug.Print("Restart upload, port number to low: " + Str(SrcP))
                        Debug_log("Restart upload, port number to low: " + Str(SrcP))
                        TxtStatus.AppendText(vbTab + vbTab + "Aborted !!!" + vbCrLf)
                        TxtStatus.AppendText("Restart upload, port number to low: " + Str(SrcP) + vbCrLf)

                        Stap(3) = False
                        Stap(4) = False
                        Stap(1) = True
                        If Serial.IsOpen Then
                            Serial_Write(Chr(3) + vbLf)
                        End If
                        While Prompt() = False
                            Application.DoEvents()

                        End While
                        Continue Do
                    End If

                End While

                Stap(1) = False
                Stap(2) = True
                TxtStatus.AppendText(vbTab + vbTab + "Done" + vbCrLf)

            End If
            Exit Do
        Loop
        ' The checked length 0xFE0000 covers 0xA4000000 to 0xA4FDFFFF, which is the range the next
        ' check expects in the output.
        If Stap(2) And Prompt() And b_Connected Then

            TxtStatus.AppendText("Check CRC...")
            TxtSerial.Text = ""

            crc = ""
            Serial_Write("crc a4000000 fe0000" + vbLf)

            While Prompt() = False
                Application.DoEvents()
            End While
            Stap(2) = False
            Stap(3) = True

            TxtStatus.AppendText(vbTab + vbTab + "Done" + vbCrLf)


        End If
        If Stap(3) And TxtSerial.Text.Contains("CRC32 for a4000000 ... a4fdffff") And b_Connected Then

            ' Takes the eight characters after "==> " and uppercases them to match CRC32. If "==>"
            ' is missing, InStr gives 0 and the text is read from position 4.
            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            Debug.Print("CRC: " + crc)
            If crc = CRC32 Then
                Debug.Print("CRC check OK")
                TxtStatus.AppendText("CRC check OK  ==> " + crc + vbCrLf)

            Else
                Debug.Print("CRC check Failed !!!")
                TxtStatus.AppendText("CRC check Failed !!! " + crc + vbCrLf)
                MsgBox("CRC check Failed !!!", vbOKOnly Or vbExclamation, Text)
                GoTo fault
            End If

            While Prompt() = False
                Application.DoEvents()

            End While
            Stap(3) = False
            Stap(4) = True

        End If
        If Stap(4) And Prompt() And b_Connected Then
            TxtStatus.AppendText("protect off...")
            TxtSerial.Text = ""


            ' The range 0xA0020000 to 0xA0FFFFFF is 0xFE0000 bytes, the same length that is copied
            ' and checked later.
            Serial_Write("protect off a0020000 a0ffffff" + vbLf)

            While Prompt() = False
                Application.DoEvents()
            End While

            TxtStatus.AppendText(vbTab + vbTab + "Done" + vbCrLf)

            If Not TxtSerial.Text.Contains("Un-Protected 254 sectors") Then
                TxtStatus.AppendText("Un-Protected 254 sectors Failed !!!" + vbCrLf)

                MsgBox("Un-Protected 254 sectors Failed !!!", vbOKOnly Or vbExclamation, Text)
                GoTo fault
            Else
                b_wait_ping = True
                TxtStatus.AppendText("Un-Protected 254 sectors" + vbCrLf)
                Stap(4) = False
                Stap(5) = True
            End If
        End If
        If Stap(5) And Prompt() And b_Connected Then
            TxtStatus.AppendText("Erase data" + vbCrLf)

            TxtSerial.Text = ""


            Serial_Write("erase a0020000 a0ffffff" + vbLf)
            z = 0
            ' Prints a dot every 200 ms while waiting, and starts a new line after 121 dots. The
            ' Sleep holds the UI thread between DoEvents calls.
            While Prompt() = False

                z += 1

                Application.DoEvents()
                TxtStatus.AppendText(".")
                If z > 120 Then
                    z = 0
                    TxtStatus.AppendText(vbCrLf)
                End If
                System.Threading.Thread.Sleep(200)

            End While


            Stap(5) = False
            Stap(6) = True
            TxtStatus.AppendText("Done" + vbCrLf)

        End If
        If Stap(6) And Prompt() And b_Connected Then
            TxtStatus.AppendText("Write data" + vbCrLf)

            TxtSerial.Text = ""

            ' Copies 0xFE0000 bytes from the RAM address the image was uploaded to into the
            ' unprotected range.
            Serial_Write("cp.b a4000000 a0020000 fe0000" + vbLf)

            j = 0
            While Prompt() = False
                j += 1

                System.Windows.Forms.Application.DoEvents()
                TxtStatus.AppendText(".")
                If j > 120 Then
                    j = 0
                    TxtStatus.AppendText(vbCrLf)
                End If
                System.Threading.Thread.Sleep(200)

            End While

            Stap(6) = False
            Stap(7) = True
            TxtStatus.AppendText("Done" + vbCrLf)

        End If

        If Stap(7) And Prompt() And b_Connected Then

            TxtStatus.AppendText("Check CRC...")
            TxtSerial.Text = ""

            crc = ""
            Serial_Write("crc a0020000 fe0000" + vbLf)

            While Prompt() = False
                Application.DoEvents()
            End While
            Stap(7) = False
            Stap(8) = True

            TxtStatus.AppendText(vbTab + vbTab + "Done" + vbCrLf)

        End If
        If Stap(8) And TxtSerial.Text.Contains("CRC32 for a0020000 ... a0ffffff") And b_Connected Then

            crc = Mid(TxtSerial.Text, InStr(TxtSerial.Text, "==>") + 4, 8).ToUpper
            Debug.Print("CRC: " + crc)
            ' A mismatch here does not jump to fault, so protect on still runs; it only keeps the
            ' success message from being shown.
            If crc = CRC32 Then
                Debug.Print("CRC check OK")
                TxtStatus.AppendText("CRC check OK  ==> " + crc + vbCrLf)

            Else
                Debug.Print("CRC check Failed !!!")
                TxtStatus.AppendText("CRC check Failed !!!" + vbCrLf)
                MsgBox("CRC check Failed !!!", vbOKOnly Or vbExclamation, Text)

            End If

            While Prompt() = False
                Application.DoEvents()

            End While
            Stap(8) = False
            Stap(9) = True

        End If
        If Stap(9) And Prompt() And b_Connected Then
            TxtStatus.AppendText("protect on...")
            TxtSerial.Text = ""
            Serial_Write("protect on a0020000 a0ffffff" + vbLf)

            While Prompt() = False
                Application.DoEvents()

            End While

            TxtStatus.AppendText(vbTab + vbTab + "Done" + vbCrLf)
            Stap(9) = False
            Stap(10) = True

        End If
        ' At this point crc holds the flash checksum. Without step 10 or with a flash mismatch,
        ' the success message is skipped.
        If Not Stap(10) Or crc <> CRC32 Then GoTo fault
        b_start_transfer = False
        MsgBox("Recovery Image installed." + vbCrLf + "Press the 'boot' button or power off - power on your UFS910", vbOKOnly Or vbInformation, Text)

' Reached after both success and failure.
fault:
        CmdInstall.Enabled = True
        GroupBox3.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        GroupBox7.Enabled = True
        GroupBox8.Enabled = True
        GroupBox10.Enabled = True
        GroupBox14.Enabled = True

        b_start_transfer = False
        b_recovery = False

        For j = 0 To 10
            Stap(j) = False
        Next
        ' Step 0 is armed again, and the ping is required again, only when B_Connect is True.
        If B_Connect Then
            b_wait_ping = False
            Stap(0) = True
        End If

    End Sub
End Class
