' Uploads the files named by fileMini and fileMaxi to the device at the address in TxtIp as
' numbered TFTP data blocks, with one method per file sharing the same logic. Called off the UI
' thread, each method only passes its progress value to a trace delegate. On the UI thread it
' reads the whole file, may send a block-size option frame, then sends opcode-3 blocks through
' tftpListener to port SrcP and waits for each acknowledgement. The wait pumps messages with
' DoEvents and watches the shared fields Oacknr, b_send and B_Timeout; the methods themselves only
' clear Oacknr and b_send, so progress depends on those fields changing while messages are pumped.
' Both methods overwrite the shared filesize and CRC32.
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Threading

Partial Public Class Frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the file Bevestig_mini uploads. It is read whole into FileBytes, and read again into
    ''' Dataout when it is shorter than one block.
    ''' </summary>
    Dim fileMini As String
    ''' <summary>
    ''' Path of the file Bevestig_maxi uploads, read the same way.
    ''' </summary>
    Dim fileMaxi As String
    ''' <summary>
    ''' Progress of the mini upload in whole percent, 0 to 100. It is also the value handed to
    ''' Trace_mini when the call comes from another thread.
    ''' </summary>
    Dim percent1 As Integer
    ''' <summary>
    ''' Progress of the maxi upload in whole percent, also handed to Trace_maxi from another thread.
    ''' </summary>
    Dim percent2 As Integer

    ''' <summary>
    ''' Keeps the UI thread inside this method until one of these happens: every block is
    ''' acknowledged, b_send is zero, a 10-second wait runs out, or six resends of one block are
    ''' reached. On the multi-block path every one of these ends passes through SendEnd.
    ''' </summary>
    Private Sub Bevestig_mini()
        ' Off the UI thread this only marshals percent1 to Trace_mini. The transfer itself
        ' runs only on the UI thread, whose messages DoEvents pumps while waiting.
        If Me.Label15.InvokeRequired Then
            Dim MyDelegate1 As New DelegateTrace2(AddressOf Trace_mini)
            Label15.Invoke(MyDelegate1, New Object() {percent1})
        Else
            Dim ACKup(3) As Byte
            Dim TotalBlks As Integer = 1 'total blocks in firmware file
            Dim L_tftpblks As Long = 1 'number of blocks required for total firmware size
            Dim L_max_blksize As Integer = 512
            Dim timeoutperblk As Integer = 10
            Dim timeoutrep As Integer = 0
            Dim L_ip As String
            Dim ipep1 As IPEndPoint
            Dim Dataout(L_max_blksize - 1 + 4) As Byte
            Dim FileBytes(L_max_blksize - 1) As Byte
            Dim miniframe(3) As Byte
            Dim fstms As FileStream
            Dim readblk As BinaryReader
            Dim blockstring As String

            'read file
            L_ip = Trim(TxtIp.Text)
            ' IPAddress.Parse throws on text that is not an address, before any file is opened or
            ' frame sent.
            ipep1 = New IPEndPoint(IPAddress.Parse(L_ip), SrcP)
            Debug.Print("Sourceport: " & Str(SrcP))

            ' A nonzero L_Blksize replaces the 512 default and sizes the buffers below before
            ' Chk512 is looked at, which sizes them for 512 again.
            If ((L_Blksize = L_max_blksize) = False And L_Blksize <> 0) Then
                L_max_blksize = L_Blksize
            End If

            ' Dataout holds a 4-byte header plus one block, e.g. 516 bytes at 512.
            ReDim Dataout(L_max_blksize - 1 + 4)
            ReDim FileBytes(L_max_blksize - 1)
            ReDim miniframe(3)

            fstms = New FileStream(fileMini, FileMode.Open, FileAccess.Read)
            readblk = New BinaryReader(fstms)
            ' The whole file stays in memory, and blocks are cut from FileBytes by offset, so the
            ' file is not read again for each block.
            FileBytes = readblk.ReadBytes(fstms.Length)
            readblk.Close()
            fstms.Dispose()

            System.Threading.Thread.Sleep(200)

            'blksize
            Dim Bytes_blksize() As Byte
            ' With Chk512 unchecked and a nonzero L_Blksize, an option frame goes out first. It
            ' holds bytes 0,6 (the TFTP option acknowledgement opcode), fixed option-name bytes
            ' ending in zero, then the size as ASCII digits and a closing zero; 1468 gives a
            ' 15-byte frame.
            If (Chk512.Checked = False) Then
                If (L_Blksize <> 0) Then
                    Dim L_blksize_string As String
                    L_blksize_string = Trim(Str(L_Blksize))
                    ' Only 3- or 4-digit sizes get a full frame; for any other digit count this
                    ' two-byte array of zeros is what gets sent.
                    Bytes_blksize = New Byte(1) {}
                    If (Len(L_blksize_string) = 4) Then
                        Bytes_blksize = New Byte(14) {0, 6, &H62, &H6C, &H6B, &H73, &H69, &H7A, &H65, 0, Asc(Mid(L_blksize_string, 1, 1)), Asc(Mid(L_blksize_string, 2, 1)), Asc(Mid(L_blksize_string, 3, 1)), Asc(Mid(L_blksize_string, 4, 1)), 0}
                    ElseIf (Len(L_blksize_string) = 3) Then
                        Bytes_blksize = New Byte(13) {0, 6, &H62, &H6C, &H6B, &H73, &H69, &H7A, &H65, 0, Asc(Mid(L_blksize_string, 1, 1)), Asc(Mid(L_blksize_string, 2, 1)), Asc(Mid(L_blksize_string, 3, 1)), 0}
                    End If
                    tftpListener.SendTo(Bytes_blksize, 0, Bytes_blksize.Length, SocketFlags.None, ipep1)
                End If
            Else
                ' A checked Chk512 forces 512-byte blocks whatever L_Blksize holds, and no option
                ' frame is sent.
                L_max_blksize = 512
                ReDim Dataout(L_max_blksize - 1 + 4)
            End If

            ' filesize is a shared field, and each upload overwrites it.
            filesize = New System.IO.FileInfo(fileMini).Length
            Debug.Print("Filesize: " & Str(filesize) & " - crc32: " & GetCRC32(fileMini))

            ' A file shorter than one block, below L_max_blksize bytes, goes out as a single frame
            ' numbered 1 with no wait for acknowledgement: 300 bytes at 512 gives a 304-byte
            ' frame. A file of exactly one block takes the loop below, which ends it with an empty
            ' block.
            If ((filesize < L_max_blksize) = True) Then

                'filesize smaller then L_max_blksize -> Deblank

                Dim fstms1 As System.IO.FileStream
                Dim readblk1 As System.IO.BinaryReader

                fstms1 = New System.IO.FileStream(fileMini, FileMode.Open, FileAccess.Read)
                readblk1 = New System.IO.BinaryReader(fstms1)
                Dataout = readblk1.ReadBytes(fstms1.Length)
                readblk1.Close()
                fstms1.Dispose()

                'DeBlank
                ReDim miniframe(Dataout.Length + 3)
                miniframe(0) = 0
                miniframe(1) = 3
                miniframe(2) = 0
                miniframe(3) = TotalBlks
                For i As Integer = 0 To Dataout.Length - 1
                    miniframe(i + 4) = Dataout(i)
                Next
                tftpListener.SendTo(miniframe, 0, miniframe.Length, SocketFlags.None, ipep1)
            Else
                ' Assigning the Double quotient to a Long rounds half to even, so the next test
                ' turns the result into a ceiling. 1280/512 = 2.5 becomes 2 and then 3, while
                ' 1024/512 = 2 stays 2.
                L_tftpblks = filesize / L_max_blksize
                If (L_tftpblks < (filesize / L_max_blksize)) Then
                    L_tftpblks = L_tftpblks + 1
                End If
                percent1 = 0

                ' Indexed by acknowledgement number, 0 to L_tftpblks; it marks the numbers whose
                ' repeat has already caused one resend.
                Dim b_ACKresend(L_tftpblks) As Boolean
                ' Number of the block whose acknowledgement ended the last wait. A repeat of it
                ' while the next block is awaited is taken as a request to resend.
                Dim LastACK As Long = 1
                CRC32 = GetCRC32_bootarg(FileBytes)
                Debug.Print("Memory CRC32: " & CRC32)

                ' When this loop runs to its end, TotalBlks is left at L_tftpblks + 1, which the
                ' final empty block relies on.
                For TotalBlks = 1 To L_tftpblks
                    'Sending Mini

                    percent1 = CInt((TotalBlks / L_tftpblks) * 100)
                    ' Label15 is written directly because this branch runs on the UI thread. CInt
                    ' rounds halves to even, so block 3 of 8 shows 38.
                    Label15.Text = Str(percent1) & " % - " & Str(TotalBlks) & "/" & Str(L_tftpblks) & " - Sourceport: " & Str(SrcP)
                    If TotalBlks = L_tftpblks Then
                        ' The last block takes only what is left. A 1100-byte file at 512 has 3
                        ' blocks, with 1100 - 1024 = 76 bytes in the last, so Dataout shrinks to
                        ' 80 bytes.
                        Dim LastbytesToSend As Integer = FileBytes.Length - ((TotalBlks - 1) * L_max_blksize)
                        ReDim Dataout(LastbytesToSend - 1 + 4)
                        Buffer.BlockCopy(FileBytes, (TotalBlks - 1) * L_max_blksize, Dataout, 4, LastbytesToSend)
                        Debug.Print("Lastbytes: " & Str(LastbytesToSend))
                    Else
                        ' Earlier blocks reuse Dataout, overwriting everything from byte 4 onward.
                        Buffer.BlockCopy(FileBytes, (TotalBlks - 1) * L_max_blksize, Dataout, 4, L_max_blksize)
                    End If

                    ' The block number goes out big-endian in bytes 2 and 3 through a four-digit
                    ' hex string, e.g. 300 becomes "012C" and gives 1 and 44. This holds up to
                    ' 65535; above that, Hex gives five digits and only the first four are used.
                    blockstring = Hex(TotalBlks).PadLeft(4, "0")
                    Dataout(0) = 0
                    Dataout(1) = 3
                    Dataout(2) = CInt("&h" & Mid(blockstring, 1, 2))
                    Dataout(3) = CInt("&h" & Mid(blockstring, 3, 2))

                    'Loop Send Block
                    Do
                        ' Each pass of this Do sends the current block once, and Continue Do from
                        ' the wait below sends it again.
                        tftpListener.SendTo(Dataout, 0, Dataout.Length, SocketFlags.None, ipep1)

                        'Does this take too long ?
                        Dim dtStart As System.DateTime = Now
                        ' The start time and B_Timeout are reset on every send, so a resent block
                        ' gets its own 10 seconds.
                        B_Timeout = False

                        ' The wait ends once Oacknr equals TotalBlks; this method only ever clears
                        ' Oacknr, so that value has to arrive while DoEvents pumps messages.
                        While Oacknr <> TotalBlks
                            My.Application.DoEvents()
                            Dim dtStop As DateTime = Now
                            Dim StopWatch As TimeSpan = dtStop.Subtract(dtStart)
                            Dim totalsecs As Double = StopWatch.TotalSeconds
                            If totalsecs > 10 Then B_Timeout = True
                            ' Jumping to SendEnd skips the remaining blocks and the final empty
                            ' block. A zero b_send stops the transfer at once.
                            If b_send = 0 Or B_Timeout = True Then GoTo SendEnd
                            'Has ACK replied ?
                            If (Oacknr = LastACK) Then
                                ' The first repeat of the previous block's acknowledgement causes
                                ' one resend; a second repeat of the same number leaves the wait
                                ' and counts the current block as delivered. For example, while
                                ' block 5 is awaited, a repeated ACK 4 resends block 5, and
                                ' another ACK 4 moves on to block 6.
                                If Oacknr < L_tftpblks Then
                                    If b_ACKresend(Oacknr) = False Then
                                        b_ACKresend(Oacknr) = True
                                    Else
                                        Debug.Print("Don't Send Block " & Str(TotalBlks) & " again because was already sent")
                                        Exit While 'block already sent.
                                    End If
                                End If
                                ' timeoutrep counts resends of the current block and is reset when
                                ' the block is done; a sixth resend ends the transfer.
                                timeoutrep = timeoutrep + 1
                                If timeoutrep > 5 Then
                                    GoTo SendEnd
                                Else
                                    Debug.Print("Send Block Again " & Str(TotalBlks) & " size: " & Str(TotalBlks * L_max_blksize) & "/" & Str(filesize) & " - Sourceport: " & Str(SrcP))
                                    ' Cleared, so that only a new acknowledgement ends the wait after
                                    ' the resend.
                                    Oacknr = 0
                                    Continue Do
                                End If
                            End If
                        End While

                        ' Reached either on the expected acknowledgement or through Exit While.
                        ' Clearing Oacknr keeps an old value from ending the next block's wait.
                        LastACK = TotalBlks
                        timeoutrep = 0
                        Oacknr = 0
                        Exit Do
                    Loop

                Next

                'Send Ack if the last block has the full L_max_blksize
                If Dataout.Length = L_max_blksize + 4 Then
                    ' This 4-byte frame is a data block with no payload, numbered one past the
                    ' last block, and it marks the end when the last block was full. A 1024-byte
                    ' file at 512 sends blocks 1 and 2, then an empty block 3, which is not
                    ' awaited.
                    blockstring = Hex(TotalBlks).PadLeft(4, "0")
                    ACKup(0) = 0
                    ACKup(1) = 3
                    ACKup(2) = CInt("&h" & Mid(blockstring, 1, 2))
                    ACKup(3) = CInt("&h" & Mid(blockstring, 3, 2))
                    'Send Last Ack
                    tftpListener.SendTo(ACKup, 0, ACKup.Length, SocketFlags.None, ipep1)
                    Debug.Print("Send ACK " & Str(TotalBlks) & " - " & blockstring)
                    Debug.Print("Using Port: " & Str(SrcP))
                Else
                    ' A short last block already ends the transfer, so nothing is sent here; only
                    ' the number of the last block is logged.
                    blockstring = Hex(TotalBlks - 1).PadLeft(4, "0")
                    Debug.Print("Send ACK " & Str(TotalBlks - 1) & " - " & blockstring)
                    Debug.Print("Using Port: " & Str(SrcP))

                End If

' Every way out of the loop ends here, and clearing b_send leaves it at zero even after a normal
' finish.
SendEnd:
                If B_Timeout = True Then Debug.Print("Time-out !!!")

                b_send = 0
                Thread.Sleep(200)

            End If
            ' Logged on both the single-frame path and the multi-block path.
            Debug.Print("Close listenTrace1")

        End If

    End Sub

    ''' <summary>
    ''' Same upload as Bevestig_mini, applied to fileMaxi. It keeps progress in percent2 and
    ''' Label17, passes it to Trace_maxi when called from another thread, and writes each
    ''' Debug.Print message through Debug_log as well.
    ''' </summary>
    Private Sub Bevestig_maxi()
        If Me.Label17.InvokeRequired Then
            Dim MyDelegate1 As New DelegateTrace3(AddressOf Trace_maxi)
            Label17.Invoke(MyDelegate1, New Object() {percent2})
        Else
            Dim ACKup(3) As Byte
            Dim TotalBlks As Integer = 1 'total blocks in firmware file
            Dim L_tftpblks As Long = 1 'number of blocks required for total firmware size
            Dim L_max_blksize As Integer = 512
            Dim timeoutperblk As Integer = 10
            Dim timeoutrep As Integer = 0
            Dim L_ip As String
            Dim ipep1 As IPEndPoint
            Dim Dataout(L_max_blksize - 1 + 4) As Byte
            Dim FileBytes(L_max_blksize - 1) As Byte
            Dim miniframe(3) As Byte
            Dim fstms As FileStream
            Dim readblk As BinaryReader
            Dim blockstring As String

            'read file
            L_ip = Trim(TxtIp.Text)
            ipep1 = New IPEndPoint(IPAddress.Parse(L_ip), SrcP)
            Debug.Print("Sourceport: " & Str(SrcP))
            Debug_log("Sourceport: " & Str(SrcP))
            ' L_Blksize is one shared setting, so both uploads use the same block size unless
            ' Chk512 is checked.
            If ((L_Blksize = L_max_blksize) = False And L_Blksize <> 0) Then
                L_max_blksize = L_Blksize
            End If

            ReDim Dataout(L_max_blksize - 1 + 4)
            ReDim FileBytes(L_max_blksize - 1)
            ReDim miniframe(3)

            fstms = New FileStream(fileMaxi, FileMode.Open, FileAccess.Read)
            readblk = New BinaryReader(fstms)
            ' The length of FileBytes equals the file length, and that length decides the size of
            ' the last block.
            FileBytes = readblk.ReadBytes(fstms.Length)
            readblk.Close()
            fstms.Dispose()

            System.Threading.Thread.Sleep(200)

            'blksize
            Dim Bytes_blksize() As Byte
            If (Chk512.Checked = False) Then
                If (L_Blksize <> 0) Then
                    Dim L_blksize_string As String
                    L_blksize_string = Trim(Str(L_Blksize))
                    Bytes_blksize = New Byte(1) {}
                    If (Len(L_blksize_string) = 4) Then
                        ' Gives 15 bytes for a 4-digit size and 14 for a 3-digit one, e.g. 512
                        ' gives 14.
                        Bytes_blksize = New Byte(14) {0, 6, &H62, &H6C, &H6B, &H73, &H69, &H7A, &H65, 0, Asc(Mid(L_blksize_string, 1, 1)), Asc(Mid(L_blksize_string, 2, 1)), Asc(Mid(L_blksize_string, 3, 1)), Asc(Mid(L_blksize_string, 4, 1)), 0}
                    ElseIf (Len(L_blksize_string) = 3) Then
                        Bytes_blksize = New Byte(13) {0, 6, &H62, &H6C, &H6B, &H73, &H69, &H7A, &H65, 0, Asc(Mid(L_blksize_string, 1, 1)), Asc(Mid(L_blksize_string, 2, 1)), Asc(Mid(L_blksize_string, 3, 1)), 0}
                    End If
                    tftpListener.SendTo(Bytes_blksize, 0, Bytes_blksize.Length, SocketFlags.None, ipep1)
                End If
            Else
                L_max_blksize = 512
                ReDim Dataout(L_max_blksize - 1 + 4)
            End If

            filesize = New System.IO.FileInfo(fileMaxi).Length
            Debug.Print("Filesize: " & Str(filesize) & " - crc32: " & GetCRC32(fileMaxi))
            Debug_log("Filesize: " & Str(filesize) & " - crc32: " & GetCRC32(fileMaxi))
            ' Below one block, the file goes out as a single frame numbered 1, because TotalBlks
            ' still holds its initial 1. No acknowledgement is awaited.
            If ((filesize < L_max_blksize) = True) Then

                'filesize smaller then L_max_blksize -> Deblank

                Dim fstms1 As System.IO.FileStream
                Dim readblk1 As System.IO.BinaryReader

                fstms1 = New System.IO.FileStream(fileMaxi, FileMode.Open, FileAccess.Read)
                readblk1 = New System.IO.BinaryReader(fstms1)
                Dataout = readblk1.ReadBytes(fstms1.Length)
                readblk1.Close()
                fstms1.Dispose()

                'DeBlank
                ReDim miniframe(Dataout.Length + 3)
                miniframe(0) = 0
                miniframe(1) = 3
                miniframe(2) = 0
                miniframe(3) = TotalBlks
                For i As Integer = 0 To Dataout.Length - 1
                    miniframe(i + 4) = Dataout(i)
                Next
                tftpListener.SendTo(miniframe, 0, miniframe.Length, SocketFlags.None, ipep1)
            Else
                ' Same ceiling as in the mini upload: 1100/512 = 2.15 rounds to 2, then becomes 3.
                L_tftpblks = filesize / L_max_blksize
                If (L_tftpblks < (filesize / L_max_blksize)) Then
                    L_tftpblks = L_tftpblks + 1
                End If
                percent2 = 0

                Dim b_ACKresend(L_tftpblks) As Boolean
                Dim LastACK As Long = 1
                CRC32 = GetCRC32_bootarg(FileBytes)
                Debug.Print("Memory CRC32: " & CRC32)
                Debug_log("Memory CRC32: " & CRC32)
                For TotalBlks = 1 To L_tftpblks
                    'Sending Maxi

                    percent2 = CInt((TotalBlks / L_tftpblks) * 100)
                    ' Updated before the block is sent, so the label shows the block being sent
                    ' rather than the last one acknowledged.
                    Label17.Text = Str(percent2) & " % - " & Str(TotalBlks) & "/" & Str(L_tftpblks) & " - Sourceport: " & Str(SrcP)
                    If TotalBlks = L_tftpblks Then
                        Dim LastbytesToSend As Integer = FileBytes.Length - ((TotalBlks - 1) * L_max_blksize)
                        ReDim Dataout(LastbytesToSend - 1 + 4)
                        Buffer.BlockCopy(FileBytes, (TotalBlks - 1) * L_max_blksize, Dataout, 4, LastbytesToSend)
                        Debug.Print("Lastbytes: " & Str(LastbytesToSend))
                    Else
                        Buffer.BlockCopy(FileBytes, (TotalBlks - 1) * L_max_blksize, Dataout, 4, L_max_blksize)
                    End If

                    blockstring = Hex(TotalBlks).PadLeft(4, "0")
                    Dataout(0) = 0
                    Dataout(1) = 3
                    Dataout(2) = CInt("&h" & Mid(blockstring, 1, 2))
                    Dataout(3) = CInt("&h" & Mid(blockstring, 3, 2))

                    'Loop Send Block
                    Do
                        tftpListener.SendTo(Dataout, 0, Dataout.Length, SocketFlags.None, ipep1)

                        'Does this take too long ?
                        Dim dtStart As System.DateTime = Now
                        B_Timeout = False

                        ' DoEvents lets the form handle its events throughout the wait, which can
                        ' last up to 10 seconds per send.
                        While Oacknr <> TotalBlks
                            My.Application.DoEvents()
                            Dim dtStop As DateTime = Now
                            Dim StopWatch As TimeSpan = dtStop.Subtract(dtStart)
                            Dim totalsecs As Double = StopWatch.TotalSeconds
                            If totalsecs > 10 Then B_Timeout = True
                            If b_send = 0 Or B_Timeout = True Then GoTo SendEnd
                            'Has ACK replied ?
                            If (Oacknr = LastACK) Then
                                If (Oacknr < L_tftpblks) Then
                                    ' b_ACKresend holds Booleans; comparing with 0 tests for False
                                    ' and storing 1 stores True, so this matches the mini logic.
                                    If (b_ACKresend(Oacknr) = 0) Then
                                        b_ACKresend(Oacknr) = 1
                                    Else
                                        Debug.Print("Don't Send Block " & Str(TotalBlks) & " again because was already sent")
                                        Debug_log("Don't Send Block " & Str(TotalBlks) & " again because was already sent")
                                        Exit While 'block already sent.
                                    End If
                                End If
                                ' Six resends of one block, counted in timeoutrep, end the whole
                                ' transfer through SendEnd.
                                timeoutrep = timeoutrep + 1
                                If timeoutrep > 5 Then
                                    GoTo SendEnd
                                Else
                                    Debug.Print("Send Block Again " & Str(TotalBlks) & " size: " & Str(TotalBlks * L_max_blksize) & "/" & Str(filesize) & " - Sourceport: " & Str(SrcP))
                                    Debug_log("Send Block Again " & Str(TotalBlks) & " size: " & Str(TotalBlks * L_max_blksize) & "/" & Str(filesize) & " - Sourceport: " & Str(SrcP))
                                    Oacknr = 0
                                    Continue Do
                                End If
                            End If
                        End While

                        ' From here the previous block's number is the one whose repeat triggers a
                        ' resend.
                        LastACK = TotalBlks
                        timeoutrep = 0
                        Oacknr = 0
                        Exit Do
                    Loop

                Next

                'Send Ack if the last block has the full L_max_blksize
                If Dataout.Length = L_max_blksize + 4 Then
                    ' The empty final block is sent only after a full last block; otherwise the
                    ' Else branch just logs TotalBlks - 1, the last block sent.
                    blockstring = Hex(TotalBlks).PadLeft(4, "0")
                    ACKup(0) = 0
                    ACKup(1) = 3
                    ACKup(2) = CInt("&h" & Mid(blockstring, 1, 2))
                    ACKup(3) = CInt("&h" & Mid(blockstring, 3, 2))
                    'Send Last Ack
                    tftpListener.SendTo(ACKup, 0, ACKup.Length, SocketFlags.None, ipep1)
                    Debug.Print("Send ACK " & Str(TotalBlks) & " - " & blockstring)
                    Debug_log("Send ACK " & Str(TotalBlks) & " - " & blockstring)
                    Debug.Print("Using Port: " & Str(SrcP))
                    Debug_log("Using Port: " & Str(SrcP))
                Else
                    blockstring = Hex(TotalBlks - 1).PadLeft(4, "0")
                    Debug.Print("Send ACK " & Str(TotalBlks - 1) & " - " & blockstring)
                    Debug_log("Send ACK " & Str(TotalBlks - 1) & " - " & blockstring)
                    Debug.Print("Using Port: " & Str(SrcP))
                    Debug_log("Using Port: " & Str(SrcP))
                End If

' B_Timeout is true here only if the last wait went past 10 seconds.
SendEnd:
                If B_Timeout = True Then Debug.Print("Time-out !!!")
                If B_Timeout = True Then Debug_log("Time-out !!!")
                ' While b_send stays zero, every acknowledgement wait in a later upload jumps
                ' straight to SendEnd.
                b_send = 0
                Thread.Sleep(200)

            End If
            ' Logged on both the single-frame path and the multi-block path.
            Debug.Print("Close listenTrace1")
            Debug_log("Close listenTrace1")
        End If
    End Sub

End Class
