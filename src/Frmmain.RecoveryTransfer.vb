' Sends a firmware image to a network peer as TFTP-style data packets over the shared tftpListener
' socket, one block at a time with resends, in two upload paths. Bevestig builds a recovery image
' in memory from bootargs_Chk, a 0xFF-filled gap and the bytes of file, while Bevestig_AT7000
' sends the fileUrecAT7000 file unchanged. Both choose the block size from L_Blksize and Chk512
' and may first send an option acknowledgement. They then send each block to the TxtIp address and
' SrcP port and wait, yielding to the UI through DoEvents, until Oacknr reaches that block's
' number. Both read and reset the same Oacknr, b_send, B_Timeout, filesize and CRC32 fields, and
' when called off the UI thread they hand off to a delegate on their progress label's thread
' instead of uploading.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading
Partial Public Class Frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Socket that every packet of both uploads is sent from; neither method opens or closes it.
    ''' </summary>
    Dim tftpListener As Socket

    ''' <summary>
    ''' Byte count being sent: the file length plus 128 KiB in Bevestig, the plain file length in
    ''' Bevestig_AT7000.
    ''' </summary>
    Dim filesize As Long
    Dim file As String
    Dim fileUrecAT7000 As String
    ''' <summary>
    ''' Destination port for every packet, paired with the address typed in TxtIp.
    ''' </summary>
    Dim SrcP As Integer
    ''' <summary>
    ''' Block size used when nonzero, replacing the 512-byte default; a value of three or four
    ''' decimal digits is echoed back in the option acknowledgement.
    ''' </summary>
    Dim L_Blksize As Long
    ''' <summary>
    ''' Block number the wait loops compare with the block just sent; the loops set it to 0 after
    ''' each block and before each resend.
    ''' </summary>
    Dim Oacknr As Long
    ''' <summary>
    ''' Must stay True for a wait loop to keep waiting; both uploads set it False when they end.
    ''' </summary>
    Dim b_send As Boolean
    ''' <summary>
    ''' Whole-number progress for Bevestig, from block_nr / len_total * 100 rounded on assignment,
    ''' e.g. block 129 of 257 gives 50.
    ''' </summary>
    Dim percent As Integer
    ''' <summary>
    ''' Same progress figure for Bevestig_AT7000, shown on Label20.
    ''' </summary>
    Dim percent4 As Integer
    ''' <summary>
    ''' Set when a single send waits past the limit (10 s in Bevestig, 65 s in Bevestig_AT7000);
    ''' cleared again on every send, including resends.
    ''' </summary>
    Dim B_Timeout As Boolean
    ''' <summary>
    ''' Copied to the start of the recovery image; anything it holds beyond 64 KiB is overwritten by
    ''' the 0xFF fill.
    ''' </summary>
    Dim bootargs_Chk() As Byte
    ''' <summary>
    ''' Bevestig's copy of the file bytes, placed at offset 128 KiB of the sent data.
    ''' </summary>
    Dim image() As Byte
    ''' <summary>
    ''' Checksum text from GetCRC32_bootarg over the data most recently prepared for sending.
    ''' </summary>
    Dim CRC32 As String

    Friend WithEvents Chk512 As CheckBox

    ''' <summary>
    ''' Create_bootarg_sector runs first on every call, including a call that only hands off to
    ''' Trace.
    ''' </summary>
    Private Sub Bevestig()
        Create_bootarg_sector()
        ' From another thread only Trace is invoked on Label6's thread with percent; the upload
        ' runs only on the UI thread, since it writes Label6 and TxtStatus directly.
        If Label6.InvokeRequired Then
            Dim d As New DelegateTrace(AddressOf Trace)
            Label6.Invoke(d, New Object() {(percent)})
        Else
            Dim outrecv(3) As Byte
            Dim block_nr As Integer = 1
            Dim Longblksize As Long
            Dim Defblksize As Integer
            Dim recvpoort As Integer
            Dim len_total As Long = 1
            Dim retries As Integer
            Dim outrecvack(0 To 3) As Byte
            Dim blknrstr As String
            Dim recvdata(0 To 3) As Byte
            Dim recvdataack(0 To 3) As Byte
            Dim tries As Integer = 0
            Dim ip As String
            Dim recvendpoint As IPEndPoint
            Dim inbuf() As Byte
            ip = Trim(TxtIp.Text)
            Defblksize = 512
            Longblksize = &H400 '1024 bytes
            retries = 0
            retries = 10
            recvpoort = 0
            tries = 0
            ' IPAddress.Parse throws if the trimmed TxtIp text is not an address.
            recvendpoint = New IPEndPoint(IPAddress.Parse(ip), SrcP)
            Debug.Print("Sourceport: " & Str(SrcP))
            ' A nonzero L_Blksize replaces 512, e.g. 1024 gives 1028-byte packets: 4 header bytes
            ' plus 1024 bytes of data.
            If (Defblksize <> L_Blksize) And (L_Blksize <> 0) Then
                Defblksize = L_Blksize
            End If
            ' Packet buffer: a 4-byte header (opcode, then block number) followed by one block of
            ' data.
            ReDim inbuf(Defblksize - 1 + 4)
            ReDim recvdata(0 To Defblksize - 1)
            Dim Blkrecv(3) As Byte
            Thread.Sleep(200)
            ' With Chk512 unchecked the peer's size is used and confirmed; with it checked, 512 is
            ' forced whatever L_Blksize holds.
            If Not Chk512.Checked Then
                If L_Blksize <> 0 Then
                    Dim longBlksizestr As String
                    longBlksizestr = Trim(Str(L_Blksize))
                    Dim longblksizereqBytes(0 To 1) As Byte
                    If Len(longBlksizestr) = 4 Then
                        ' Opcode 6 as two bytes, fixed bytes and a zero, then each ASCII digit of
                        ' L_Blksize and a closing zero; 1024 contributes its four digits.
                        longblksizereqBytes = {0, &H6, &H62, &H6C, &H6B, &H73, &H69, &H7A, &H65, 0, Asc(Mid(longBlksizestr, 1, 1)), Asc(Mid(longBlksizestr, 2, 1)), Asc(Mid(longBlksizestr, 3, 1)), Asc(Mid(longBlksizestr, 4, 1)), 0}
                    ElseIf Len(longBlksizestr) = 3 Then
                        longblksizereqBytes = {0, &H6, &H62, &H6C, &H6B, &H73, &H69, &H7A, &H65, 0, Asc(Mid(longBlksizestr, 1, 1)), Asc(Mid(longBlksizestr, 2, 1)), Asc(Mid(longBlksizestr, 3, 1)), 0}
                    End If
                    ' Sent before any data, and only when L_Blksize is nonzero.
                    tftpListener.SendTo(longblksizereqBytes, 0, longblksizereqBytes.Length, SocketFlags.None, recvendpoint)
                End If
            Else
                Defblksize = &H200
                ReDim inbuf(Defblksize - 1 + 4)
            End If
            ' The sent data is 128 KiB longer than the file, holding the boot argument area ahead
            ' of the file bytes.
            filesize = (New FileInfo(file).Length + 128 * 1024)
            Debug.Print("Filesize: " & Str(filesize))
            ' Data that fits in one packet goes out once as block 1 holding the raw file, with no
            ' wait for an acknowledgement.
            If filesize < Defblksize + 1 Then
                Dim B2Stream As New System.IO.FileStream(file, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim B2Reader As New System.IO.BinaryReader(B2Stream)
                inbuf = B2Reader.ReadBytes(CInt(B2Stream.Length))
                B2Reader.Close()
                B2Stream.Dispose()
                Blkrecv = New Byte(inbuf.Length + 3) {}
                Blkrecv(0) = 0
                Blkrecv(1) = 3
                Blkrecv(2) = 0
                Blkrecv(3) = block_nr
                For i As Integer = 0 To inbuf.Length - 1
                    Blkrecv(i + 4) = inbuf(i)
                Next i
                tftpListener.SendTo(Blkrecv, 0, Blkrecv.Length, SocketFlags.None, recvendpoint)
            Else
                ' Block count rounded up: assigning the Double quotient to a Long rounds it, and a
                ' result below the exact quotient gets one more. E.g. 131172 / 512 = 256.2 is
                ' stored as 256, then raised to 257; 132072 / 512 = 257.95 already rounds to 258.
                len_total = filesize / Defblksize
                If len_total < filesize / Defblksize Then
                    len_total = len_total + 1
                End If
                percent = 0
                Dim fs2 As New System.IO.FileStream(file, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim r As New System.IO.BinaryReader(fs2)
                image = r.ReadBytes(CInt(fs2.Length))
                r.Close()
                fs2.Dispose()
                Dim rec_totdata(filesize - 1) As Byte
                ' Sizes image to exactly the file length, so it fills the buffer from 128 KiB to
                ' the end.
                ReDim Preserve image(filesize - (128 * 1024) - 1)
                ' Resulting layout: bootargs_Chk from offset 0, zeros up to 64 KiB, 0xFF from 64
                ' KiB to 128 KiB, then the file bytes.
                System.Buffer.BlockCopy(bootargs_Chk, 0, rec_totdata, 0, bootargs_Chk.Length)
                System.Buffer.BlockCopy(image, 0, rec_totdata, 128 * 1024, image.Length)
                For pos As Integer = 64 * 1024 To (128 * 1024) - 1
                    rec_totdata(pos) = &HFF
                Next
                ' Indexed by acknowledgement number; records which previous-block acknowledgements
                ' have already caused one resend.
                Dim ackback(0 To len_total) As Boolean
                ' Number of the last block the loop finished; an acknowledgement still carrying it
                ' means the current block has to be sent again.
                Dim CurrentAck As Long = 1

                ' The checksum covers the whole assembled buffer, boot argument area included, not
                ' just the file.
                CRC32 = GetCRC32_bootarg(rec_totdata)
                Debug.Print("Memory CRC32: " & CRC32)
                TxtStatus.AppendText("CRC check " & CRC32 & n)
                TxtStatus.AppendText("Uploading image...")
                For block_nr = 1 To len_total
                    percent = (block_nr / len_total) * 100
                    Label6.Text = Str(percent) & " % - " & Str(block_nr) & "/" & Str(len_total) & " - Sourceport: " & Str(SrcP)
                    ' The last block carries only what remains, e.g. 131172 - 256 * 512 = 100
                    ' bytes, so inbuf shrinks to 104; a packet shorter than the block size marks
                    ' the end of a TFTP transfer.
                    If block_nr = len_total Then
                        Dim lastbytes As Integer
                        lastbytes = rec_totdata.Length - ((block_nr - 1) * Defblksize)
                        ReDim inbuf(lastbytes - 1 + 4)
                        System.Buffer.BlockCopy(rec_totdata, (block_nr - 1) * Defblksize, inbuf, 4, lastbytes)
                        Debug.Print("Lastbytes: " & Str(lastbytes))
                    Else
                        ' Earlier blocks reuse inbuf at full size, and only bytes 4 onward are
                        ' overwritten.
                        System.Buffer.BlockCopy(rec_totdata, (block_nr - 1) * Defblksize, inbuf, 4, Defblksize)
                    End If

                    ' The block number goes out as two big-endian bytes via four hex digits, e.g.
                    ' 300 gives "012C", so bytes 2 and 3 become 0x01 and 0x2C.
                    blknrstr = Hex(block_nr).PadLeft(4, "0")
                    inbuf(0) = 0
                    inbuf(1) = 3
                    inbuf(2) = Int("&h" & Mid(blknrstr, 1, 2))
                    inbuf(3) = Int("&h" & Mid(blknrstr, 3, 2))
' Every resend jumps back here, which restarts the timer and clears B_Timeout, so the 10 s limit
' applies to each send and not to the whole block.
send_ack:           tftpListener.SendTo(inbuf, 0, inbuf.Length, SocketFlags.None, recvendpoint)
                    Dim starttimer As Date = Now
                    'Block send check
                    B_Timeout = False
                    ' Oacknr and b_send are only read and reset in this method, so this wait
                    ' depends on them changing elsewhere, and DoEvents gives that a chance to run.
                    ' The timeout, b_send going False or more than five resends stop the upload at
                    ' send_end; a second repeat of one acknowledgement moves on to the next block.
                    Do Until (Oacknr = block_nr)
                        Application.DoEvents()
                        Dim nowtime As Date = Now
                        Dim timeout As TimeSpan = nowtime.Subtract(starttimer)
                        Dim totalSeconds As Double = timeout.TotalSeconds
                        If totalSeconds > 10.0 Then
                            B_Timeout = True
                        End If
                        If b_send = False Or B_Timeout Then GoTo send_end

                        ' For block 1, CurrentAck equals block_nr, so the Do Until ends the wait
                        ' before this check. From block 2 on, a repeated acknowledgement of the
                        ' previous block is what triggers a resend here.
                        If Oacknr = CurrentAck Then
                            If Oacknr < len_total Then
                                If ackback(CInt(Oacknr)) = False Then
                                    ackback(CInt(Oacknr)) = True
                                Else
                                    Debug.Print("Don't Send Block " & Str(block_nr) & " again because was already sent")
                                    Exit Do
                                End If
                            End If
                            ' tries counts resends of the current block and is reset once that
                            ' block is acknowledged, so more than five resends of one block abort
                            ' the upload.
                            tries += 1
                            If tries > 5 Then
                                GoTo send_end
                            End If
                            Debug.Print("Send Block Again " & Str(block_nr) & " size: " & Str(block_nr * Defblksize) & "/" & Str(filesize) & " - Sourceport: " & Str(SrcP))
                            ' Cleared, so that only a new acknowledgement ends the wait after
                            ' the resend.
                            Oacknr = 0
                            GoTo send_ack
                        End If
                    Loop
                    ' The block just acknowledged becomes the number whose repeated
                    ' acknowledgement triggers resends of the next block.
                    CurrentAck = block_nr
                    tries = 0
                    Oacknr = 0
                Next
                'ack last block
                If inbuf.Length = Defblksize + 4 Then
                    'ack last block
                    blknrstr = Hex(block_nr).PadLeft(4, "0")
                    ' Reached only when the For loop completed, which leaves block_nr at len_total
                    ' + 1. A full-size last block cannot mark the end, so an empty data packet
                    ' with that number closes the transfer.
                    outrecv(0) = 0
                    outrecv(1) = 3
                    outrecv(2) = Int("&h" & Mid(blknrstr, 1, 2))
                    outrecv(3) = Int("&h" & Mid(blknrstr, 3, 2))
                    tftpListener.SendTo(outrecv, 0, outrecv.Length, SocketFlags.None, recvendpoint)
                    Debug.Print("Send ACK " & Str(block_nr) & " - " & blknrstr)
                    Debug.Print("Using Port: " & Str(SrcP))
                Else
                    blknrstr = Hex(block_nr - 1).PadLeft(4, "0")
                    outrecv(0) = 0
                    outrecv(1) = 3
                    outrecv(2) = Int("&h" & Mid(blknrstr, 1, 2))
                    outrecv(3) = Int("&h" & Mid(blknrstr, 3, 2))
                    Debug.Print("Send ACK " & Str(block_nr - 1) & " - " & blknrstr)
                    Debug.Print("Using Port: " & Str(SrcP))
                End If
' The normal end and all three abort paths from the wait loop meet here, and b_send is cleared on
' each of them.
send_end:
                If B_Timeout Then Debug.Print("Time-out !!!")
                b_send = False
                Thread.Sleep(200)
            End If
            Debug.Print("Close listenTrace1")
        End If
    End Sub
    ''' <summary>
    ''' Sends fileUrecAT7000 unchanged with the same block and resend scheme as Bevestig, but
    ''' reports on Label20 and percent4, waits up to 65 s per send and adds no boot argument area.
    ''' </summary>
    Private Sub Bevestig_AT7000()
        ' From another thread only Trace_AT7000 is invoked on Label20's thread with percent4; the
        ' upload runs only on the UI thread.
        If Label20.InvokeRequired Then
            Dim d As New DelegateTrace5(AddressOf Trace_AT7000)
            Label20.Invoke(d, New Object() {(percent4)})
        Else
            Dim outrecvAT7000() As Byte
            Dim recvdataAT7000(0 To 3)() As Byte
            Dim recvdataackAT7000(0 To 3) As Byte
            Dim tries As Integer
            Dim ip As String
            Dim recvendpointAT7000 As IPEndPoint
            Dim AT7000imagebytes(-1) As Byte
            Dim block_nr_AT7000 As Integer = 1
            Dim srecvstm As FileStream
            Dim recvbr As BinaryReader
            Dim LongblksizeAT7000 As Long
            Dim DefblksizeAT7000 As Integer
            Dim retriesAT7000 As Integer
            Dim len_AT7000 As Long = 1
            Dim inbufAT7000(-1) As Byte
            Dim outbufAT7000(-1) As Byte
            Dim blknrstrAT7000 As String
            Dim blkrecvAT7000(3) As Byte
            Dim L_blksizeB(3) As Byte
            DefblksizeAT7000 = &H200
            LongblksizeAT7000 = &H400 '1024 bytes
            retriesAT7000 = 0
            retriesAT7000 = 10
            tries = 0
            ip = Trim(TxtIp.Text)
            recvendpointAT7000 = New IPEndPoint(IPAddress.Parse(ip), SrcP)
            Debug.Print("Sourceport: " & Str(SrcP))
            ' Same block-size choice as Bevestig: a nonzero L_Blksize replaces 512.
            If (DefblksizeAT7000 <> L_Blksize) And (L_Blksize <> 0) Then
                DefblksizeAT7000 = L_Blksize
            End If
            ReDim inbufAT7000(DefblksizeAT7000 - 1 + 4)
            ReDim outbufAT7000(DefblksizeAT7000 - 1)
            ReDim blkrecvAT7000(3)
            ' The whole file is read into outbufAT7000, and those bytes are what gets sent,
            ' replacing the array sized just above.
            srecvstm = New System.IO.FileStream(fileUrecAT7000, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            recvbr = New System.IO.BinaryReader(srecvstm)
            outbufAT7000 = recvbr.ReadBytes(CInt(srecvstm.Length))
            recvbr.Close()
            srecvstm.Dispose()
            Thread.Sleep(200)
            Application.DoEvents()
            ' Same option acknowledgement as Bevestig, sent only when Chk512 is unchecked and
            ' L_Blksize is nonzero.
            If Chk512.Checked = False Then
                If L_Blksize <> 0 Then
                    Dim longBlksizestrAT7000 As String
                    longBlksizestrAT7000 = Trim(Str(L_Blksize))
                    Dim longblksizereqBytesAT7000(0 To 1) As Byte
                    If Len(longBlksizestrAT7000) = 4 Then
                        longblksizereqBytesAT7000 = {0, &H6, &H62, &H6C, &H6B, &H73, &H69, &H7A, &H65, 0, Asc(Mid(longBlksizestrAT7000, 1, 1)), Asc(Mid(longBlksizestrAT7000, 2, 1)), Asc(Mid(longBlksizestrAT7000, 3, 1)), Asc(Mid(longBlksizestrAT7000, 4, 1)), 0}
                    ElseIf Len(longBlksizestrAT7000) = 3 Then
                        longblksizereqBytesAT7000 = {0, &H6, &H62, &H6C, &H6B, &H73, &H69, &H7A, &H65, 0, Asc(Mid(longBlksizestrAT7000, 1, 1)), Asc(Mid(longBlksizestrAT7000, 2, 1)), Asc(Mid(longBlksizestrAT7000, 3, 1)), 0}
                    End If
                    tftpListener.SendTo(longblksizereqBytesAT7000, 0, longblksizereqBytesAT7000.Length, SocketFlags.None, recvendpointAT7000)
                End If
            Else
                DefblksizeAT7000 = &H200
                ReDim inbufAT7000(DefblksizeAT7000 - 1 + 4)
            End If
            filesize = New FileInfo(fileUrecAT7000).Length
            Debug.Print("Filesize: " & Str(filesize) & " - crc32: " & GetCRC32(fileUrecAT7000))
            ' Only a file strictly smaller than one block goes as a single packet. A file of
            ' exactly one block takes the loop with len_AT7000 = 1, then gets the empty closing
            ' packet.
            If filesize < DefblksizeAT7000 Then
                Dim B2Stream As New System.IO.FileStream(fileUrecAT7000, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim B2Reader As New System.IO.BinaryReader(B2Stream)
                inbufAT7000 = B2Reader.ReadBytes(CInt(B2Stream.Length))
                B2Reader.Close()
                B2Stream.Dispose()
                blkrecvAT7000 = New Byte(inbufAT7000.Length + 3) {}
                blkrecvAT7000(0) = 0
                blkrecvAT7000(1) = 3
                blkrecvAT7000(2) = 0
                blkrecvAT7000(3) = block_nr_AT7000
                For i As Integer = 0 To inbufAT7000.Length - 1
                    blkrecvAT7000(i + 4) = inbufAT7000(i)
                Next i
                tftpListener.SendTo(blkrecvAT7000, 0, blkrecvAT7000.Length, SocketFlags.None, recvendpointAT7000)
            Else
                ' Same rounded-up block count as Bevestig, e.g. 1000 / 512 = 1.95 is already
                ' rounded to 2, so no correction is needed.
                len_AT7000 = filesize / DefblksizeAT7000
                If len_AT7000 < filesize / DefblksizeAT7000 Then
                    len_AT7000 = len_AT7000 + 1
                End If
                percent4 = 0
                Dim ackbackAT7000(0 To len_AT7000) As Boolean
                Dim CurrentAckAT7000 As Long = 1
                ' Checksum of the file bytes only, kept in CRC32; here it goes to Debug output and
                ' not to TxtStatus.
                CRC32 = GetCRC32_bootarg(outbufAT7000)
                Debug.Print("Memory CRC32: " & CRC32)
                For block_nr_AT7000 = 1 To len_AT7000
                    percent4 = (block_nr_AT7000 / len_AT7000) * 100
                    Label20.Text = Str(percent4) & " % - " & Str(block_nr_AT7000) & "/" & Str(len_AT7000) & " - Sourceport: " & Str(SrcP)
                    If block_nr_AT7000 = len_AT7000 Then
                        Dim lastbytesAT7000 As Integer
                        ' E.g. a 1000-byte file with 512-byte blocks: block 2 carries 1000 - 512 =
                        ' 488 bytes in a 492-byte packet.
                        lastbytesAT7000 = outbufAT7000.Length - ((block_nr_AT7000 - 1) * DefblksizeAT7000)
                        ReDim inbufAT7000(lastbytesAT7000 - 1 + 4)
                        System.Buffer.BlockCopy(outbufAT7000, (block_nr_AT7000 - 1) * DefblksizeAT7000, inbufAT7000, 4, lastbytesAT7000)
                        Debug.Print("Lastbytes: " & Str(lastbytesAT7000))
                    Else
                        System.Buffer.BlockCopy(outbufAT7000, (block_nr_AT7000 - 1) * DefblksizeAT7000, inbufAT7000, 4, DefblksizeAT7000)
                    End If
                    ' Block number as two big-endian bytes, built the same way as in Bevestig.
                    blknrstrAT7000 = Hex(block_nr_AT7000).PadLeft(4, "0")
                    inbufAT7000(0) = 0
                    inbufAT7000(1) = 3
                    inbufAT7000(2) = Int("&h" & Mid(blknrstrAT7000, 1, 2))
                    inbufAT7000(3) = Int("&h" & Mid(blknrstrAT7000, 3, 2))
' Resends jump back here, restarting the 65 s limit and clearing B_Timeout.
send_ackAT7000:
                    tftpListener.SendTo(inbufAT7000, 0, inbufAT7000.Length, SocketFlags.None, recvendpointAT7000)
                    Dim starttimerAT7000 As Date = Now
                    'Block send check
                    B_Timeout = False
                    Do Until (Oacknr = block_nr_AT7000)
                        Application.DoEvents()
                        Dim nowtimeAT7000 As Date = Now
                        Dim timeoutAT7000 As TimeSpan = nowtimeAT7000.Subtract(starttimerAT7000)
                        Dim totalSecondsAT7000 As Double = timeoutAT7000.TotalSeconds
                        If totalSecondsAT7000 > 65.0 Then
                            B_Timeout = True
                        End If
                        If b_send = False Or B_Timeout Then GoTo send_endAT7000

                        ' Same repeat-acknowledgement rules as Bevestig: the first repeat of the
                        ' previous block's number resends, the second moves on, and more than five
                        ' resends abort.
                        If Oacknr = CurrentAckAT7000 Then
                            If Oacknr < len_AT7000 Then
                                If ackbackAT7000(CInt(Oacknr)) = False Then
                                    ackbackAT7000(CInt(Oacknr)) = True
                                Else
                                    Debug.Print("Don't Send Block " & Str(block_nr_AT7000) & " again because was already sent")
                                    Exit Do
                                End If
                            End If
                            tries += 1
                            If tries > 5 Then
                                GoTo send_endAT7000
                            End If
                            Debug.Print("Send Block Again " & Str(block_nr_AT7000) & " size: " & Str(block_nr_AT7000 * DefblksizeAT7000) & "/" & Str(filesize) & " - Sourceport: " & Str(SrcP))
                            Oacknr = 0
                            GoTo send_ackAT7000
                        End If
                    Loop
                    CurrentAckAT7000 = block_nr_AT7000
                    tries = 0
                    Oacknr = 0
                Next
                'AT7000
                If inbufAT7000.Length = DefblksizeAT7000 + 4 Then
                    'ack last block
                    blknrstrAT7000 = Hex(block_nr_AT7000).PadLeft(4, "0")
                    ' Empty data packet numbered len_AT7000 + 1, which closes a transfer whose
                    ' last block was full size.
                    L_blksizeB(0) = 0
                    L_blksizeB(1) = 3
                    L_blksizeB(2) = Int("&h" & Mid(blknrstrAT7000, 1, 2))
                    L_blksizeB(3) = Int("&h" & Mid(blknrstrAT7000, 3, 2))
                    tftpListener.SendTo(L_blksizeB, 0, L_blksizeB.Length, SocketFlags.None, recvendpointAT7000)
                    Debug.Print("Send ACK " & Str(block_nr_AT7000) & " - " & blknrstrAT7000)
                    Debug.Print("Using Port: " & Str(SrcP))
                Else
                    blknrstrAT7000 = Hex(block_nr_AT7000 - 1).PadLeft(4, "0")
                    Debug.Print("Send ACK " & Str(block_nr_AT7000 - 1) & " - " & blknrstrAT7000)
                    Debug.Print("Using Port: " & Str(SrcP))
                End If
' The normal end and the timeout, b_send and resend-limit aborts all arrive here, and b_send is
' cleared on every path.
send_endAT7000:
                If B_Timeout Then Debug.Print("Time-out !!!")
                b_send = False
                Thread.Sleep(200)
            End If
            Debug.Print("Close listenTrace1")
        End If
    End Sub
End Class
