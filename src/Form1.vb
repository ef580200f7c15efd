' Runs a Windows Forms front end for a monitor device on a serial port. It finds a port or lets
' the user pick one, sends text commands that end in a carriage return, and shows the replies.
' Replies arrive on the serial thread through DataReceived, and ReceivedText sends them to each
' box whose Show flag is set. Each handler therefore sets the flags, clears the target box, writes
' a command and often calls wait, so the reply is in place before it is parsed. The settings box
' filled by the show command is shared state that several methods read by fixed line number.
Imports System.IO.Ports
Imports System.Management
Imports System.Globalization
Imports System.Text

Public Class Form1
    ''' <summary>
    ''' Line speed used for every open of SerialPort1, including the reopen during a firmware
    ''' update.
    ''' </summary>
    Private Const Baud = 115200
    Private MyPorts As Array
    ''' <summary>
    ''' Holds the DeviceID found by the WMI search in Form1_Load. While it stays unset,
    ''' ConnectButton uses the port chosen in PortComboBox instead.
    ''' </summary>
    Private SynergyPort As String = ""
    ''' <summary>
    ''' Commands are picked by position through GetValue, so reordering this array changes what
    ''' every handler sends. Entries ending in a space take an argument appended right after them,
    ''' as SetHeightButton does with the box text.
    ''' </summary>
    Private CMDs() As String = {"#show", "#size ", "#weight ", "#reset ", "#log ", "#upper ", "#set-dt ", "#get-dt ", "#86", "#version", "#update"}
    ''' <summary>
    ''' These flags choose which box ReceivedText fills. Handlers set them just before writing a
    ''' command so the reply lands in the box they will read.
    ''' </summary>
    Private ShowLog As Boolean = False
    Private ShowSettings As Boolean = True
    Private ShowdT As Boolean = False
    Private ShowVer As Boolean = False
    Private ChartShown As Boolean = False

    ''' <summary>
    ''' Matches the signature of ReceivedText so it can be marshalled to the UI thread through
    ''' Me.Invoke.
    ''' </summary>
    Delegate Sub SetTextCallback(ByVal [text] As String)

    Private Sub ConnectButton_Click(sender As Object, e As EventArgs) Handles ConnectButton.Click
        If SynergyPort = "" Then
            SerialPort1.PortName = PortComboBox.Text
        Else
            SerialPort1.PortName = SynergyPort
        End If

        Dim data As String
        Try
            SelectPortLabel.Visible = False
            SerialPort1.BaudRate = Baud
            SerialPort1.Open()
            PortComboBox.Visible = False
            ConnectButton.Visible = False
            DisconnectButton.Visible = True
            GetSettingsButton.Visible = True
            ShowSettingsBox.Visible = True
            SetHeightButton.Visible = True
            SetWeightButton.Visible = True
            VocalThresholdButton.Visible = True
            PetHeightBox.Visible = True
            PetWeightBox.Visible = True
            VocalThresholdBox.Visible = True
            ResetButton.Visible = True
            ShowLogButton.Visible = True
            MaxLabel.Visible = True
            Label3.Visible = True
            Label4.Visible = True
            Label5.Visible = True
            SetDateTimeButton.Visible = True
            DateText.Visible = True
            TimeText.Visible = True
            ShowSettings = True
            ShowLog = False
            ShowdT = False


            'Write command to Pet Monitor
            ShowSettingsBox.Clear()
            ' Only ShowSettings is set here, so the show reply goes to ShowSettingsBox during the
            ' one-second wait.
            SerialPort1.Write(CMDs.GetValue(0) & vbCr)
            wait(1)
            ShowSettings = False
            ShowLog = False
            ' The settings reply is already in its box, so the flags switch to the date-time
            ' buffer before GetDateTime sends its command.
            ShowdT = True

            GetDateTime()
            ShowdT = False

            data = ShowSettingsBox.Lines(0)
            PetHeightBox.Text = Trim(data.Substring(data.IndexOf(":") + 1, (data.Length - (data.IndexOf(":") + 1))))
            data = ShowSettingsBox.Lines(1)
            PetWeightBox.Text = Trim(data.Substring(data.IndexOf(":") + 1, (data.Length - (data.IndexOf(":") + 1))))
            data = ShowSettingsBox.Lines(4)
            VocalThresholdBox.Text = Trim(data.Substring(data.IndexOf(":") + 1, (data.Length - (data.IndexOf(":") + 1))))

            ShowLog = False
            ShowdT = False
            ShowSettings = False
            ShowVer = True
            MonitorVersion.Clear()
            SerialPort1.Write(CMDs.GetValue(9) & vbCr)
            wait(1)
            ShowVer = False
            ShowSettings = True

            'check for Synergy connected and get Version
            If MonitorVersion.Lines.Count = 1 Then
                ' A single non-empty reply line is taken as a version number and also enables
                ' firmware update. Any other line count falls back to version "1" in the title.
                If MonitorVersion.Text > "" Then
                    Me.Text = "Pet Monitor V2.00  -  Firmware Version: " & MonitorVersion.Text
                    UpdateButton.Visible = True
                End If
            Else
                Me.Text = "Pet Monitor V2.00  -  Firmware Version: " & "1"
            End If

        Catch ex As Exception

            ' A port that can't be opened or a reply that can't be read is shown. The app restarts
            ' to get back its first layout.
            MessageBox.Show("An error occurred with Synergy Serial Port: " & ex.Message)
            Application.Restart()
        End Try

    End Sub

    Private Sub DisconnectButton_Click(sender As Object, e As EventArgs) Handles DisconnectButton.Click
        ' Sends the command at index 8 before closing. The Show flags are left as they were.
        SerialPort1.Write(CMDs.GetValue(8) & vbCr)
        SerialPort1.Close()
        ConnectButton.Visible = True
        DisconnectButton.Visible = False
        GetSettingsButton.Visible = False
        ShowSettingsBox.Visible = False
        SetHeightButton.Visible = False
        SetWeightButton.Visible = False
        VocalThresholdButton.Visible = False
        PetHeightBox.Visible = False
        PetWeightBox.Visible = False
        VocalThresholdBox.Visible = False
        ResetButton.Visible = False
        ShowLogButton.Visible = False
        MaxLabel.Visible = False
        Label3.Visible = False
        Label4.Visible = False
        Label5.Visible = False
        SetDateTimeButton.Visible = False
        DateText.Visible = False
        TimeText.Visible = False
        UpdateButton.Visible = False

    End Sub

    ''' <summary>
    ''' Runs on a worker thread owned by SerialPort. ReadExisting returns whatever has arrived so
    ''' far, which may be only part of a reply.
    ''' </summary>
    Private Sub SerialPort1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        ReceivedText(SerialPort1.ReadExisting())

    End Sub

    ''' <summary>
    ''' Runs first on the serial thread and then again on the UI thread through Invoke, which blocks
    ''' until the UI thread takes the call. Each chunk goes to every box whose Show flag is set, so
    ''' the flags must be set before a command is written. A reply may come in several chunks, so the
    ''' settings, date-time and version boxes add each chunk and are cleared before their command.
    ''' </summary>
    Private Sub ReceivedText(ByVal [text] As String)

        'Handle data to Data Box

        If ShowLog = True Then
            If Me.DataLogBox.InvokeRequired Then
                Dim x As New SetTextCallback(AddressOf ReceivedText)
                Me.Invoke(x, New Object() {(text)})
            Else
                ' Setting SelectedText inserts at the caret rather than appending. After Clear the
                ' caret sits at the end, so chunks still build up in order.
                Me.DataLogBox.SelectedText = [text]


            End If
        End If

        'Handle data to Pet Monitor Box
        If ShowSettings = True Then
            If Me.ShowSettingsBox.InvokeRequired Then
                Dim x As New SetTextCallback(AddressOf ReceivedText)
                Me.Invoke(x, New Object() {(text)})
            Else
                Me.ShowSettingsBox.AppendText([text])

            End If
        End If

        'Handle data to Date-Time Box
        If ShowdT = True Then
            If Me.TempBufferBox.InvokeRequired Then
                Dim x As New SetTextCallback(AddressOf ReceivedText)
                Me.Invoke(x, New Object() {(text)})
            Else
                Me.TempBufferBox.AppendText([text])

            End If
        End If

        'Handle data Version Box
        If ShowVer = True Then
            If Me.MonitorVersion.InvokeRequired Then
                Dim x As New SetTextCallback(AddressOf ReceivedText)
                Me.Invoke(x, New Object() {(text)})
            Else
                Me.MonitorVersion.AppendText([text])

            End If
        End If
    End Sub

    Private Sub GetSettingsButton_Click(sender As Object, e As EventArgs) Handles GetSettingsButton.Click
        Dim data As String
        ShowSettings = True
        ShowLog = False
        ShowdT = False
        ShowSettingsBox.Clear()
        SerialPort1.Write(CMDs.GetValue(0) & vbCr)
        wait(1)

        ' Reads the reply only after the wait, since the chunks reach ShowSettingsBox through
        ' Invoke calls that DoEvents lets run.
        data = ShowSettingsBox.Lines(0)
        PetHeightBox.Text = Trim(data.Substring(data.IndexOf(":") + 1, (data.Length - (data.IndexOf(":") + 1))))
        data = ShowSettingsBox.Lines(1)
        PetWeightBox.Text = Trim(data.Substring(data.IndexOf(":") + 1, (data.Length - (data.IndexOf(":") + 1))))
        data = ShowSettingsBox.Lines(4)
        VocalThresholdBox.Text = Trim(data.Substring(data.IndexOf(":") + 1, (data.Length - (data.IndexOf(":") + 1))))
    End Sub

    Private Sub SetHeightButton_Click(sender As Object, e As EventArgs) Handles SetHeightButton.Click


        ' The set command is sent first, then a show. There is no wait, so ShowSettingsBox refills
        ' whenever the reply arrives, while the edit boxes keep what the user typed.
        SerialPort1.Write(CMDs.GetValue(1) & PetHeightBox.Text & vbCr)
        ShowSettings = True
        ShowLog = False
        ShowdT = False

        ShowSettingsBox.Clear()
        SerialPort1.Write(CMDs.GetValue(0) & vbCr)
    End Sub
    Private Sub SetWeightButton_Click(sender As Object, e As EventArgs) Handles SetWeightButton.Click


        SerialPort1.Write(CMDs.GetValue(2) & PetWeightBox.Text & vbCr)
        ShowSettings = True
        ShowLog = False
        ShowdT = False

        ShowSettingsBox.Clear()
        SerialPort1.Write(CMDs.GetValue(0) & vbCr)
    End Sub

    Private Sub ResetButton_Click(sender As Object, e As EventArgs) Handles ResetButton.Click

        ' Sends the same command index as ButtonExport. It then re-reads the settings and empties
        ' the log view.
        SerialPort1.Write(CMDs.GetValue(3) & vbCr)
        ShowSettings = True
        ShowLog = False
        ShowdT = False
        ShowSettingsBox.Clear()
        SerialPort1.Write(CMDs.GetValue(0) & vbCr)
        DataLogBox.Clear()

    End Sub

    Private Sub VocalThresholdButton_Click(sender As Object, e As EventArgs) Handles VocalThresholdButton.Click

        ' Values of 16384 or more are refused with a message, and nothing is sent.
        If CInt(VocalThresholdBox.Text) < 16384 Then

            SerialPort1.Write(CMDs.GetValue(5) & VocalThresholdBox.Text & vbCr)
            ShowSettings = True
            ShowLog = False
            ShowdT = False

            ShowSettingsBox.Clear()
            SerialPort1.Write(CMDs.GetValue(0) & vbCr)
        Else
            MsgBox("Invalid value: " & VocalThresholdBox.Text)
        End If

    End Sub
    Private Sub ShowLogButton_Click(sender As Object, e As EventArgs) Handles ShowLogButton.Click
        DisconnectButton.Visible = False
        GetSettingsButton.Visible = False
        ShowSettingsBox.Visible = False
        SetHeightButton.Visible = False
        SetWeightButton.Visible = False
        VocalThresholdButton.Visible = False
        PetHeightBox.Visible = False
        PetWeightBox.Visible = False
        VocalThresholdBox.Visible = False
        ResetButton.Visible = False
        ShowLogButton.Visible = False
        ChartButton.Visible = True
        MaxLabel.Visible = False
        ShowLog = True
        ShowSettings = False
        ShowdT = False
        UpdateButton.Visible = False
        DataLogBox.Clear()
        DataLogBox.Visible = True
        CloseButton.Visible = True
        ButtonExport.Visible = True
        LogHeaderBox.Text = "Steps:                  Bark #:                        Date:            Time:"
        LogHeaderBox.Visible = True
        Label3.Visible = False
        Label4.Visible = False
        Label5.Visible = False
        SetDateTimeButton.Visible = False
        DateText.Visible = False
        TimeText.Visible = False
        ' The log reply goes only to DataLogBox. AnalyzeData runs after two seconds and reads the
        ' show reply still held in ShowSettingsBox.
        SerialPort1.Write(CMDs.GetValue(4) & vbCr)
        wait(2)
        AnalyzeData()

    End Sub

    Private Sub AnalyzeData()
        Dim data As String
        Dim StepTotal As UInt64
        Dim LoggedBarks As UInt64 = 0
        Dim LoggedSteps As UInt64 = 0

        Dim BarkCount As UInt64
        Dim TotalLines As UInt64
        Dim adjSteps As UInt64
        Dim adjBarks As UInt64
        ' Kept when the log is empty, so the extra line then carries this fixed stamp.
        Dim LastDate As String = "11/01/2018 00:00:00"


        data = ShowSettingsBox.Lines(2)
        StepTotal = CInt(data.Substring(data.IndexOf(":") + 1, (data.Length - (data.IndexOf(":") + 1))))
        data = ShowSettingsBox.Lines(3)
        BarkCount = CInt(data.Substring(data.IndexOf(":") + 1, (data.Length - (data.IndexOf(":") + 1))))

        If DataLogBox.Lines.Count > 0 Then
            ' The loop stops one line short of the end. A log ending in a line break has an empty
            ' last line, and the line appended below ends in vbCrLf to keep that shape.
            TotalLines = DataLogBox.Lines.Count - 1

            For i As UInt64 = 0 To TotalLines - 1
                data = DataLogBox.Lines(i)
                ' Columns are fixed: steps in 0–3, barks in 24–31 and the stamp from 52 to the
                ' end. These match the line built below, where 4 digits plus 20 spaces start the
                ' barks at 24, and 8 more digits plus 20 spaces start the stamp at 52.
                LoggedBarks = LoggedBarks + CInt(data.Substring(24, 8))
                LoggedSteps = LoggedSteps + CInt(data.Substring(0, 4))
                LastDate = data.Substring(52, data.Length - 52)
                ' ParseExact throws on a stamp that doesn't match this format, and nothing here
                ' catches it.
                Dim stamp As DateTime = DateTime.ParseExact(LastDate, "MM/dd/yyyy HH:mm:ss", Nothing)
                LastDate = stamp.ToString("MM/dd/yyy HH:mm:ss")
            Next
            adjSteps = StepTotal - LoggedSteps
            adjBarks = BarkCount - LoggedBarks
        Else
            adjSteps = StepTotal
            adjBarks = BarkCount
        End If
        ' The line is added only when at least one remainder is above zero.
        If adjBarks > 0 Or adjSteps > 0 Then
            Dim adjLine = adjSteps.ToString("0000") + "                    " + adjBarks.ToString("00000000") + "                    " + LastDate + vbCrLf
            DataLogBox.AppendText(adjLine)
        End If

    End Sub

    ''' <summary>
    ''' Waits about the given number of seconds. The loop runs seconds*100+1 times, 10 ms each.
    ''' DoEvents keeps the UI thread pumping so Invoke calls from the serial thread can complete and
    ''' fill the boxes meanwhile.
    ''' </summary>
    Private Sub wait(ByVal seconds As Integer)
        Me.Cursor = Cursors.WaitCursor
        For i As Integer = 0 To seconds * 100
            Threading.Thread.Sleep(10)
            Application.DoEvents()
        Next
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        DataLogBox.Visible = False
        CloseButton.Visible = False
        DisconnectButton.Visible = True
        GetSettingsButton.Visible = True
        ShowSettingsBox.Visible = True
        SetHeightButton.Visible = True
        SetWeightButton.Visible = True
        VocalThresholdButton.Visible = True
        PetHeightBox.Visible = True
        PetWeightBox.Visible = True
        VocalThresholdBox.Visible = True
        ResetButton.Visible = True
        ShowLogButton.Visible = True
        ShowLog = False
        LogHeaderBox.Visible = False
        ButtonExport.Visible = False
        Chart1.Visible = False
        ChartButton.Visible = False
        ChartCloseButton.Visible = False
        MaxLabel.Visible = True
        Label3.Visible = True
        Label4.Visible = True
        Label5.Visible = True
        SetDateTimeButton.Visible = True
        DateText.Visible = True
        TimeText.Visible = True

        ' Unlike ConnectButton, which shows the update button for any single-line version reply,
        ' this shows it only for the exact text "2.00".
        If MonitorVersion.Text = "2.00" Then
            UpdateButton.Visible = True
        End If
    End Sub

    Private Sub ButtonExport_Click(sender As Object, e As EventArgs) Handles ButtonExport.Click
        ' The relative name resolves against the current working directory. AppendAllText creates
        ' the file if needed, and each export adds another header row and its lines to the same
        ' file.
        Dim FileName As String = "Pet_Monitor_Log.csv"

        Dim time As String
        Dim data As String
        Dim steps As String
        Dim barks As String
        Dim TotalLines As UInt64
        Dim stamp As DateTime

        If DataLogBox.Lines.Count > 0 Then

            TotalLines = DataLogBox.Lines.Count - 1
            Dim OutputString As String = "Date,Time,Steps,Barks" + Environment.NewLine
            System.IO.File.AppendAllText(FileName, OutputString, Encoding.UTF8)

            For i As UInt64 = 0 To TotalLines - 1
                data = DataLogBox.Lines(i)
                ' Uses the same fixed columns as AnalyzeData, so steps and barks keep their
                ' leading zeros in the CSV.
                barks = data.Substring(24, 8)
                steps = data.Substring(0, 4)

                time = data.Substring(52, data.Length - 52)
                stamp = DateTime.ParseExact(time, "MM/dd/yyyy HH:mm:ss", Nothing)
                time = stamp.ToString("HH:mm:ss")
                Dim logDate As String = stamp.ToString("MM/dd/yyyy")

                OutputString = logDate + "," + time + "," + steps + "," + barks + Environment.NewLine
                System.IO.File.AppendAllText(FileName, OutputString, Encoding.UTF8)

            Next
        End If
        ShowLog = False
        ShowdT = False
        ShowSettings = True

        ' After export the device is sent the command at index 3 and asked for its settings again,
        ' and the log view is emptied.
        SerialPort1.Write(CMDs.GetValue(3) & vbCr)
        ShowSettingsBox.Clear()
        SerialPort1.Write(CMDs.GetValue(0) & vbCr)

        DataLogBox.Clear()
        ButtonExport.Visible = False
        ChartButton.Visible = False
        ChartCloseButton.Visible = False

    End Sub

    Private Sub ChartButton_Click(sender As Object, e As EventArgs) Handles ChartButton.Click
        'Display Chart
        Chart1.Visible = True
        ChartCloseButton.Visible = True
        ChartButton.Visible = False
        DataLogBox.Visible = False
        LogHeaderBox.Visible = False
        CloseButton.Visible = False
        ButtonExport.Visible = False

        Dim data As String
        Dim Steps As String
        Dim barks As String
        Dim time As String
        Dim stamp As Date
        If DataLogBox.Lines.Count > 0 Then

            ' Both series are cleared first, so reopening the chart does not add duplicate points.
            Chart1.Series("Barks").Points.Clear()
            Chart1.Series("Steps").Points.Clear()
            Dim TotalLines As UInt64 = DataLogBox.Lines.Count - 1


            For i As UInt64 = 0 To TotalLines - 1
                data = DataLogBox.Lines(i)
                barks = data.Substring(24, 8)
                Steps = data.Substring(0, 4)
                time = data.Substring(52, data.Length - 52)
                stamp = DateTime.ParseExact(time, "MM/dd/yyyy HH:mm:ss", Nothing)
                time = stamp.ToString("MM/dd/yyyy HH:mm:ss")
                ' X values are the reformatted stamp strings, and Y values are the zero-padded
                ' column text from the log line.
                Chart1.Series("Barks").Points.AddXY(time, barks)
                Chart1.Series("Steps").Points.AddXY(time, Steps)
            Next

        End If

    End Sub

    Private Sub ChartCloseButton_Click(sender As Object, e As EventArgs) Handles ChartCloseButton.Click
        ' Close chart
        Chart1.Visible = False

        ' Resets the zoom on both axes of the first chart area so the next opening starts
        ' unzoomed.
        Chart1.ChartAreas(0).Axes(0).ScaleView.ZoomReset(0)
        Chart1.ChartAreas(0).Axes(1).ScaleView.ZoomReset(0)

        ChartCloseButton.Visible = False
        ChartButton.Visible = True
        DataLogBox.Visible = True
        LogHeaderBox.Visible = True
        CloseButton.Visible = True
        ButtonExport.Visible = True

    End Sub

    ''' <summary>
    ''' Called only from ConnectButton inside its Try, so a missing or malformed reply makes the app
    ''' restart there.
    ''' </summary>
    Private Sub GetDateTime()
        TempBufferBox.Clear()
        SerialPort1.Write(CMDs.GetValue(7) & vbCr)
        wait(1)
        ' The first reply line is expected to hold "MM/dd/yyyy HH:mm:ss". The date is taken from
        ' characters 0–9 and the time from 11–18, with a space at 10.
        Dim data As String = TempBufferBox.Lines(0).Substring(0, 10)
        Dim stamp As DateTime
        stamp = DateTime.ParseExact(data, "MM/dd/yyyy", Nothing)
        DateText.Text = stamp.ToString("MM/dd/yyyy")
        data = TempBufferBox.Lines(0).Substring(11, 8)
        stamp = DateTime.ParseExact(data, "HH:mm:ss", Nothing)
        TimeText.Text = stamp.ToString("HH:mm:ss")

    End Sub
    Private Sub SetDateTimeButton_Click(sender As Object, e As EventArgs) Handles SetDateTimeButton.Click
        ' Date and time are parsed with the invariant culture. Text that matches no listed format
        ' is sent exactly as typed.
        Dim DateFormats() As String = {"M/d/yyyy", "MM/d/yyyy", "MM/dd/yyyy", "M/dd/yyyy"}
        Dim TimeFormats() As String = {"H:m:s", "H:mm:s", "H:m:ss", "H:mm:ss", "HH:mm:ss", "HH:m:s", "HH:mm:s", "HH:m:ss", "H:m:s AM", "H:mm:s AM", "H:m:ss AM", "H:mm:ss AM", "HH:mm:ss AM", "HH:m:s AM", "HH:mm:s AM", "HH:m:ss AM", "H:m:s am", "H:mm:s am", "H:m:ss am", "H:mm:ss am", "HH:mm:ss am", "HH:m:s am", "HH:mm:s am", "HH:m:ss am", "H:m:s PM", "H:mm:s PM", "H:m:ss PM", "H:mm:ss PM", "HH:mm:ss PM", "HH:m:s PM", "HH:mm:s PM", "HH:m:ss PM", "H:m:s pm", "H:mm:s pm", "H:m:ss pm", "H:mm:ss pm", "HH:mm:ss pm", "HH:m:s pm", "HH:mm:s pm", "HH:m:ss pm", "H:m:s A", "H:mm:s A", "H:m:ss A", "H:mm:ss A", "HH:mm:ss A", "HH:m:s A", "HH:mm:s A", "HH:m:ss A", "H:m:s a", "H:mm:s a", "H:m:ss a", "H:mm:ss a", "HH:mm:ss a", "HH:m:s a", "HH:mm:s a", "HH:m:ss a", "H:m:s PM", "H:mm:s P", "H:m:ss P", "H:mm:ss P", "HH:mm:ss P", "HH:m:s P", "HH:mm:s P", "HH:m:ss P", "H:m:s p", "H:mm:s p", "H:m:ss p", "H:mm:ss p", "HH:mm:ss p", "HH:m:s p", "HH:mm:s p", "HH:m:ss p"}


        Dim PM As Short
        Dim provider As CultureInfo = CultureInfo.InvariantCulture
        Dim dateresult As DateTime
        If DateTime.TryParseExact(DateText.Text, DateFormats, provider,
            DateTimeStyles.None, dateresult) Then
            DateText.Text = dateresult.ToString("MM/dd/yyyy")
        End If

        ' A "p" or "P" after the first character adds 12 to the hour and rebuilds the text. For
        ' example, "3:15:00 PM" has its colon at 1 and length 10, so the result is "15" plus
        ' Substring(1, 8), giving "15:15:00 P". That text then matches "HH:mm:ss P" below.
        If TimeText.Text.IndexOf("p") > 0 Or TimeText.Text.IndexOf("P") > 0 Then
            PM = Convert.ToInt16(TimeText.Text.Substring(0, TimeText.Text.IndexOf(":")))
            PM = PM + 12
            TimeText.Text = (Convert.ToString(PM) + TimeText.Text.Substring(TimeText.Text.IndexOf(":"), TimeText.Text.Length - 2))
        End If

        If DateTime.TryParseExact(TimeText.Text, TimeFormats, provider,
            DateTimeStyles.None, dateresult) Then
            TimeText.Text = dateresult.ToString("HH:mm:ss")
        End If


        ' The date and time go to the device in one command, separated by a space.
        SerialPort1.Write(CMDs.GetValue(6) & DateText.Text & " " & TimeText.Text & vbCr)
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MyPorts = SerialPort.GetPortNames()
        PortComboBox.Items.AddRange(MyPorts)
        Try
            ' Any serial port whose WMI Name contains the searched text is taken for connection.
            ' If several match, the last one wins.
            Dim searcher As New ManagementObjectSearcher("root\cimv2", "SELECT * FROM Win32_SerialPort")
            For Each item As ManagementObject In searcher.Get()
                Dim desc As Object = item("Name")
                If desc.Contains("Synergy") Then
                    SynergyPort = item("DeviceID")
                End If
            Next
        Catch err As ManagementException
            MessageBox.Show("An error occurred while querying for WMI data: " & err.Message)
        End Try
        ' With no match, the user must choose a port, and ConnectButton stays hidden until
        ' PortComboBox has a selection.
        If SynergyPort = "" Then
            PortComboBox.Visible = True
            ConnectButton.Visible = False
            SelectPortLabel.Visible = True
            RescanButton.Visible = True
        End If

    End Sub

    Private Sub PortComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PortComboBox.SelectedIndexChanged
        If PortComboBox.SelectedIndex >= 0 Then
            ConnectButton.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Sends the file's lines one by one as firmware records, then restarts the app to return to
    ''' its first layout.
    ''' </summary>
    Private Sub UpdateButton_Click(sender As Object, e As EventArgs) Handles UpdateButton.Click
        ' Dialog box for DB File
        Dim myBrowser As OpenFileDialog = New OpenFileDialog()

        myBrowser.Title = "Please select a DB file"
        myBrowser.InitialDirectory = "C:\Pet Monitor"
        myBrowser.Filter = "Motorola S-Records|*.srec"


        If myBrowser.ShowDialog = DialogResult.OK Then
            MonitorVersion.Text = ".Programming."
            MonitorVersion.ForeColor = Color.Red
            MonitorVersion.Visible = True
            MonitorVersion.UseWaitCursor = True
            ' After the command, the port is closed for two seconds and reopened before any
            ' records are sent.
            SerialPort1.Write(CMDs.GetValue(10) & vbCr)
            SerialPort1.Close()
            wait(2)
            SerialPort1.Open()

            For Each line As String In System.IO.File.ReadLines(myBrowser.FileName)
                ' Each file line is written with a carriage return, the same terminator the
                ' commands use. No reply is read between lines.
                SerialPort1.Write(line & vbCr)
            Next
            SerialPort1.Close()
            wait(4)
            Application.Restart()


        End If

    End Sub

    Private Sub RescanButton_Click(sender As Object, e As EventArgs) Handles RescanButton.Click
        ' Restarting re-runs Form1_Load, which repeats the port listing and the WMI search.
        Application.Restart()
    End Sub

End Class
