''' <summary>
''' Checks the window at start and the start button's connect and disconnect toggle.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub Opens_with_all_tabs()
        Using session As New Session
            Assert.True(session.Form.Visible)
            Assert.Equal(9, session.Form.TabControl1.TabPages.Count)
            Assert.NotNull(session.Form.PictureBox1.Image)
        End Using
    End Sub

    <Fact>
    Public Sub Connect_stops_the_autoboot_and_Disconnect_ends_it()
        Using line As New BoxLine, session As New Session
            session.Connect(line)
            Assert.True(session.Form.TxtSerial.Text.Contains("HDBOX>"))
            ' A freshly connected box reports reseller id 00000000, and reading must be enabled
            ' only while connected.
            Assert.Equal("00000000", session.Form.TxtCReseller.Text)
            Assert.True(session.Form.CmdRead.Enabled)
            Assert.Equal("Disconnect", session.Form.CmdStart.Text)
            session.Click(session.Form.CmdStart)
            Assert.Equal("Connect", session.Form.CmdStart.Text)
            Assert.False(session.Form.CmdRead.Enabled)
        End Using
    End Sub
End Class
