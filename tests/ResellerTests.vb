''' <summary>
''' Tests the manual reseller-id entry. In ExitTests it also tests the exit button, a port that
''' cannot be opened, and the header picture. The reseller and loader fields stay read-only until
''' the manual box is ticked. After that, the set button must make the simulated box store both
''' values in reseller.txt in its folder.
''' </summary>
Public Class ResellerTests
    <Fact>
    Public Sub Reseller_id_typed_by_hand_is_set_on_the_box()
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            Assert.True(session.Form.TxtReseller.ReadOnly)
            session.Form.ChkManual.Checked = True
            Assert.False(session.Form.TxtReseller.ReadOnly)
            Assert.False(session.Form.TxtLoader.ReadOnly)
            session.Form.TxtReseller.Text = "230200A0"
            session.Form.TxtLoader.Text = "00000001"
            session.Click(session.Form.CmdSetreseller)
            Assert.StartsWith("reseller-id is set for", session.Messages.Single())
            ' Both ids are stored space-separated, reseller first, and the current-reseller field
            ' must show the new id afterwards.
            Assert.Equal("230200A0 00000001", File.ReadAllText(Path.Combine(line.Folder, "reseller.txt")))
            Assert.Equal("230200A0", session.Form.TxtCReseller.Text)
        End Using
    End Sub
End Class

Public Class ExitTests
    <Fact>
    Public Sub Exit_closes_the_window_and_frees_the_port_and_the_tftp_server()
        Using line As New BoxLine
            Using session As New Session
                session.Connect(line)
                session.Click(session.Form.CmdExit)
                Assert.True(session.Form.IsDisposed Or Not session.Form.Visible)
            End Using
            ' The second session connects to the same line without an error only if exit released
            ' the serial port and the TFTP server.
            Using session As New Session
                session.Form.CmbPort.Text = line.Port
                session.Click(session.Form.CmdStart)
                Assert.Empty(session.Messages)
                Assert.Equal("Disconnect", session.Form.CmdStart.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub A_port_that_does_not_open_leaves_the_program_disconnected()
        Using session As New Session
            ' This path does not exist, so the open fails and the form must stay in its Connect
            ' state with reading disabled.
            session.Form.CmbPort.Text = "/dev/no-such-port"
            session.Click(session.Form.CmdStart)
            Assert.StartsWith("Connect failed !!!", session.Messages.Single())
            Assert.Equal("Connect", session.Form.CmdStart.Text)
            Assert.False(session.Form.CmdRead.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub The_header_opens_the_forum()
        ' The Opener hands back, through Opened, the address that the click on the header picture
        ' asked to open.
        Using session As New Session, opener As New Opener
            Session.RaiseClick(session.Form.PictureBox1)
            Assert.Equal("http://www.boxforum.example/wbb2/index.php", opener.Opened())
        End Using
    End Sub
End Class
