''' <summary>
''' Tests the settings tab: searching serial ports, reading the box environment, writing one value,
''' and keeping fields between runs. boxEnv gives the simulated box five distinct values, so each
''' check can tell which field received which variable.
''' </summary>
Public Class SettingsTests
    Const boxEnv As String = "ipaddr=127.0.0.9" & vbLf & "gatewayip=127.0.0.8" & vbLf & "serverip=127.0.0.7" & vbLf & "netmask=255.255.0.0" & vbLf & "ethaddr=00:1e:b8:11:22:33" & vbLf

    <Fact>
    Public Sub Search_lists_a_serial_port_to_connect_to()
        Dim link As String = "/dev/ttyUSB97"
        Using line As New BoxLine, session As New Session
            ' Any leftover link is removed first, because ln -s fails when the link path already
            ' exists.
            File.Delete(link)
            ' The symlink gives the line's port a ttyUSB name, which the search must list.
            Process.Start("ln", "-s " & line.Port & " " & link).WaitForExit()
            Try
                session.Click(session.Form.CmdSearchCom)
                Assert.Contains(link, session.Form.CmbPort.Items.Cast(Of String)())
                session.Form.CmbPort.SelectedItem = link
                session.Click(session.Form.CmdStart)
                ' Connecting is finished once Timer3 stops, and only then is the prompt expected
                ' in the serial text.
                Session.WaitFor(Function() Not session.Form.Timer3.Enabled)
                Assert.True(session.Form.TxtSerial.Text.Contains("HDBOX>"))
            Finally
                File.Delete(link)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Read_shows_the_box_settings_top_to_bottom()
        Using line As New BoxLine(boxEnv), session As New Session
            session.Connect(line)
            session.Click(session.Form.CmdRead)
            ' Read from TextBox5 down to TextBox1, the fields must match ipaddr, gatewayip,
            ' serverip, netmask and ethaddr in that order.
            Assert.Equal({"127.0.0.9", "127.0.0.8", "127.0.0.7", "255.255.0.0", "00:1e:b8:11:22:33"},
                         {session.Form.TextBox5.Text, session.Form.TextBox4.Text, session.Form.TextBox3.Text, session.Form.TextBox2.Text, session.Form.TextBox1.Text})
        End Using
    End Sub

    <Fact>
    Public Sub Write_saves_one_setting_on_the_box_and_reads_it_back()
        Using line As New BoxLine(boxEnv), session As New Session
            session.Connect(line)
            session.Form.TxtGateway.Text = "127.000.000.002"
            session.Click(session.Form.CmdReadGate)
            Session.WaitFor(Function() session.Form.TextBox4.Text <> "")
            Assert.Equal("127.0.0.2", session.Form.TextBox4.Text)
            ' The new gateway must be saved while ipaddr keeps its first value, so the write
            ' changes only one setting.
            Assert.Contains("gatewayip=127.0.0.2", line.SavedEnv("127.0.0.2"))
            Assert.Contains("ipaddr=127.0.0.9", line.SavedEnv())
        End Using
    End Sub

    <Fact>
    Public Sub Read_Mac_fills_the_mac_field()
        Using line As New BoxLine(boxEnv), session As New Session
            session.Connect(line)
            session.Click(session.Form.CmdMac)
            Assert.Equal("00:1e:b8:11:22:33", session.Form.TxtMac.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Saved_fields_come_back_at_the_next_start()
        ' A fresh Session must show the values saved by the previous one, so saving has to outlive
        ' the form.
        Using session As New Session
            session.Form.TxtIp.Text = "127.0.0.5"
            session.Form.TxtMac.Text = "00:1e:b8:00:00:05"
            session.Click(session.Form.CmdSave)
        End Using
        Using session As New Session
            Assert.Equal("127.0.0.5", session.Form.TxtIp.Text)
            Assert.Equal("00:1e:b8:00:00:05", session.Form.TxtMac.Text)
        End Using
    End Sub
End Class
