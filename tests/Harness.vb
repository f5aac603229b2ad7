Imports System.Reflection

' The box stand-in (stubs/Box) on a pty made by socat, as the start command runs it.
Friend Class BoxLine
    Implements IDisposable
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "valvania-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As String = Path.Combine(Folder, "tty")
    ReadOnly socat As Process

    ' savedEnv: lines of the environment the box starts with; original: the original loader.
    Sub New(Optional ByVal savedEnv As String = Nothing, Optional ByVal original As Boolean = False)
        Directory.CreateDirectory(Folder)
        If savedEnv IsNot Nothing Then File.WriteAllText(Path.Combine(Folder, "env.txt"), savedEnv)
        Dim box As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Box.exe")
        socat = Process.Start("socat", "PTY,link=" & Port & ",raw,echo=0 ""EXEC:mono " & box & " " & Folder & " 3" & If(original, " original", "") & """")
        Session.WaitFor(Function() File.Exists(Port), 10)
    End Sub

    Function Flash(ByVal address As Long, ByVal length As Integer) As Byte()
        Return Memory("flash.bin", address - &HA0000000L, length)
    End Function

    Function Ram(ByVal address As Long, ByVal length As Integer) As Byte()
        Return Memory("ram.bin", address - &HA4000000L, length)
    End Function

    Private Function Memory(ByVal name As String, ByVal offset As Long, ByVal length As Integer) As Byte()
        Dim data(length - 1) As Byte
        Using file As New FileStream(Path.Combine(Folder, name), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            file.Position = offset
            file.Read(data, 0, length)
        End Using
        Return data
    End Function

    ' The environment the box saved with saveenv, once it holds text: some flows end before
    ' the box has answered their last saveenv.
    Function SavedEnv(Optional ByVal text As String = "") As String
        Dim saved As String = Path.Combine(Folder, "env.txt")
        Session.WaitFor(Function() File.Exists(saved) AndAlso File.ReadAllText(saved).Contains(text), 10)
        Return File.ReadAllText(saved)
    End Function

    Sub PutOnUsb(ByVal name As String, ByVal data() As Byte)
        Directory.CreateDirectory(Path.Combine(Folder, "usb"))
        File.WriteAllBytes(Path.Combine(Folder, "usb", name), data)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        socat.Kill()
        socat.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub
End Class

' Runs Frmmain as a user does: typed fields, buttons clicked on their tab, message boxes closed
' and read, file dialogs answered with FileName.
Friend Class Session
    Implements IDisposable
    Public ReadOnly Form As New Frmmain
    Public ReadOnly Messages As New List(Of String)
    Public FileName As String
    ReadOnly answered As New HashSet(Of Form)
    Dim watching As Boolean = True

    Shared Sub New()
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
    End Sub

    Sub New()
        Form.Show()
        Dim thread As New Threading.Thread(AddressOf Watch)
        thread.IsBackground = True
        thread.Start()
    End Sub

    ' The image files that the program sends from its folder.
    Shared Function ProgramFile(ByVal name As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(Frmmain).Assembly.Location), name)
    End Function

    ' Random bytes; a flasher that the box's bootm runs starts with the image magic.
    Shared Function Image(ByVal length As Integer, Optional ByVal flasher As Boolean = False) As Byte()
        Dim data(length - 1) As Byte
        Call New Random(length).NextBytes(data)
        If flasher Then Array.Copy(New Byte() {&H27, &H5, &H19, &H56}, data, 4)
        Return data
    End Function

    ' Each dialog that the program opens is answered once, on its own thread.
    Private Sub Watch()
        Do While watching
            Threading.Thread.Sleep(100)
            Try
                For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot Form).ToArray()
                    dialog.BeginInvoke(New Action(Of Form)(AddressOf Answer_dialog), dialog)
                Next
            Catch ex As Exception
            End Try
        Loop
    End Sub

    Private Sub Answer_dialog(ByVal dialog As Form)
        If Not answered.Add(dialog) Then Exit Sub
        Dim text As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If text IsNot Nothing Then
            Messages.Add(text.GetValue(dialog))
            dialog.DialogResult = DialogResult.Yes
        Else
            Dim controls As List(Of Control) = All(dialog)
            Dim label As Control = controls.First(Function(c) c.Text = "File name:")
            controls.First(Function(c) c.GetType() Is GetType(ComboBox) And Math.Abs(c.Top - label.Top) < 10).Text = FileName
            controls.OfType(Of Button)().First(Function(b) b.Text = "Save" Or b.Text = "Open").PerformClick()
        End If
    End Sub

    Private Shared Function All(ByVal parent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each child As Control In parent.Controls
            found.Add(child)
            found.AddRange(All(child))
        Next
        Return found
    End Function

    Shared Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > deadline Then Throw New TimeoutException()
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ' The control's tab is shown first, and the control takes the focus, as with a mouse click. A
    ' click that is still running after the deadline fails the test instead of hanging it.
    Sub Click(ByVal button As Control, Optional ByVal deadline As Integer = 600)
        Dim page As Control = button.Parent
        Do Until page Is Nothing OrElse TypeOf page Is TabPage
            page = page.Parent
        Loop
        If page IsNot Nothing Then Form.TabControl1.SelectedTab = page
        Assert.True(button.Enabled, button.Name & " is disabled")
        button.Focus()
        Using timer As New Windows.Forms.Timer With {.Interval = deadline * 1000}
            AddHandler timer.Tick, Sub() Throw New TimeoutException(button.Name & " still running")
            timer.Start()
            CType(button, IButtonControl).PerformClick()
        End Using
    End Sub

    ' A click on a control that has no PerformClick, such as the tab strip or a picture.
    Shared Sub RaiseClick(ByVal control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ' The box's own addresses are this machine's.
    Sub Connect(ByVal line As BoxLine)
        Form.TxtIp.Text = "127.0.0.1"
        Form.TxtServerip.Text = "127.0.0.1"
        Form.TxtGateway.Text = "127.0.0.1"
        Form.TxtSubmask.Text = "255.0.0.0"
        Form.CmbPort.Text = line.Port
        Click(Form.CmdStart)
        WaitFor(Function() Not Form.Timer3.Enabled)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        watching = False
        GetType(Frmmain).GetMethod("Disconnect", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, Nothing)
        Form.Dispose()
    End Sub
End Class

' A desktop opener (xdg-open) first on PATH that notes what it is asked to open.
Friend Class Opener
    Implements IDisposable
    ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "opener-" & Guid.NewGuid().ToString("N"))
    ReadOnly searchPath As String = Environment.GetEnvironmentVariable("PATH")

    Sub New()
        Directory.CreateDirectory(folder)
        File.WriteAllText(IO.Path.Combine(folder, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > """ & folder & "/opened""" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(folder, "xdg-open")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", folder & ":" & searchPath)
    End Sub

    Function Opened() As String
        Session.WaitFor(Function() File.Exists(IO.Path.Combine(folder, "opened")), 10)
        Return File.ReadAllText(IO.Path.Combine(folder, "opened"))
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PATH", searchPath)
        Directory.Delete(folder, True)
    End Sub
End Class
