''' <summary>
''' Drives the boot settings of the main form against a simulated box on a serial pty and checks
''' what the box ends up holding: the environment file written by saveenv, the message boxes
''' collected by the session, and the serial console text. Each test connects first, so that the
''' form's connect flow has finished, then clicks the buttons the way a user would. Several checks
''' wait on SavedEnv with a marker text because a flow can finish before the box has answered its
''' last saveenv.
''' </summary>
Public Class BootTests
    <Fact>
    Public Sub Set_defaults_writes_the_usb_boot_entries()
        ' VB disposes Using resources in reverse order, so the session disconnects before the line
        ' kills socat and deletes the box folder.
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            session.Form.TxtMac.Text = "00:1e:b8:00:00:07"
            session.Click(session.Form.CmdBootdesc)
            ' Single fails unless the flow raised exactly one message box.
            Assert.StartsWith("Done setting default bootdesc_x for Maxi U-boot", session.Messages.Single())
            Dim saved As String = line.SavedEnv()
            ' Entries are saved with CRLF endings, so appending vbCrLf pins both the end of the
            ' value and the line break.
            Assert.Contains("bootcmd_1=usb reset; sleep 3; ext2load usb 0:1 a5000000 /boot/uImage; run bootargs_1; bootm a5000000" & vbCrLf, saved)
            Assert.Contains("bootcmd=bootmenu $menutimeout $default" & vbCrLf, saved)
            Assert.Contains("ethaddr=00:1e:b8:00:00:07" & vbCrLf, saved)
            Assert.Contains("menutimeout=2000" & vbCrLf, saved)
            Assert.DoesNotContain("bootcmd_5=", saved)
        End Using
    End Sub

    <Fact>
    Public Sub Set_defaults_for_internal_sata_boots_the_usb_kernels_from_sdb_and_keeps_the_box_mac_when_none_is_typed()
        ' The box starts with LF-separated lines, so a CRLF-terminated ethaddr in the result can
        ' only come from a fresh saveenv.
        Using line As New BoxLine("bootcmd_1=old" & vbLf & "ethaddr=00:1e:b8:00:00:09" & vbLf), session As New Session
            session.Connect(line)
            session.Form.ChkSata.Checked = True
            ' With the MAC field empty, the address already on the box is kept rather than
            ' overwritten.
            session.Form.TxtMac.Text = ""
            session.Click(session.Form.CmdBootdesc)
            Dim saved As String = line.SavedEnv()
            Assert.Contains("root=/dev/sdb1", saved)
            Assert.DoesNotContain("bootcmd_1=", saved)
            Assert.Contains("ethaddr=00:1e:b8:00:00:09" & vbCrLf, saved)
        End Using
    End Sub

    <Fact>
    Public Sub Custom_defaults_come_from_the_file_that_Edit_Custom_opens()
        Using line As New BoxLine, session As New Session, opener As New Opener
            ' Deleting the file first shows that Edit Custom opens its program-folder path even
            ' when the file is not there beforehand.
            File.Delete(Session.ProgramFile("custom_bootargs.txt"))
            session.Connect(line)
            session.Click(session.Form.CmdCustom)
            Assert.Equal(Session.ProgramFile("custom_bootargs.txt"), opener.Opened())
            ' The space around the equals sign is written on purpose; the saved entry has none, so
            ' the spaces are trimmed.
            File.WriteAllText(opener.Opened(), "bootdesc_0 = ---mine---" & vbCrLf & "menutimeout=700" & vbCrLf)
            session.Form.ChkCustom.Checked = True
            session.Click(session.Form.CmdBootdesc)
            ' Waits until the box has saved the custom value before reading the rest of the file.
            Assert.Contains("bootdesc_0=---mine---" & vbCrLf, line.SavedEnv("mine"))
            Assert.Contains("menutimeout=700" & vbCrLf, line.SavedEnv())
        End Using
    End Sub

    <Fact>
    Public Sub An_empty_custom_file_aborts_Set_defaults()
        Using line As New BoxLine, session As New Session
            ' The empty custom file is written after the session starts, and the box has no
            ' starting env.txt.
            File.WriteAllText(Session.ProgramFile("custom_bootargs.txt"), "")
            session.Connect(line)
            session.Form.ChkCustom.Checked = True
            session.Click(session.Form.CmdBootdesc)
            Assert.Equal("Custom bootargs file is empty !!!" & vbCrLf & "Set Bootargs aborted", session.Messages.Single())
            ' Because the box never had an env.txt, its absence proves that no saveenv reached it.
            Assert.False(File.Exists(Path.Combine(line.Folder, "env.txt")))
            Assert.True(session.Form.CmdBootdesc.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Save_bootargs_writes_the_box_environment_to_the_chosen_file()
        Using line As New BoxLine("bootdelay=4" & vbLf & "serverip=127.0.0.1" & vbLf), session As New Session
            session.Connect(line)
            ' The save dialog is answered with this path by the session's dialog watcher.
            session.FileName = Path.Combine(line.Folder, "bootargs.txt")
            session.Click(session.Form.CmdSaveBootargs)
            ' Reading the saved file line by line checks that exactly these two lines were saved.
            Assert.Equal({"bootdelay=4", "serverip=127.0.0.1"}, File.ReadAllLines(session.FileName))
        End Using
    End Sub

    <Fact>
    Public Sub Default_boot_and_menu_timeout_are_saved_on_the_box()
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            session.Form.RadioButton3.Checked = True
            session.Click(session.Form.CmdDefault)
            Assert.Contains("default=1" & vbCrLf, line.SavedEnv("default=1"))
            Assert.True(session.Form.GroupBox10.Enabled)
            session.Form.TxtMenuTimeout.Text = "5000"
            session.Click(session.Form.CmdSetBoottimeout)
            Assert.Contains("menutimeout=5000" & vbCrLf, line.SavedEnv("menutimeout=5000"))
        End Using
    End Sub

    <Fact>
    Public Sub Boot_runs_the_boot_command_and_Reboot_connects_again()
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            session.Click(session.Form.CmdBoot)
            Assert.Contains("## Booting image at a0040000", session.Form.TxtSerial.Text)
            Assert.True(session.Form.CmdBoot.Enabled)
            session.Click(session.Form.CmdReboot)
            ' Reboot runs Timer3 the same way Connect does, so the test waits until the timer
            ' stops before reading the prompt.
            Session.WaitFor(Function() Not session.Form.Timer3.Enabled)
            Assert.True(session.Form.CmdReboot.Enabled)
            Assert.EndsWith("HDBOX>", session.Form.TxtSerial.Text.TrimEnd())
            Assert.Equal("Disconnect", session.Form.CmdStart.Text)
        End Using
    End Sub
End Class
