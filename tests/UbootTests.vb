''' <summary>
''' Tests the mini, maxi and original U-boot installs, over TFTP and from USB. Each test writes the
''' image that the button sends into the program folder. It then checks where the simulated box
''' holds that image and which messages appeared. Two cases go on after the flasher restarts the
''' box: a second install finds no prompt and must add no message. Other cases show that a bad CRC
''' or a wrong size stops the install.
''' </summary>
Public Class UbootTests
    <Fact>
    Public Sub Mini_install_with_512_byte_packets_flashes_it_and_sets_it_active()
        ' &HFF21 is 65313 bytes: 127 full 512-byte blocks plus a 289-byte last block, so the
        ' transfer ends on a short block.
        Dim image() As Byte = Session.Image(&HFF21)
        File.WriteAllBytes(Session.ProgramFile("ubootflasher"), image)
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            session.Form.Chk512.Checked = True
            session.Click(session.Form.CmdMiniInstall)
            ' The activation question comes first and the final notice second; the saved bootcmd
            ' below shows the question led to activation.
            Assert.Equal({"Mini U-boot installed." & vbCrLf & "Do you want to set it active?",
                          "Mini U-boot installed." & vbCrLf & "Press the 'boot' button or power off - power on your UFS910"}, session.Messages)
            Assert.Equal(image, line.Flash(&HA0030000L, image.Length))
            Assert.Contains("bootcmd=bootm a0030000" & vbCrLf, line.SavedEnv("a0030000"))
        End Using
    End Sub

    <Fact>
    Public Sub Maxi_install_over_tftp_runs_the_flasher_and_logs_it_and_a_later_one_without_a_prompt_is_not_reported()
        ' With flasher:=True, the image is expected to run on the box, so its completion line and
        ' later the kernel start appear on serial.
        Dim image() As Byte = Session.Image(&H50000, flasher:=True)
        File.WriteAllBytes(Session.ProgramFile("uflasherHDbox.app"), image)
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            session.Click(session.Form.CmdMaxiInstall)
            Assert.Equal("Maxi U-boot installed." & vbCrLf & "Your AT7000 is now booting with Maxi U-boot", session.Messages.Single())
            Assert.Equal(image, line.Ram(&HA4000000L, image.Length))
            Assert.Contains("ready with flashing uboot", session.Form.TxtSerial.Text)
            ' The TFTP upload step must appear in debug.log in the program folder.
            Assert.Contains("Uploading image using TFTP", File.ReadAllText(Session.ProgramFile("debug.log")))
            ' The flasher restarted the box, which boots without a prompt: an install from USB now
            ' runs no step, and is not reported as installed.
            Session.WaitFor(Function() session.Form.TxtSerial.Text.Contains("Starting kernel"))
            session.Form.ChkUSBmaxi.Checked = True
            session.Click(session.Form.CmdMaxiInstall)
            ' Still only the first message, so the install without a prompt must report nothing.
            Assert.Single(session.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Maxi_install_from_usb_retries_a_bad_crc_once_then_stops()
        File.WriteAllBytes(Session.ProgramFile("uflasherHDbox.app"), Session.Image(&H50000, flasher:=True))
        ' The log is deleted first, so the lines checked below come from this run only.
        File.Delete(Session.ProgramFile("debug.log"))
        Using line As New BoxLine, session As New Session
            ' The stick holds a zero-filled file of the same &H50000 length, which the test
            ' expects to fail the CRC check.
            line.PutOnUsb("uflasherHDbox.app", New Byte(&H50000 - 1) {})
            session.Connect(line)
            session.Form.ChkUSBmaxi.Checked = True
            session.Click(session.Form.CmdMaxiInstall)
            ' The first failure causes one re-upload, logged as CRC fault 1, and the second ends
            ' the install without running the flasher.
            Assert.Equal({"CRC check Failed !!!", "CRC check Failed !!!"}, session.Messages)
            Dim log As String = File.ReadAllText(Session.ProgramFile("debug.log"))
            Assert.Contains("CRC fault 1 upload it again", log)
            Assert.Contains("CRC check Failed !!! crc: '", log)
            Assert.DoesNotContain("ready with flashing uboot", session.Form.TxtSerial.Text)
        End Using
    End Sub

    ' The box asks for 1468-byte blocks; with the 512 box ticked the server answers no option
    ' and sends 512-byte blocks, which the box then takes.
    <Theory>
    <InlineData("CmdMaxiInstall", "uflasherHDbox.app", &H50000)>
    <InlineData("CmdUrecover", "ubootflasherOrg.app", &H90000)>
    Public Sub Maxi_and_Original_installs_send_512_byte_packets_when_ticked(ByVal button As String, ByVal name As String, ByVal length As Integer)
        Dim image() As Byte = Session.Image(length, flasher:=True)
        File.WriteAllBytes(Session.ProgramFile(name), image)
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            session.Form.Chk512.Checked = True
            ' The button is looked up by name through all nested controls, so one theory drives
            ' both installs.
            session.Click(session.Form.Controls.Find(button, True).Single())
            Assert.Contains(" installed." & vbCrLf, session.Messages.Single())
            Assert.Equal(image, line.Ram(&HA4000000L, length))
        End Using
    End Sub

    <Fact>
    Public Sub Original_install_over_tftp_runs_the_flasher_from_a_read_only_file_and_a_later_one_without_a_prompt_is_not_reported()
        Dim image() As Byte = Session.Image(&H90000, flasher:=True)
        Dim imageFile As String = Session.ProgramFile("ubootflasherOrg.app")
        File.WriteAllBytes(imageFile, image)
        ' Immutable: not even root may open it for writing.
        Process.Start("chattr", "+i " & imageFile).WaitForExit()
        Try
            Using line As New BoxLine, session As New Session
                session.Connect(line)
                ' The install must succeed even though the image file cannot be opened for
                ' writing.
                session.Click(session.Form.CmdUrecover)
                Assert.Equal("Original U-boot 1.1.2 installed." & vbCrLf & "Your AT7000 is now booting with Original U-boot 1.1.2", session.Messages.Single())
                Assert.Equal(image, line.Ram(&HA4000000L, image.Length))
                Session.WaitFor(Function() session.Form.TxtSerial.Text.Contains("Starting kernel"))
                session.Form.ChkUSBorg.Checked = True
                session.Click(session.Form.CmdUrecover)
                Assert.Single(session.Messages)
            End Using
        Finally
            ' The immutable flag is cleared in Finally, so later tests can overwrite the file.
            Process.Start("chattr", "-i " & imageFile).WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub Original_install_from_usb_with_a_file_of_another_size_stops_after_a_minute()
        File.WriteAllBytes(Session.ProgramFile("ubootflasherOrg.app"), Session.Image(&H90000, flasher:=True))
        Using line As New BoxLine, session As New Session
            ' The stick holds &H80000 = 524288 bytes instead of &H90000, and the failure message
            ' must report that count as read.
            line.PutOnUsb("ubootflasherOrg.app", Session.Image(&H80000, flasher:=True))
            session.Connect(line)
            session.Form.ChkUSBorg.Checked = True
            ' deadline:=120 leaves room for the minute the program waits before it gives up.
            session.Click(session.Form.CmdUrecover, deadline:=120)
            Assert.StartsWith("Uploading Original U-boot failed !!!", session.Messages.Single())
            Assert.Contains("524288 bytes read", session.Messages.Single())
            ' After the failure the button must be enabled again for a retry.
            Assert.True(session.Form.CmdUrecover.Enabled)
        End Using
    End Sub
End Class
