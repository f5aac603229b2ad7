''' <summary>
''' Tests the image flashing on two tabs that share one flash button. The tab the user shows decides
''' whether that button flashes an Enigma2 image or an original image, and the button's caption
''' shows which one it will do. Images are deterministic random files of a fixed size; a file of any
''' other size is refused before any tftp reaches the console. After a flash, the box's flash memory
''' is read back at the target address and compared with the file.
''' </summary>
Public Class FlashTests
    ' A click on the tab strip, which picks the caption of the flash button.
    Private Shared Sub ShowTab(ByVal session As Session, ByVal page As TabPage)
        ' Setting SelectedTab alone raises no Click, so the tab strip's OnClick is invoked through
        ' reflection.
        session.Form.TabControl1.SelectedTab = page
        Session.RaiseClick(session.Form.TabControl1)
    End Sub

    <Fact>
    Public Sub E2_image_is_flashed_and_made_the_default_boot()
        Using line As New BoxLine, session As New Session
            session.FileName = Path.Combine(line.Folder, "e2.img")
            ' &H1FC0000 is 33,292,288 bytes, and Image seeds Random with the length, so every run
            ' writes the same bytes.
            Dim image() As Byte = Session.Image(&H1FC0000)
            File.WriteAllBytes(session.FileName, image)
            session.Connect(line)
            ' The file dialog is answered with session.FileName, and the chosen path appears in
            ' TxtFullO.
            session.Click(session.Form.CmdSelFullO)
            Assert.Equal(session.FileName, session.Form.TxtFullO.Text)
            ShowTab(session, session.Form.TabPage6)
            Assert.Equal("Flash E2", session.Form.CmdFullO.Text)
            session.Click(session.Form.CmdFullO)
            Assert.StartsWith("Enigma2 Image installed.", session.Messages.Single())
            ' Flash subtracts &HA0000000, so the read starts at offset &H40000 of flash.bin and
            ' covers the whole image.
            Assert.Equal(image, line.Flash(&HA0040000L, image.Length))
            Assert.Contains("default=9" & vbCrLf, line.SavedEnv())
        End Using
    End Sub

    <Fact>
    Public Sub E2_image_of_the_wrong_size_is_refused_and_can_be_cleared()
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            session.Form.TxtFullO.Text = Path.Combine(line.Folder, "small.img")
            ' A 1024-byte file is far below the accepted E2 size.
            File.WriteAllBytes(session.Form.TxtFullO.Text, New Byte(1023) {})
            ShowTab(session, session.Form.TabPage6)
            session.Click(session.Form.CmdFullO)
            Assert.StartsWith("E2 flash file wrong filesize !!!", session.Messages.Single())
            ' No tftp on the console means the size was checked before any transfer started.
            Assert.DoesNotContain("tftp", session.Form.TxtSerial.Text)
            session.Click(session.Form.Button7)
            Assert.Equal("", session.Form.TxtFullO.Text)
            Assert.False(session.Form.CmdFullO.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Original_image_from_3_MiB_is_flashed_at_a0300000()
        Using line As New BoxLine, session As New Session
            session.FileName = Path.Combine(line.Folder, "original.img")
            ' &H2000000 bytes is 32 MiB.
            Dim image() As Byte = Session.Image(&H2000000)
            File.WriteAllBytes(session.FileName, image)
            session.Connect(line)
            session.Click(session.Form.CmdSelFullO1)
            ShowTab(session, session.Form.TabPage7)
            Assert.NotEqual("Flash E2", session.Form.CmdFullO.Text)
            session.Click(session.Form.CmdFullO)
            Assert.StartsWith("Original Image installed.", session.Messages.Single())
            ' The first &H300000 bytes (3 MiB) are skipped, and &H1D00000 bytes are compared,
            ' which is 32 MiB minus 3 MiB, the rest of the file written from flash offset
            ' &H300000.
            Assert.Equal(image.Skip(&H300000).ToArray(), line.Flash(&HA0300000L, &H1D00000))
        End Using
    End Sub

    <Fact>
    Public Sub Original_image_of_the_wrong_size_is_refused_and_can_be_cleared()
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            session.Form.TxtFullO1.Text = Path.Combine(line.Folder, "small.img")
            ' &H1FC0000 − 1 bytes is one byte short of the E2 image size, and it is still not a
            ' size this tab accepts.
            File.WriteAllBytes(session.Form.TxtFullO1.Text, New Byte(&H1FC0000 - 1) {})
            ShowTab(session, session.Form.TabPage7)
            session.Click(session.Form.CmdFullO)
            Assert.StartsWith("Original flash file wrong filesize !!!", session.Messages.Single())
            Assert.DoesNotContain("tftp", session.Form.TxtSerial.Text)
            session.Click(session.Form.Button1)
            Assert.Equal("", session.Form.TxtFullO1.Text)
        End Using
    End Sub
End Class
