' A Windows Forms tool that talks to a device over a serial port. At start it loads two passwords
' from a text file. The user then picks a port and connects, sees incoming text, and sends short
' comma-separated commands. Timer3 fills the port list while disconnected; a successful connect
' stops Timer3 and starts Timer1, which polls the port and passes each chunk through readBuffer to
' DoUpdate. Disconnecting swaps the timers back. Button1's caption is the connection state the
' click handler switches on, and the command buttons write to whatever SerialPort1 currently
' holds.
Partial Public Class ADR4_Tool
    Inherits System.Windows.Forms.Form

    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label84 As System.Windows.Forms.Label

    ''' <summary>
    ''' True only after Open succeeded and IsOpen confirmed it; cleared at the start of the
    ''' disconnect branch.
    ''' </summary>
    Private comOpen As Boolean
    ''' <summary>
    ''' Records whether assigning the chosen port name succeeded; the Open attempt runs only when it
    ''' is True.
    ''' </summary>
    Private ComValid As Boolean
    ''' <summary>
    ''' Holds the latest chunk returned by ReadExisting; each Timer1 tick overwrites it before
    ''' DoUpdate reads it.
    ''' </summary>
    Private readBuffer As String
    Private Init As Integer
    Private Message As String
    ''' <summary>
    ''' Filled from the password file at load. ParameterPW is shown in TextBox17, and DiskPW in
    ''' TextBox18 only on the match below.
    ''' </summary>
    Private ParameterPW As String
    Private DiskPW As String

    ''' <summary>
    ''' Closes the port when the form closes, so it is released even if Disconnect was never
    ''' clicked.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.SerialPort1.Close()
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mystring As String
        Dim stringArr() As String
        Dim linestring() As String


        Try
            ' The relative name resolves against the current working directory. A missing file,
            ' fewer than three lines, or a line without a comma throws and lands in the Catch
            ' below. Fields assigned before the throw keep their values.
            mystring = My.Computer.FileSystem.ReadAllText("ADR4_Tool_Passwords.txt")
            MsgBox(mystring)
            linestring = Split(mystring, vbCrLf)

            ' The first line is skipped and lines two and three are each parsed as "name, value".
            ' The key at the start of a line picks the field, so the two lines may come in either
            ' order. For example, "Disk, ab c" sets DiskPW to "abc" because every space is
            ' removed. A line matching neither key sets nothing.
            stringArr = Split(linestring(1), ",")
            If stringArr(0).StartsWith("Parameters") Then
                ParameterPW = stringArr(1).Replace(" ", "")

            End If
            If stringArr(0).StartsWith("Disk") Then
                DiskPW = stringArr(1).Replace(" ", "")
            End If

            stringArr = Split(linestring(2), ",")
            If stringArr(0).StartsWith("Parameters") Then
                ParameterPW = stringArr(1).Replace(" ", "")
            End If
            If stringArr(0).StartsWith("Disk") Then
                DiskPW = stringArr(1).Replace(" ", "")
            End If

            ' The disk password is copied to TextBox18 only when it equals the literal in the
            ' comparison; otherwise TextBox18 is left as it was.
            TextBox17.Text = ParameterPW

            If (DiskPW = "DISK_PASSWORD_PLACEHOLDER") Then
                TextBox18.Text = DiskPW
            End If


        Catch
            MsgBox("No Password File Installed")
        End Try

        ' Connect stays disabled until Timer3 has listed at least one port name.
        Button1.Enabled = False
        Init = 0


        ToolTip1.SetToolTip(Button1, "Click to connect")
        ToolTip1.SetToolTip(Button4, "Click To Set Car ID")
        ToolTip1.SetToolTip(Button3, "Click To Set Track Name")
        ToolTip1.SetToolTip(Button2, "Click To Set Driver Name")
        ToolTip1.SetToolTip(Button21, "Click To generate accident")

    End Sub
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim PortOpenError As Exception
        Dim ComError As Exception
        Dim CloseError As Exception
        Init = 0
        ' The caption doubles as the connection state: "Connect" runs the open branch, and any
        ' other caption runs the disconnect branch.
        If (Button1.Text = "Connect") Then
            Try
                ' Setting PortName throws when nothing is selected or the port is already open.
                ' That clears ComValid and skips the Open attempt.
                Me.SerialPort1.PortName = (Me.ComboBox1.SelectedItem)
                ComValid = True
            Catch ComError
                ComValid = False
                MsgBox("COM Error" + ComError.Message)
            End Try


            If ComValid = True Then

                Try
                    Me.SerialPort1.Open()
                    comOpen = Me.SerialPort1.IsOpen
                Catch PortOpenError
                    comOpen = False
                    MsgBox("Error Open: " + PortOpenError.Message)
                End Try

                ' Only a confirmed open changes the caption and swaps the timers: port scanning
                ' stops and polling for incoming data starts.
                If comOpen Then
                    Button1.Text = "Disconnect"
                    Timer3.Enabled = False
                    Timer1.Enabled = True
                End If
            End If

        Else
            ' An exception here is reported, and the port is still closed and the timers swapped
            ' back, so a unit that was unplugged can be connected again.
            Try
                ' Polling stops before the port is shut, so no later Timer1 tick reads from it.
                ' DiscardInBuffer drops any bytes not yet read.
                comOpen = False
                Timer1.Enabled = False
                Me.SerialPort1.DiscardInBuffer()
            Catch CloseError
                MsgBox("Error Close: " + CloseError.Message)
            Finally
                Me.SerialPort1.Dispose()
                Me.SerialPort1.Close()
                Button1.Text = "Connect"
                Timer3.Enabled = True
            End Try

        End If
    End Sub
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        ' Only names not already listed are added, so repeated ticks create no duplicates. Names
        ' of ports that have disappeared stay in the list.
        For Each PortName As String In System.IO.Ports.SerialPort.GetPortNames()
            If Not ComboBox1.Items.Contains(PortName) Then ComboBox1.Items.Add(PortName)
        Next
        ' With an empty list Connect stays disabled; it is enabled as soon as one entry exists.
        Button1.Enabled = ComboBox1.Items.Count > 0
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim ReadError As Exception
        Try
            ' Reads only when bytes are waiting. ReadExisting returns whatever has arrived, so one
            ' chunk may hold part of a line or several lines.
            If Me.SerialPort1.BytesToRead > 0 Then
                readBuffer = Me.SerialPort1.ReadExisting()
                DoUpdate(sender, e)
            End If
        Catch ReadError
            ' A read failure stops polling but leaves the port open and the caption unchanged.
            ' Clicking Disconnect resets both.
            Timer1.Enabled = False
            MsgBox("Error Read: " + ReadError.Message)
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves four buttons and tells them apart by the sender reference. The three
    ''' named commands send a keyword, a comma and the text of TextBox5. For example, Button4 with
    ''' "12" in TextBox5 writes "CarID,12" followed by the port's NewLine. Writing while the port is
    ''' closed throws, and the Catch reports it.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click, Button3.Click, Button2.Click, Button21.Click
        Dim WriteError As Exception
        Try
            If sender Is Button4 Then Me.SerialPort1.WriteLine("CarID," + TextBox5.Text)
            If sender Is Button3 Then Me.SerialPort1.WriteLine("TrackName," + TextBox5.Text)
            If sender Is Button2 Then Me.SerialPort1.WriteLine("DriverName," + TextBox5.Text)
            If sender Is Button21 Then Me.SerialPort1.WriteLine("Accident")
        Catch WriteError
            MsgBox("Error Write: " + WriteError.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows received data by appending the raw chunk to TextBox1 without parsing it. Timer1_Tick
    ''' passes in sender and e, and this method does not read them.
    ''' </summary>
    Sub DoUpdate(ByVal sender As Object, ByVal e As System.EventArgs)


        Me.TextBox1.AppendText(Me.readBuffer)

    End Sub
End Class
