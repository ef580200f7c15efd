' Stand-in for the Synergy pet monitor board, which can't be had here. It speaks the board's serial
' protocol on standard input and output (commands end in CR; start-device.sh puts it behind a pty)
' and keeps the board's state in memory, starting from the state file named on the command line:
' height, weight, vocal (upper) threshold, step and bark totals, the logged rows and the clock.
' Each line of a reply is written on its own, 20 ms after the one before, so that the program gets
' a reply over several reads, as from a real serial port; each command is reported on standard error.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Module Board
    Private Const Stamp = "MM/dd/yyyy HH:mm:ss"
    Private Height, Weight, Upper, StepTotal, BarkTotal As Long
    Private ReadOnly Rows As New List(Of String)
    Private ClockSet As DateTime = DateTime.Now
    Private ClockSetAt As DateTime = DateTime.Now
    Private Output As Stream

    ' Firmware update: the S-records taken since #update and the data they program, by address.
    Private Updating As Boolean
    Private Records, ChecksumErrors As Integer
    Private ReadOnly Programmed As New SortedDictionary(Of Long, Byte())

    Sub Main(args() As String)
        LoadState(args(0))
        Console.Error.WriteLine("board ready, state from " & args(0))
        Output = Console.OpenStandardOutput()
        Dim input As Stream = Console.OpenStandardInput()
        Dim line As New StringBuilder
        Do
            Dim b As Integer = input.ReadByte()
            If b < 0 Then Exit Do
            If b = 13 OrElse b = 10 Then
                If line.Length > 0 Then Take(line.ToString().Trim())
                line.Clear()
            Else
                line.Append(ChrW(b))
            End If
        Loop
    End Sub

    Private Sub LoadState(file As String)
        For Each entry As String In IO.File.ReadAllLines(file)
            Dim colon As Integer = entry.IndexOf(":")
            If colon < 0 Then Continue For
            Dim value As String = entry.Substring(colon + 1).Trim()
            Select Case entry.Substring(0, colon).Trim()
                Case "Height" : Height = CLng(value)
                Case "Weight" : Weight = CLng(value)
                Case "Steps" : StepTotal = CLng(value)
                Case "Barks" : BarkTotal = CLng(value)
                Case "Vocal Threshold" : Upper = CLng(value)
                Case "Log"
                    Dim fields() As String = value.Split(New Char() {" "c}, 3, StringSplitOptions.RemoveEmptyEntries)
                    Rows.Add(Row(CLng(fields(0)), CLng(fields(1)), fields(2)))
            End Select
        Next
    End Sub

    ''' <summary>A log row in fixed columns: steps in chars 0-3, barks in 24-31, the stamp from 52.</summary>
    Private Function Row(steps As Long, barks As Long, time As String) As String
        Return steps.ToString("0000") & Space(20) & barks.ToString("00000000") & Space(20) & time
    End Function

    Private Sub Reply(text As String)
        For Each line As String In Regex.Split(text, "(?<=\n)").Where(Function(part) part <> "")
            Dim bytes() As Byte = Encoding.ASCII.GetBytes(line)
            Output.Write(bytes, 0, bytes.Length)
            Output.Flush()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    Private Sub Take(line As String)
        If Updating Then
            TakeRecord(line)
            Return
        End If
        Console.Error.WriteLine("command: " & line)
        Dim space As Integer = line.IndexOf(" ")
        Dim command As String = If(space < 0, line, line.Substring(0, space))
        Dim argument As String = If(space < 0, "", line.Substring(space + 1).Trim())
        Try
            Select Case command
                Case "#show"
                    Reply("Height: " & Height & vbCrLf & "Weight: " & Weight & vbCrLf & "Steps: " & StepTotal & vbCrLf &
                          "Barks: " & BarkTotal & vbCrLf & "Vocal Threshold: " & Upper & vbCrLf)
                Case "#size" : Height = CLng(argument)
                Case "#weight" : Weight = CLng(argument)
                Case "#upper" : Upper = CLng(argument)
                Case "#reset"
                    StepTotal = 0
                    BarkTotal = 0
                    Rows.Clear()
                Case "#log"
                    If Rows.Count > 0 Then Reply(String.Join(vbCrLf, Rows) & vbCrLf)
                Case "#set-dt"
                    ClockSet = DateTime.ParseExact(argument, Stamp, CultureInfo.InvariantCulture)
                    ClockSetAt = DateTime.Now
                Case "#get-dt"
                    Reply((ClockSet + (DateTime.Now - ClockSetAt)).ToString(Stamp, CultureInfo.InvariantCulture) & vbCrLf)
                Case "#version" : Reply("2.00")
                Case "#86" : Console.Error.WriteLine("session ended")
                Case "#update"
                    Updating = True
                    Records = 0
                    ChecksumErrors = 0
                    Programmed.Clear()
                Case Else : Console.Error.WriteLine("unknown command")
            End Select
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Console.Error.WriteLine("bad argument: " & argument)
        End Try
    End Sub

    ''' <summary>
    ''' One Motorola S-record: the count byte, the address, the data and the checksum, whose byte is
    ''' the ones' complement of the low byte of the sum of the others. S1-S3 program their data; an
    ''' S7-S9 end record ends the update and writes the programmed image.
    ''' </summary>
    Private Sub TakeRecord(record As String)
        Records += 1
        Dim kind As Char = If(record.Length > 1, record(1), "?"c)
        Dim addressLength As Integer = 0
        Select Case kind
            Case "0"c, "1"c, "5"c, "9"c : addressLength = 2
            Case "2"c, "6"c, "8"c : addressLength = 3
            Case "3"c, "7"c : addressLength = 4
        End Select
        Try
            If record(0) <> "S"c OrElse addressLength = 0 Then Throw New FormatException()
            Dim bytes(record.Length \ 2 - 2) As Byte
            For i As Integer = 0 To bytes.Length - 1
                bytes(i) = Convert.ToByte(record.Substring(2 + 2 * i, 2), 16)
            Next
            Dim sum As Integer = 0
            For Each b As Byte In bytes
                sum += b
            Next
            If record.Length Mod 2 <> 0 OrElse bytes(0) <> bytes.Length - 1 OrElse (sum And &HFF) <> &HFF Then
                Throw New FormatException()
            End If
            If "123".Contains(kind) Then
                Dim address As Long = 0
                For i As Integer = 1 To addressLength
                    address = address * 256 + bytes(i)
                Next
                Dim data(bytes.Length - addressLength - 3) As Byte
                Array.Copy(bytes, 1 + addressLength, data, 0, data.Length)
                Programmed(address) = data
            End If
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is IndexOutOfRangeException
            ChecksumErrors += 1
            Console.Error.WriteLine("record " & Records & ": checksum error: " & record)
        End Try
        If "789".Contains(kind) Then EndUpdate()
    End Sub

    ''' <summary>Writes the programmed data as one image from its lowest address, gaps erased (FF).</summary>
    Private Sub EndUpdate()
        Updating = False
        Dim image As Byte() = {}
        If Programmed.Count > 0 Then
            Dim first As Long = Programmed.Keys.First()
            Dim last As Long = Programmed.Max(Function(p) p.Key + p.Value.Length)
            ReDim image(CInt(last - first) - 1)
            For i As Integer = 0 To image.Length - 1
                image(i) = &HFF
            Next
            For Each part As KeyValuePair(Of Long, Byte()) In Programmed
                Array.Copy(part.Value, 0, image, part.Key - first, part.Value.Length)
            Next
        End If
        Dim file As String = Path.Combine(Path.GetTempPath(), "pet-monitor-firmware.bin")
        IO.File.WriteAllBytes(file, image)
        Console.Error.WriteLine("update: " & Records & " records, " & image.Length & " bytes programmed to " & file &
                                ", " & ChecksumErrors & " checksum errors")
    End Sub
End Module
