Public Class LogTests

    Private Shared ReadOnly Rows() As String = {
        "0250                    00000012                    12/01/2026 08:00:00",
        "0400                    00000020                    12/01/2026 09:30:00",
        "0300                    00000010                    12/01/2026 11:15:00",
        "0550                    00000018                    12/01/2026 11:15:00"}

    <Fact>
    Public Sub ShowLog_ShowsTheRows_AndAppendsWhatTheTotalsHoldBeyondThem()
        Using board As New Board(), form As Form1 = Board.Connected()
            form.ShowLogButton.PerformClick()
            Assert.Contains("#log", board.Commands())
            Assert.True(form.LogHeaderBox.Visible AndAlso form.DataLogBox.Visible)
            ' The board ends its #log reply with a CRLF, so Lines has one empty string after the
            ' four rows.
            Assert.Equal(Rows.Concat({""}), form.DataLogBox.Lines)
        End Using
    End Sub

    <Fact>
    Public Sub WithAnEmptyBoardLog_TheTotalsAreLogged_ChartedAndExported()
        Dim state As String = Path.GetTempFileName()
        File.WriteAllText(state, "Height: 10" & vbLf & "Weight: 20" & vbLf & "Steps: 77" & vbLf & "Barks: 5" & vbLf & "Vocal Threshold: 100" & vbLf)
        ' Using disposes in reverse order: the folder first, then the form, and the board last, so
        ' the form is gone before its port disappears.
        Using board As New Board(state:=state), form As Form1 = Board.Connected(), folder As New WorkingFolder()
            form.ShowLogButton.PerformClick()
            ' With no Log entries in the state file, the board replies nothing to #log, and the
            ' one row is built from the totals 77 and 5 in the same columns as the board's rows.
            Assert.Equal({"0077                    00000005                    11/01/2018 00:00:00", ""}, form.DataLogBox.Lines)
            form.ChartButton.PerformClick()
            Assert.Equal(5.0, form.Chart1.Series("Barks").Points.Single().YValue)
            form.ChartCloseButton.PerformClick()
            form.ButtonExport.PerformClick()
            ' Each stamp is split into Date and Time columns ahead of the zero-padded steps and
            ' barks, which are kept as text.
            Assert.Equal({"Date,Time,Steps,Barks", "11/01/2018,00:00:00,0077,00000005"}, File.ReadAllLines("Pet_Monitor_Log.csv"))
        End Using
        File.Delete(state)
    End Sub

    <Fact>
    Public Sub CloseFromTheLog_GoesBackToTheSettings()
        Using board As New Board(), form As Form1 = Board.Connected()
            form.ShowLogButton.PerformClick()
            form.CloseButton.PerformClick()
            Assert.False(form.DataLogBox.Visible)
            Assert.False(form.ButtonExport.Visible)
            Assert.True(form.ShowSettingsBox.Visible AndAlso form.ShowLogButton.Visible AndAlso form.DisconnectButton.Visible)
            Assert.True(form.UpdateButton.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Export_WritesTheRowsToCsv_AndResetsTheBoard()
        Using board As New Board(), form As Form1 = Board.Connected(), folder As New WorkingFolder()
            form.ShowLogButton.PerformClick()
            form.ButtonExport.PerformClick()
            Assert.Equal({"Date,Time,Steps,Barks",
                          "12/01/2026,08:00:00,0250,00000012",
                          "12/01/2026,09:30:00,0400,00000020",
                          "12/01/2026,11:15:00,0300,00000010",
                          "12/01/2026,11:15:00,0550,00000018"}, File.ReadAllLines("Pet_Monitor_Log.csv"))
            Assert.True(Board.Until(Function() form.ShowSettingsBox.Lines.Contains("Steps: 0") AndAlso form.ShowSettingsBox.Lines.Contains("Barks: 0"), 5))
            ' The first four commands are the three sent on connect and #log; export must then
            ' send only #reset and #show.
            Assert.Equal({"#reset", "#show"}, board.Commands().Skip(4))
            Assert.Equal("", form.DataLogBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Chart_PlotsEachRow_AndOpeningItAgainDoesNotDoubleThePoints()
        Using board As New Board(), form As Form1 = Board.Connected()
            form.ShowLogButton.PerformClick()
            form.ChartButton.PerformClick()
            Assert.True(form.Chart1.Visible)
            Assert.False(form.DataLogBox.Visible)
            ' The zero-padded columns are read as numbers, so "00000012" gives 12.
            Assert.Equal({12.0, 20, 10, 18}, form.Chart1.Series("Barks").Points.Select(Function(p) p.YValue))
            Assert.Equal({250.0, 400, 300, 550}, form.Chart1.Series("Steps").Points.Select(Function(p) p.YValue))
            form.ChartCloseButton.PerformClick()
            Assert.False(form.Chart1.Visible)
            Assert.True(form.DataLogBox.Visible AndAlso form.LogHeaderBox.Visible AndAlso form.ChartButton.Visible)
            form.ChartButton.PerformClick()
            ' Four and not eight: opening the chart again rebuilds the series rather than adding
            ' to them.
            Assert.Equal(4, form.Chart1.Series("Steps").Points.Count)
        End Using
    End Sub

    ''' <summary>A new, empty working folder for the test, where Export writes its file.</summary>
    Private NotInheritable Class WorkingFolder
        Implements IDisposable

        Private ReadOnly Before As String = Environment.CurrentDirectory
        Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

        Public Sub New()
            Directory.CreateDirectory(Folder)
            Environment.CurrentDirectory = Folder
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The old directory is restored before the delete, so the folder being deleted is no
            ' longer the working one.
            Environment.CurrentDirectory = Before
            Directory.Delete(Folder, True)
        End Sub
    End Class

End Class
