Public Class SettingsTests

    <Fact>
    Public Sub Connect_FillsTheSettingsScreenFromTheBoard()
        Using board As New Board(), form As Form1 = Board.Connected()
            Assert.Equal({"#show", "#get-dt", "#version"}, board.Commands())
            Assert.Equal("14", form.PetHeightBox.Text)
            Assert.Equal("32", form.PetWeightBox.Text)
            Assert.Equal("9000", form.VocalThresholdBox.Text)
            Assert.Equal(DateTime.Now.ToString("MM/dd/yyyy"), form.DateText.Text)
            ' The board's clock starts at the current time when it is never set, so the shown time
            ' lies within the last ten seconds.
            Assert.InRange(DateTime.ParseExact(form.TimeText.Text, "HH:mm:ss", Nothing), DateTime.Now.AddSeconds(-10), DateTime.Now)
            Assert.Equal("Pet Monitor V2.00  -  Firmware Version: 2.00", form.Text)
            Assert.True(form.UpdateButton.Visible)
            Assert.False(form.ConnectButton.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Disconnect_EndsTheSession_AndConnectingAgainWorks()
        Using board As New Board(), form As Form1 = Board.Connected()
            form.DisconnectButton.PerformClick()
            Assert.True(Board.Until(Function() board.Commands().Contains("#86"), 5))
            Assert.False(form.SerialPort1.IsOpen)
            Assert.False(form.ShowSettingsBox.Visible)
            Assert.False(form.UpdateButton.Visible)
            Assert.True(form.ConnectButton.Visible)
            ' Clearing the box first shows that reconnecting refills it from the board rather than
            ' keeping the old text.
            form.PetHeightBox.Text = ""
            form.ConnectButton.PerformClick()
            Assert.Equal("14", form.PetHeightBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SettingButtons_ChangeTheBoard_AndShowItsNewSettings()
        Using board As New Board(), form As Form1 = Board.Connected()
            Dim shows As Func(Of String, Boolean) = Function(line) Board.Until(Function() form.ShowSettingsBox.Lines.Contains(line), 5)
            form.PetHeightBox.Text = "20"
            form.SetHeightButton.PerformClick()
            Assert.True(shows("Height: 20"))
            form.PetWeightBox.Text = "40"
            form.SetWeightButton.PerformClick()
            Assert.True(shows("Weight: 40"))
            form.VocalThresholdBox.Text = "16383"
            form.VocalThresholdButton.PerformClick()
            Assert.True(shows("Vocal Threshold: 16383"))
            form.ResetButton.PerformClick()
            Assert.True(shows("Steps: 0") AndAlso shows("Barks: 0") AndAlso shows("Vocal Threshold: 16383"))
            ' Skip(3) drops the connect commands; each setting is followed by a #show, whose reply
            ' refreshes the settings box.
            Assert.Equal({"#size 20", "#show", "#weight 40", "#show", "#upper 16383", "#show", "#reset", "#show"}, board.Commands().Skip(3))

            form.PetHeightBox.Text = "7"
            form.GetSettingsButton.PerformClick()
            ' Count 12 is the 11 commands so far plus the one Get Settings sends; the box then
            ' gets the board's 20 back in place of the typed 7.
            Assert.True(Board.Until(Function() board.Commands().Count = 12, 5))
            Assert.Equal("20", form.PetHeightBox.Text)

            form.PetHeightBox.Text = "25"
            form.SetHeightButton.PerformClick()
            form.GetSettingsButton.PerformClick()
            ' No wait here: the board handles #size 25 before the #show after it, and the test
            ' expects the click to return with the box already filled.
            Assert.Equal("25", form.PetHeightBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub VocalThresholdAbove16383_IsRefused_AndNothingIsSent()
        Using board As New Board(), form As Form1 = Board.Connected()
            Dim message As String = Nothing
            ' Tick runs on the UI thread inside the message box's own loop, records the text of
            ' every form other than the main one, and closes it so PerformClick can return.
            Dim closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                            message = DialogText(dialog)
                                            dialog.Close()
                                        Next
                                    End Sub
            closer.Start()
            form.VocalThresholdBox.Text = "16384"
            form.VocalThresholdButton.PerformClick()
            closer.Stop()
            Assert.Equal("Invalid value: 16384", message)
            ' Pumps the UI for one second so that a late command would still be reported before
            ' the count is checked.
            Board.Until(Function() False, 1)
            Assert.Equal(3, board.Commands().Count)
        End Using
    End Sub

    <Fact>
    Public Sub SetDateTime_SendsTheTypedTime_AndTheBoardClockRunsOnFromIt()
        Using board As New Board(), form As Form1 = Board.Connected()
            form.DateText.Text = "1/5/2027"
            ' Typed without padding and in 12-hour form; the board expects MM/dd/yyyy HH:mm:ss, so
            ' 3:04:05 pm goes out as 15:04:05.
            form.TimeText.Text = "3:04:05 pm"
            form.SetDateTimeButton.PerformClick()
            Assert.True(Board.Until(Function() board.Commands().Contains("#set-dt 01/05/2027 15:04:05"), 5))
            Board.Until(Function() False, 2)
            form.DisconnectButton.PerformClick()
            form.ConnectButton.PerformClick()
            Assert.Equal("01/05/2027", form.DateText.Text)
            ' After the two-second wait the clock must read at least 15:04:07; ordinal string
            ' comparison works because HH:mm:ss has fixed width.
            Assert.InRange(form.TimeText.Text, "15:04:07", "15:04:15")
        End Using
    End Sub

    ''' <summary>The message of a message box: the string field of its form that holds one.</summary>
    Private Shared Function DialogText(dialog As Form) As String
        ' Reads the dialog's non-public instance string fields for one starting with "Invalid
        ' value", falling back to the caption if none does.
        For Each field As Reflection.FieldInfo In dialog.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim value As String = TryCast(field.GetValue(dialog), String)
            If value IsNot Nothing AndAlso value.StartsWith("Invalid value") Then Return value
        Next
        Return dialog.Text
    End Function

End Class
