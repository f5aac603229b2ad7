''' <summary>
''' Tests the recovery-image install against a simulated box line: over TFTP with the current and
''' the original loader, and from a USB stick with and without the file. The constructor runs before
''' each test and writes one shared image of &amp;H1D00000 bytes into the program folder. Each test
''' can then compare the flash and RAM contents it reads back with that same array. Each test opens
''' a BoxLine and a Session, connects, and clicks the install button. It then checks the single
''' message shown and the memory regions.
''' </summary>
Public Class RecoveryTests
    ' The recovery flows compare the box's CRC of &H1D00000 bytes with that of the whole file.
    ReadOnly image() As Byte = Session.Image(&H1D00000)

    Sub New()
        ' The file is exactly &H1D00000 bytes long, so the whole-file CRC can equal the CRC the
        ' box computes over that length.
        File.WriteAllBytes(Session.ProgramFile("urecoverAT_7000.app"), image)
    End Sub

    <Fact>
    Public Sub Recovery_over_tftp_flashes_the_image_and_erases_the_bootargs_sector()
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            session.Click(session.Form.CmdInstall)
            Assert.Equal("Recovery Image installed." & vbCrLf & "Press the 'boot' button or power off - power on your AT7000", session.Messages.Single())
            ' The image must be flashed at &HA0300000 and must also still be in RAM at &HA5000000,
            ' where the current loader received it.
            Assert.Equal(image, line.Flash(&HA0300000L, image.Length))
            Assert.Equal(image, line.Ram(&HA5000000L, image.Length))
            ' An erased flash sector reads all &HFF, so the &H20000 bytes at &HA0020000 show the
            ' bootargs sector was wiped.
            Assert.All(line.Flash(&HA0020000L, &H20000), Sub(b) Assert.Equal(&HFF, b))
        End Using
    End Sub

    <Fact>
    Public Sub Recovery_on_the_original_loader_loads_at_a4000000()
        ' With the original loader, the image is expected to be loaded at &HA4000000 rather than
        ' &HA5000000.
        Using line As New BoxLine(original:=True), session As New Session
            session.Connect(line)
            session.Click(session.Form.CmdInstall)
            Assert.StartsWith("Recovery Image installed.", session.Messages.Single())
            Assert.Equal(image, line.Ram(&HA4000000L, image.Length))
            Assert.Equal(image, line.Flash(&HA0300000L, image.Length))
        End Using
    End Sub

    <Fact>
    Public Sub Recovery_from_usb_flashes_the_file_on_the_stick()
        Using line As New BoxLine, session As New Session
            line.PutOnUsb("urecoverAT_7000.app", image)
            session.Connect(line)
            session.Form.ChkUSBrecovery.Checked = True
            session.Click(session.Form.CmdInstall)
            Assert.StartsWith("Recovery Image installed.", session.Messages.Single())
            Assert.Equal(image, line.Flash(&HA0300000L, image.Length))
        End Using
    End Sub

    <Fact>
    Public Sub Recovery_from_usb_without_the_file_stops_before_flashing()
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            session.Form.ChkUSBrecovery.Checked = True
            session.Click(session.Form.CmdInstall)
            Assert.StartsWith("Upload Failed !!!", session.Messages.Single())
            Assert.Contains("Unable to read", session.Messages.Single())
            ' Nothing was put on the stick, so the first &H20000 bytes of the target must still
            ' read erased and the button must be usable again.
            Assert.All(line.Flash(&HA0300000L, &H20000), Sub(b) Assert.Equal(&HFF, b))
            Assert.True(session.Form.CmdInstall.Enabled)
        End Using
    End Sub
End Class
