' Uploads an image file to the box over UDP in numbered blocks, and writes a set of boot-menu
' variables to its U-Boot loader over the serial line. The upload skips the first 3145728 bytes of
' the file and takes a CRC32 of the rest. It then sends one block at a time and waits until the
' field Oacknr reports that block's number, with resend, timeout and b_send checks able to end the
' wait. Fields such as L_Blksize, SrcP, tftpListener, b_send, B_Timeout and image are shared with
' the rest of the form. The boot-description handler builds a list of set commands, from a fixed
' layout or from the custom bootargs text, sends them one by one with Serial_Write, polls Prompt
' before the next, and re-enables the form's controls at the end.
Imports System.Threading
Imports System.IO.Ports
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports System.Net
Imports System.Runtime.CompilerServices.ExtensionAttribute

Partial Public Class Frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upload progress in whole percent, set for each block in the send loop and passed to
    ''' Trace_Orgflash when Bevestig_Orgflash is called off the UI thread.
    ''' </summary>
    Dim percent6 As Integer


    ''' <summary>
    ''' Custom bootargs text, read right after Load_Custom_bootargs runs. Each line of the form
    ''' name=value becomes one set command.
    ''' </summary>
    Public CustomBootargs As String

#Region "Bevestig_Orgflash"
    ''' <summary>
    ''' Sends the image to the box as numbered UDP blocks, waiting for each block's acknowledgement
    ''' before the next. Called off the UI thread, it only passes percent6 to Trace_Orgflash and
    ''' sends nothing.
    ''' </summary>
    Private Sub Bevestig_Orgflash()

        Dim bericht As Byte()
        Dim endpntr As IPEndPoint

        Dim S As String
        Dim HexS As String
        Dim sourceport As Integer
        Dim t1 As DateTime
        Dim Blocks As Long
        Dim bytesize As Integer
        Dim blocksize As Integer

        Dim buffer() As Byte
        Dim data() As Byte
        Dim miniframe As Byte()
        Dim L_blksize_string As String

        Dim fs As FileStream
        Dim br As BinaryReader
        Dim i As Integer

        Dim counter As Integer

        Dim fullfile As FileStream
        Dim binreader As BinaryReader
        Dim b_ACKresend() As Boolean
        Dim z As Integer

        Dim Difference As TimeSpan
        Dim Seconds As Double
        Dim LastACK As Long

        If Me.Label25.InvokeRequired Then
            Dim d As New DelegateTrace6(AddressOf Trace_Orgflash)
            Me.Label25.Invoke(d, New Object() {percent6})
        Else


            ' bericht is a 4-byte, header-only packet used after the loop. z starts at 1 because
            ' block numbers start at 1.
            ReDim bericht(3)
            z = 1
            Blocks = 1
            blocksize = 512
            sourceport = 10
            counter = 0
            S = Trim$(TxtIp.Text)
            ' The target is the address in TxtIp at port SrcP. IPAddress.Parse throws on text that
            ' is not a valid address.
            endpntr = New IPEndPoint(IPAddress.Parse(S), SrcP)
            Debug.Print("Sourceport: " & Str(SrcP))

            'Nu automatisch Block size detecteren
            If (Not L_Blksize = blocksize) And (Not L_Blksize = 0) Then blocksize = L_Blksize

            ' Each packet is 4 header bytes followed by the block's data, so a blocksize of 512
            ' gives a 516-byte buffer.
            ReDim buffer(blocksize - 1 + 4)
            ReDim data(blocksize - 1)
            ReDim miniframe(3)

            Thread.Sleep(200)

            ' Unless Chk512 forces 512, a detected L_Blksize is first announced in a packet made
            ' of bytes 0 and 6, a fixed byte run, a zero, the ASCII digits of the size and a
            ' closing zero. For example, 1024 contributes the digits 1, 0, 2 and 4.
            If Not Chk512.Checked Then
                If Not L_Blksize = 0 Then 'as blocksize is detected set it:
                    L_blksize_string = Trim$(Str$(L_Blksize))
                    Dim Bytes_blksize(0 To 1) As Byte
                    If Len(L_blksize_string) = 4 Then
                        Bytes_blksize = {&H0, &H6, &H62, &H6C, &H6B, &H73, &H69, &H7A, &H65, &H0, Asc(Mid$(L_blksize_string, 1, 1)), Asc(Mid$(L_blksize_string, 2, 1)), Asc(Mid$(L_blksize_string, 3, 1)), Asc(Mid$(L_blksize_string, 4, 1)), &H0}
                    ElseIf Len(L_blksize_string) = 3 Then
                        Bytes_blksize = {&H0, &H6, &H62, &H6C, &H6B, &H73, &H69, &H7A, &H65, &H0, Asc(Mid$(L_blksize_string, 1, 1)), Asc(Mid$(L_blksize_string, 2, 1)), Asc(Mid$(L_blksize_string, 3, 1)), &H0}
                    End If
                    tftpListener.SendTo(Bytes_blksize, 0, Bytes_blksize.Length, SocketFlags.None, endpntr)
                End If
            Else
                ' The buffer is rebuilt so that it matches the forced 512-byte size.
                blocksize = 512
                ReDim buffer(blocksize - 1 + 4)
            End If

            ' filesize counts only the bytes after the first 3145728 of the file. The block count,
            ' the CRC and the copied data all work from this part.
            filesize = (New System.IO.FileInfo(TxtFullO1.Text).Length) - 3145728
            Debug.Print("Filesize: " & Str(filesize))

            ' A filesize no larger than blocksize fits in one packet. This branch reads the whole
            ' file and sends it as block 1 without waiting for any acknowledgement.
            If filesize < blocksize + 1 Then

                fs = New FileStream(TxtFullO1.Text, FileMode.Open, FileAccess.Read)
                br = New BinaryReader(fs)
                buffer = br.ReadBytes(fs.Length)
                br.Close()
                fs.Dispose()


                ' New Byte(n) gives n+1 elements, so buffer.Length + 3 leaves exactly 4 header
                ' bytes plus the data.
                miniframe = New Byte(buffer.Length + 3) {}

                miniframe(0) = 0
                miniframe(1) = 3
                miniframe(2) = 0
                miniframe(3) = z
                For i = 0 To buffer.Length - 1
                    miniframe(i + 4) = buffer(i)
                Next

                tftpListener.SendTo(miniframe, 0, miniframe.Length, SocketFlags.None, endpntr)

            Else

                ' The division is rounded on assignment to Long, and the check below rounds up.
                ' For example, 1100/512 = 2.15 gives 2, which is below 2.15, so Blocks becomes 3.
                ' By contrast, 1000/512 = 1.95 already rounds to 2 and stays there.
                Blocks = filesize / blocksize

                If Blocks < filesize / blocksize Then Blocks += 1

                percent6 = 0

                fullfile = New FileStream(TxtFullO1.Text, FileMode.Open, FileAccess.Read)
                binreader = New BinaryReader(fullfile)
                ' image holds the entire file, including the skipped leading part.
                image = binreader.ReadBytes(fullfile.Length)
                binreader.Close()
                fullfile.Dispose()

                ReDim data(filesize - 1)
                ' The data to send starts at offset 3145728 in image, and 30408704 bytes of it are
                ' copied into data.
                System.Buffer.BlockCopy(image, 3145728, data, 0, 30408704)

                ' One flag per acknowledgement number from 0 to Blocks, marking whether a resend
                ' was already made for that number.
                ReDim b_ACKresend(CInt(Blocks))

                LastACK = 1

                ' The CRC covers only data, not the skipped leading bytes, and is echoed to
                ' TxtStatus.
                CRC32 = GetCRC32_bootarg(data)

                Debug.Print("Memory CRC32: " & CRC32)
                Debug.Print("Imagelengte= " & data.Length.ToString)

                Debug.Print(data(0).ToString & " - " & data(1).ToString)

                TxtStatus.AppendText("CRC check " & CRC32 & n)
                TxtStatus.AppendText("Uploading image...")

                For z = 1 To Blocks

                    ' CInt rounds half to even. For example, block 3 of 8 gives 37.5, which
                    ' becomes 38.
                    percent6 = CInt(z / Blocks * 100)
                    Label25.Text = Str(percent6) & " % - " & Str(z) & "/" & Str(Blocks) & " - Sourceport: " & Str(SrcP)

                    ' Only the last block can be shorter. For example, 1100 data bytes with a
                    ' blocksize of 512 leave 76 bytes for block 3, in an 80-byte packet. Earlier
                    ' blocks overwrite the same full-size buffer.
                    If z = Blocks Then
                        bytesize = (data.Length - (z - 1) * blocksize)
                        buffer = New Byte(bytesize - 1 + 4) {}
                        System.Buffer.BlockCopy(data, (z - 1) * blocksize, buffer, 4, bytesize)
                        Debug.Print("Lastbytes: " & Str(bytesize))
                    Else
                        System.Buffer.BlockCopy(data, (z - 1) * blocksize, buffer, 4, blocksize)
                    End If

                    ' The block number goes out big-endian in bytes 2 and 3. For example, block
                    ' 300 is hex 12C, padded to 012C, and sent as &H01 and &H2C.
                    HexS = Hex(z).PadLeft(4, "0")
                    buffer(0) = &H0
                    buffer(1) = &H3
                    buffer(2) = Int("&h" & Mid(HexS, 1, 2))
                    buffer(3) = Int("&h" & Mid(HexS, 3, 2))


' A resend jumps back here, so the packet goes out again and t1 is reset. The 65-second timeout
' therefore counts from the latest send.
allebytessendagain:

                    tftpListener.SendTo(buffer, 0, buffer.Length, SocketFlags.None, endpntr)

                    t1 = Now
                    B_Timeout = False


                    ' DoEvents inside the loop keeps messages flowing, so Oacknr, b_send and the
                    ' form can change while the loop waits for the acknowledgement of block z.
                    Do While Oacknr <> z

                        ' check time-out
                        My.Application.DoEvents()
                        Difference = Now.Subtract(t1)
                        Seconds = Difference.TotalSeconds
                        If Seconds > 65 Then B_Timeout = True

                        ' Clearing b_send or hitting the timeout jumps to klaar, and the remaining
                        ' blocks are not sent.
                        If b_send = False Or B_Timeout = True Then GoTo klaar

                        ' If the box keeps acknowledging the previous block, the current block is
                        ' taken as lost and sent again. b_ACKresend allows that resend only once per
                        ' acknowledged number; a second repeat leaves the wait and moves on to the
                        ' next block.
                        If Oacknr = LastACK Then

                            If Oacknr < Blocks Then
                                ' The Oacknr < Blocks check keeps the index inside b_ACKresend, which
                                ' runs from 0 to Blocks.
                                If Not b_ACKresend(CInt(Oacknr)) Then
                                    b_ACKresend(CInt(Oacknr)) = True
                                Else
                                    Debug.Print("Don't Send Block " & Str(z) & " again because was already sent")
                                    Exit Do
                                End If
                            End If
                            ' counter counts the resends of the current block. The sixth repeated
                            ' acknowledgement abandons the whole upload.
                            counter += 1
                            If counter > 5 Then
                                GoTo klaar
                            End If

                            Debug.Print("Send Block Again " & Str(z) & " size: " & Str(z * blocksize) & "/" & Str(filesize) & " - Sourceport: " & Str(SrcP))
                            ' Cleared, so that only a new acknowledgement ends the wait after
                            ' the resend.
                            Oacknr = 0
                            GoTo allebytessendagain

                        End If

                    Loop

                    ' The block just acknowledged becomes LastACK, so a repeat of its number while
                    ' the next block is pending counts as a loss of that next block.
                    LastACK = z


                    ' The resend count starts again for every block.
                    counter = 0
                    ' Oacknr is cleared before the next block is sent. Otherwise it would still
                    ' equal LastACK, and the wait loop would resend the next block at once,
                    ' before the box had a chance to reply.
                    Oacknr = 0

                Next z



                ' After the loop, z is Blocks + 1. If the last block was full size, a header-only
                ' packet with that number follows, so the box sees a short block at the end. For
                ' example, 1024 bytes in 512-byte blocks send two full blocks and then an empty
                ' block 3.
                If buffer.Length = blocksize + 4 Then
                    HexS = Hex(z).PadLeft(4, "0")
                    bericht(0) = 0
                    bericht(1) = 3
                    bericht(2) = Int("&h" & Mid(HexS, 1, 2))
                    bericht(3) = Int("&h" & Mid(HexS, 3, 2))
                    tftpListener.SendTo(bericht, 0, bericht.Length, SocketFlags.None, endpntr)
                    Debug.Print("Send ACK " & Str(z) & " - " & HexS)
                    Debug.Print("Using Port: " & Str(SrcP))
                Else
                    ' A short last block already ends the transfer, so nothing more is sent here.
                    HexS = Hex(z - 1).PadLeft(4, "0")
                    Debug.Print("Send ACK " & Str(z - 1) & " - " & HexS)
                    Debug.Print("Using Port: " & Str(SrcP))
                End If

' klaar is reached after a normal end, a timeout, a cleared b_send or too many resends. Each of
' these paths leaves b_send False.
klaar:
                If B_Timeout Then Debug.Print("Time-out !!!")
                b_send = False
                Thread.Sleep(200)
            End If
            Debug.Print("Close listenTrace1")
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Sends U-Boot set commands over the serial line, one at a time, waiting for Prompt after
    ''' each. The commands come either from the custom bootargs text or from one of two fixed
    ''' boot-menu layouts chosen by ChkSata.
    ''' </summary>
    Private Sub CmdBootdesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBootdesc.Click
        Dim n As Integer
        Dim k As Integer
        Dim setdesc() As String
        Dim envname As String
        Dim defaultBoot As String
        Dim ipaddr As String, serverip As String, gatewayip As String, ethaddr As String, netmask As String

        ' While the commands go out, the button and the group boxes are disabled and
        ' b_start_transfer is set. Both the normal path and the GoTo on an empty custom file
        ' restore them at Herstel.
        CmdBootdesc.Enabled = False

        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        GroupBox5.Enabled = False
        GroupBox6.Enabled = False
        GroupBox7.Enabled = False
        GroupBox8.Enabled = False
        GroupBox10.Enabled = False
        GroupBox14.Enabled = False
        GroupBox17.Enabled = False

        b_start_transfer = True

        ' The fixed layouts fill indices 1 to 41. Index 0 is never sent in that path.
        ReDim setdesc(50)

        ipaddr = IP_adres(Trim$(TxtIp.Text))
        serverip = IP_adres(Trim$(TxtServerip.Text))
        gatewayip = IP_adres(Trim$(TxtGateway.Text))
        ethaddr = IP_adres(Trim$(TxtMac.Text))
        netmask = IP_adres(Trim$(TxtSubmask.Text))

        ' set default-boot field on toawait prompt for default start
        defaultBoot = "0"
        ' The selected radio button picks the boot-menu slot: RadioButton2 picks 9, RadioButton3
        ' to RadioButton10 pick 1 to 8, and none of them leaves 0. For example, RadioButton4 sends
        ' "set default 2".
        If RadioButton2.Checked = True Then
            defaultBoot = "9"
        ElseIf RadioButton3.Checked = True Then
            defaultBoot = "1"
        ElseIf RadioButton4.Checked = True Then
            defaultBoot = "2"
        ElseIf RadioButton5.Checked = True Then
            defaultBoot = "3"
        ElseIf RadioButton6.Checked = True Then
            defaultBoot = "4"
        ElseIf RadioButton7.Checked = True Then
            defaultBoot = "5"
        ElseIf RadioButton8.Checked = True Then
            defaultBoot = "6"
        ElseIf RadioButton9.Checked = True Then
            defaultBoot = "7"
        ElseIf RadioButton10.Checked = True Then
            defaultBoot = "8"
        End If

        If ChkCustom.Checked = True Then


            Dim Cbootargs() As String

            Load_Custom_bootargs()

            ' An empty custom text shows an error and skips straight to Herstel, so nothing is
            ' written to the box.
            If CustomBootargs.Length < 1 Then
                MsgBox("Custom bootargs file is empty !!!" & vbNewLine & "Set Bootargs aborted", MsgBoxStyle.Critical, Text)

                GoTo Herstel
            End If

            ' Each element of Cbootargs is one line of the custom text, and k is the last index.
            Cbootargs = CustomBootargs.Split(ControlChars.CrLf)
            k = Cbootargs.Count - 1
            ReDim setdesc(k)
            For n = 0 To k

                Dim inx As Integer
                ' For example, the line "bootcmd_0 = run x" becomes "set bootcmd_0 'run x'", with
                ' both sides trimmed and the value quoted.
                inx = InStr(Cbootargs(n), "=")
                If inx > 0 Then
                    envname = Trim(Mid$(Cbootargs(n), 1, inx - 1))
                    ' Remove crap
                    envname = envname.Replace(vbLf, "")

                    setdesc(n) = "set " & envname & " " & "'" & Trim(Mid$(Cbootargs(n), inx + 1)) & "'"
                Else
                    ' A line without "=" becomes empty and is not sent.
                    setdesc(n) = ""
                End If

            Next

            For n = 0 To k
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                TxtSerial.Text = ""

                ' For VB strings, "" and Nothing compare equal, so this test only lets non-empty
                ' commands through.
                If setdesc(n) <> "" Or setdesc(n) <> Nothing Then

                    TxtStatus1.AppendText(setdesc(n) + ControlChars.NewLine)
                    TxtStatus1.SelectionStart = TxtStatus1.TextLength
                    TxtStatus1.Focus()
                    TxtStatus1.Refresh()
                    Serial_Write(setdesc(n) + vbLf)

                    ' The loop ends only when Prompt returns True. DoEvents keeps the form
                    ' responsive meanwhile.
                    Do Until Prompt() = True
                        Application.DoEvents()
                    Loop
                    Thread.Sleep(200)
                End If

            Next

            ' The custom commands only become permanent after this saveenv, which is sent once,
            ' after all lines.
            Serial_Write("saveenv" + vbLf)

            Do Until Prompt() = True
                Application.DoEvents()
            Loop
        Else
            ' In the fixed layout, index n is always sent as the nth command. The $ and ${}
            ' references are left as text for the box to expand when it boots.
            setdesc(1) = "set ipaddr " & ipaddr
            setdesc(2) = "set serverip " & serverip
            setdesc(3) = "set gatewayip " & gatewayip
            ' Without a Mac-adress setdesc(4) stays empty, and the loop below skips it, so the box
            ' keeps its own ethaddr.
            If ethaddr <> "" Then setdesc(4) = "set ethaddr " & ethaddr
            setdesc(5) = "set netmask " & netmask
            setdesc(6) = "set hwnfconf 'set nwhwnet device:eth0,hwaddr:$ethaddr'"
            setdesc(7) = "set ipconf 'set netcfg $ipaddr:$serverip:$gatewayip:$netmask'"
            setdesc(8) = "set bootcmd 'bootmenu $menutimeout $default'"
            '--- memflash0 (EBI)---
            setdesc(9) = "set bootdesc_0 '---flash---'"
            setdesc(10) = "set bootcmd_0 'run hwnfconf;run ipconf; run bootargs_0;bootm a0300000'"
            setdesc(11) = "set bootargs_0 'setenv bootargs console=ttyAS1,115200 root=/dev/mtdblock3 rootfstype=squashfs ip=$netcfg nwhwconf=$nwhwnet bigphysarea=4060 stmmaceth=msglvl:0,watchdog:4000,rxsize:16 loglevel=0'"
            ' Without SATA, slots 1 to 4 boot from USB partitions sda1 to sda4 and slots 5 to 8
            ' are cleared. With SATA, slots 1 to 4 are cleared and slots 5 to 8 use sdb1 to sdb4.
            ' Slots 0 and 9 are the same in both layouts.
            If Not ChkSata.Checked Then
                setdesc(12) = "set bootdesc_1 '---USB1---'"
                setdesc(13) = "set bootcmd_1 'usb reset; sleep 3; ext2load usb 0:1 a5000000 /boot/uImage; run bootargs_1; bootm a5000000'"
                setdesc(14) = "set bootargs_1 'set bootargs console=ttyAS1,115200 root=/dev/sda1 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=5 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'"
                setdesc(15) = "set bootdesc_2 '---USB2---'"
                setdesc(16) = "set bootcmd_2 'usb reset; sleep 3; ext2load usb 0:2 a5000000 /boot/uImage; run bootargs_2; bootm a5000000'"
                setdesc(17) = "set bootargs_2 'set bootargs console=ttyAS1,115200 root=/dev/sda2 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=5 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'"
                setdesc(18) = "set bootdesc_3 '---USB3---'"
                setdesc(19) = "set bootcmd_3 'usb reset; sleep 3; ext2load usb 0:3 a5000000 /boot/uImage; run bootargs_3; bootm a5000000'"
                setdesc(20) = "set bootargs_3 'set bootargs console=ttyAS1,115200 root=/dev/sda3 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=5 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'"
                setdesc(21) = "set bootdesc_4 '---USB4---'"
                setdesc(22) = "set bootcmd_4 'usb reset; sleep 3; ext2load usb 0:4 a5000000 /boot/uImage; run bootargs_4; bootm a5000000'"
                setdesc(23) = "set bootargs_4 'set bootargs console=ttyAS1,115200 root=/dev/sda4 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=5 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'"
                setdesc(24) = "set bootdesc_9 '---e2-flash---'"
                setdesc(25) = "set bootcmd_9 'run bootargs_9;bootm a0040000'"
                setdesc(26) = "set bootargs_9 'set bootargs console=ttyAS1,115200 root=/dev/mtdblock2 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=0 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'"
                ' In U-Boot, set with a name and no value deletes that variable, which clears the
                ' unused slots.
                setdesc(27) = "set bootdesc_5"
                setdesc(28) = "set bootcmd_5"
                setdesc(29) = "set bootargs_5"
                setdesc(30) = "set bootdesc_6"
                setdesc(31) = "set bootcmd_6"
                setdesc(32) = "set bootargs_6"
                setdesc(33) = "set bootdesc_7"
                setdesc(34) = "set bootcmd_7"
                setdesc(35) = "set bootargs_7"
                setdesc(36) = "set bootdesc_8"
                setdesc(37) = "set bootcmd_8"
                setdesc(38) = "set bootargs_8"
                ' TxtMenuTimeout is sent exactly as typed.
                setdesc(39) = "set default " & defaultBoot
                setdesc(40) = "set menutimeout " & TxtMenuTimeout.Text
                setdesc(41) = "saveenv"
            Else
                setdesc(12) = "set bootdesc_1"
                setdesc(13) = "set bootcmd_1"
                setdesc(14) = "set bootargs_1"
                setdesc(15) = "set bootdesc_2"
                setdesc(16) = "set bootcmd_2"
                setdesc(17) = "set bootargs_2"
                setdesc(18) = "set bootdesc_3"
                setdesc(19) = "set bootcmd_3"
                setdesc(20) = "set bootargs_3"
                setdesc(21) = "set bootdesc_4"
                setdesc(22) = "set bootcmd_4"
                setdesc(23) = "set bootargs_4"
                '---SATA usb1---
                setdesc(24) = "set bootdesc_5 '-S-USB1---'" ' '-S-USB' means it will be started on sata disk
                setdesc(25) = "set bootcmd_5 'usb reset; sleep 3; ext2load usb 0:1 a5000000 /boot/uImage; run bootargs_5; bootm a5000000'"
                setdesc(26) = "set bootargs_5 'set bootargs console=ttyAS1,115200 root=/dev/sdb1 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=5 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'"
                '---SATA usb2---
                setdesc(27) = "set bootdesc_6 '-S-USB2---'"
                setdesc(28) = "set bootcmd_6 'usb reset; sleep 3; ext2load usb 0:2 a5000000 /boot/uImage; run bootargs_6; bootm a5000000'"
                setdesc(29) = "set bootargs_6 'set bootargs console=ttyAS1,115200 root=/dev/sdb2 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=5 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'"
                '---SATA usb3---
                setdesc(30) = "set bootdesc_7 '-S-USB3---'"
                setdesc(31) = "set bootcmd_7 'usb reset; sleep 3; ext2load usb 0:3 a5000000 /boot/uImage; run bootargs_7; bootm a5000000'"
                setdesc(32) = "set bootargs_7 'set bootargs console=ttyAS1,115200 root=/dev/sdb3 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=5 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'"
                '---SATA usb4---
                setdesc(33) = "set bootdesc_8 '-S-USB4---'"
                setdesc(34) = "set bootcmd_8 'usb reset; sleep 3; ext2load usb 0:4 a5000000 /boot/uImage; run bootargs_8; bootm a5000000'"
                setdesc(35) = "set bootargs_8 'set bootargs console=ttyAS1,115200 root=/dev/sdb4 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=5 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'"
                setdesc(36) = "set bootdesc_9 '---e2-flash---'"
                setdesc(37) = "set bootcmd_9 'run bootargs_9;bootm a0040000'"
                setdesc(38) = "set bootargs_9 'set bootargs console=ttyAS1,115200 root=/dev/mtdblock2 rw mem=128m ip=${ipaddr}:${serverip}:${gatewayip}:${netmask}:at7000:eth0:off coprocessor_mem=4m@0x10000000,4m@0x10400000 rootdelay=0 nwhwconf=device:eth0,hwaddr:${ethaddr} init=/bin/devinit'"
                setdesc(39) = "set default " & defaultBoot
                setdesc(40) = "set menutimeout " & TxtMenuTimeout.Text
                setdesc(41) = "saveenv"
            End If
            ' Both layouts end with saveenv at index 41.
            If ChkSata.Checked Then
                k = 41
            Else
                k = 41

            End If

            For n = 1 To k
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                TxtSerial.Text = ""

                ' Not binds more loosely than =, so every index except 4 is sent, and index 4 is
                ' sent only when it holds a command.
                If Not n = 4 Or setdesc(n) <> "" Or setdesc(n) <> Nothing Then

                    TxtStatus1.AppendText(setdesc(n) + ControlChars.NewLine)
                    TxtStatus1.SelectionStart = TxtStatus1.TextLength
                    TxtStatus1.Focus()
                    TxtStatus1.Refresh()

                    Serial_Write(setdesc(n) + vbLf)

                    Do Until Prompt() = True
                        Application.DoEvents()
                    Loop
                    Thread.Sleep(200)
                End If

            Next
        End If

        ' Reached only after every command was sent. The early abort skips it.
        TxtStatus1.AppendText(ControlChars.NewLine + "Done setting default bootdesc_x")
        TxtStatus1.SelectionStart = TxtStatus1.TextLength
        TxtStatus1.Focus()

        MsgBox("Done setting default bootdesc_x for Maxi U-boot" + vbNewLine + "Press the 'boot' button or power off - power on your AT7000", MsgBoxStyle.Information, Text)

' Shared exit for both the finished and the aborted run.
Herstel:
        CmdBootdesc.Enabled = True

        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        GroupBox7.Enabled = True
        GroupBox8.Enabled = True
        GroupBox10.Enabled = True
        GroupBox14.Enabled = True
        GroupBox17.Enabled = True

        ' Cleared last, after the controls are enabled again.
        b_start_transfer = False

    End Sub

End Class
