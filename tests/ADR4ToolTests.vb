''' <summary>
''' Drives the ADR4_Tool form end to end from xUnit, against the serial port named by the ADR4_PORT
''' environment variable. Each test starts with ShowTool, which moves to a new empty temporary
''' folder, may write the password file, starts the Closer timer and shows the form. The test then
''' clicks buttons and polls the form with WaitFor. Closer_Tick closes every form other than Tool
''' and counts it in Dialogs, so the Dialogs assertions count the message boxes the form raised.
''' Dispose releases the timer and the form.
''' </summary>
Public Class ADR4ToolTests
    Implements IDisposable

    ''' <summary>
    ''' Nothing when the variable is unset, so every test that calls Connect needs it to name a port
    ''' that Timer3 lists.
    ''' </summary>
    Private ReadOnly Port As String = Environment.GetEnvironmentVariable("ADR4_PORT")
    Private WithEvents Closer As Timer
    Private Tool As ADR4_Tool
    ''' <summary>
    ''' Never reset, which holds only because xUnit creates a new instance of this class for each
    ''' test.
    ''' </summary>
    Private Dialogs As Integer

    ' Shows the form as the program does, from a fresh working folder; Closer answers each MsgBox.
    Private Sub ShowTool(ByVal PasswordFile As String)
        ' A random new folder per test keeps a password file written by one test from being read
        ' by another, since the file is written by relative name.
        System.IO.Directory.SetCurrentDirectory(System.IO.Directory.CreateDirectory(System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName())).FullName)
        If PasswordFile IsNot Nothing Then System.IO.File.WriteAllText("ADR4_Tool_Passwords.txt", PasswordFile)
        ' A WinForms timer still ticks inside a modal MsgBox loop, so a box raised during Load or
        ' a click gets closed within about 100 ms.
        Closer = New Timer With {.Interval = 100, .Enabled = True}
        Tool = New ADR4_Tool()
        Tool.Show()
    End Sub

    Private Sub Closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Closer.Tick
        ' ToList takes a snapshot first, because closing a form changes OpenForms while it is
        ' being enumerated.
        For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Both statements after Then belong to the single-line If, so only forms other than
            ' Tool are counted.
            If Dialog IsNot Tool Then Dialog.Close() : Dialogs += 1
        Next
    End Sub

    Private Sub WaitFor(ByVal Condition As Func(Of Boolean))
        Dim Deadline As Date = Now.AddSeconds(10)
        ' Pumps messages between checks so timer ticks and serial data handlers run on this
        ' thread, for at most 10 seconds.
        While Not Condition() AndAlso Now < Deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' Checks once more so that a timeout fails the test instead of falling through.
        Assert.True(Condition())
    End Sub

    Private Sub Connect()
        ' Button1 is expected to stay disabled until Timer3 has listed the ports.
        WaitFor(Function() Tool.Button1.Enabled)
        Tool.ComboBox1.SelectedItem = Port
        Tool.Button1.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Closer?.Dispose()
        Tool?.Dispose()
    End Sub

    <Fact>
    Public Sub Program_StartsWithItsMainWindow()
        ' A process still running after 5 seconds is taken to mean the form started and neither
        ' exited nor crashed.
        Using Program As Process = Process.Start("mono", GetType(ADR4_Tool).Assembly.Location)
            Assert.False(Program.WaitForExit(5000))
            Program.Kill()
        End Using
    End Sub

    ''' <summary>
    ''' In the first row, "ab c" is expected to show as "abc". In the second, a Disk line that comes
    ''' after Parameters leaves TextBox18 empty. With no file, both boxes stay empty.
    ''' </summary>
    <Theory>
    <InlineData("x" & vbCrLf & "Disk, DISK_PASSWORD_PLACEHOLDER" & vbCrLf & "Parameters, ab c", "abc", "DISK_PASSWORD_PLACEHOLDER")>
    <InlineData("x" & vbCrLf & "Parameters, abc" & vbCrLf & "Disk, other", "abc", "")>
    <InlineData(Nothing, "", "")>
    Public Sub Form1_Load_ReadsPasswordFile(ByVal PasswordFile As String, ByVal Parameters As String, ByVal Disk As String)
        ShowTool(PasswordFile)
        Assert.Equal(1, Dialogs)
        Assert.Equal(Parameters, Tool.TextBox17.Text)
        Assert.Equal(Disk, Tool.TextBox18.Text)
        Assert.False(Tool.Button1.Enabled)
    End Sub

    <Fact>
    Public Sub Timer3_ListsPortsAndEnablesButton1()
        ShowTool(Nothing)
        WaitFor(Function() Tool.ComboBox1.Items.Contains(Port))
        Assert.True(Tool.Button1.Enabled)
    End Sub

    <Fact>
    Public Sub Button1_WithNoPortChosen_ReportsComError()
        ShowTool(Nothing)
        WaitFor(Function() Tool.Button1.Enabled)
        Tool.Button1.PerformClick()
        ' One box from loading plus one for the failed open with no port chosen gives 2.
        Assert.Equal(2, Dialogs)
        Assert.Equal("Connect", Tool.Button1.Text)
    End Sub

    <Fact>
    Public Sub Button1_Connects_AndReceivedDataIsLogged()
        ShowTool(Nothing)
        Connect()
        Assert.Equal("Disconnect", Tool.Button1.Text)
        Assert.True(Tool.Timer1.Enabled)
        Assert.False(Tool.Timer3.Enabled)
        Tool.SerialPort1.Write("from the unit")
        WaitFor(Function() Tool.TextBox1.Text = "from the unit")
    End Sub

    <Fact>
    Public Sub Button1_Disconnects_AndConnectsAgain()
        ShowTool(Nothing)
        Connect()
        Tool.Button1.PerformClick()
        Assert.Equal("Connect", Tool.Button1.Text)
        Assert.False(Tool.Timer1.Enabled)
        Assert.True(Tool.Timer3.Enabled)
        Tool.Button1.PerformClick()
        Assert.Equal("Disconnect", Tool.Button1.Text)
    End Sub

    <Fact>
    Public Sub Button1_Disconnects_AfterTheUnitIsUnplugged()
        ShowTool(Nothing)
        Dim Unplugged As String = System.IO.Path.GetFullPath("ttyUSB")
        ' socat creates a pseudo-terminal at Unplugged and echoes input back. Killing it later
        ' imitates unplugging the unit.
        Using Unit As Process = Process.Start("socat", "pty,raw,echo=0,link=" + Unplugged + " PIPE")
            WaitFor(Function() System.IO.File.Exists(Unplugged))
            Tool.ComboBox1.Items.Add(Unplugged)
            WaitFor(Function() Tool.Button1.Enabled)
            Tool.ComboBox1.SelectedItem = Unplugged
            Tool.Button1.PerformClick()
            Unit.Kill()
        End Using
        ' The second box is the form reporting the lost port, and the Disconnect click then raises
        ' the third.
        WaitFor(Function() Dialogs = 2)
        Assert.False(Tool.Timer1.Enabled)
        Tool.Button1.PerformClick()
        Assert.Equal(3, Dialogs)
        Assert.False(Tool.SerialPort1.IsOpen)
        Assert.Equal("Connect", Tool.Button1.Text)
        Assert.True(Tool.Timer3.Enabled)
    End Sub

    <Fact>
    Public Sub Form1_FormClosing_ReleasesPort()
        ShowTool(Nothing)
        Connect()
        Dim OpenWhenClosed As Boolean = True
        ' Reads IsOpen after FormClosing has run. It starts as True, so the test also fails if
        ' FormClosed never fires.
        AddHandler Tool.FormClosed, Sub() OpenWhenClosed = Tool.SerialPort1.IsOpen
        Tool.Close()
        Assert.False(OpenWhenClosed)
    End Sub

    <Fact>
    Public Sub CommandButtons_SendTheirLines_AndReportWhenDisconnected()
        ShowTool(Nothing)
        Tool.Button21.PerformClick()
        Assert.Equal(2, Dialogs)
        Connect()
        Tool.TextBox5.Text = "42"
        ' The port echoes what is written, so the click order sets the expected order of lines.
        ' The first three lines carry TextBox5's "42".
        For Each CommandButton As Button In {Tool.Button4, Tool.Button3, Tool.Button2, Tool.Button21}
            CommandButton.PerformClick()
        Next
        WaitFor(Function() Tool.TextBox1.Text = "CarID,42" & vbLf & "TrackName,42" & vbLf & "DriverName,42" & vbLf & "Accident" & vbLf)
    End Sub
End Class
