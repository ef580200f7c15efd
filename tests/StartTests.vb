''' <summary>
''' Tests that the start screen shows a port picker when no Synergy link file exists, and a Connect
''' button when a board is attached, and that picking the board's port and clicking Connect fills in
''' the pet height and the window title.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub WithNoSynergyPort_ShowsThePortPicker()
        ' The picker case assumes no link file is present, so it asserts that first.
        Assert.False(File.Exists(Board.SynergyLink))
        Using form As Form1 = Board.OpenForm()
            Assert.True(form.PortComboBox.Visible)
            Assert.True(form.SelectPortLabel.Visible)
            Assert.True(form.RescanButton.Visible)
            Assert.False(form.ConnectButton.Visible)
            ' The combo box must list exactly the system's ports, in the same order.
            Assert.Equal(SerialPort.GetPortNames(), form.PortComboBox.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub WithTheSynergyBoardPluggedIn_ShowsConnect()
        ' The board is created before the form opens, so the form sees it at startup.
        Using board As New Board(), form As Form1 = Board.OpenForm()
            Assert.True(form.ConnectButton.Visible)
            Assert.False(form.PortComboBox.Visible)
            Assert.False(form.RescanButton.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub PickingThePort_ShowsConnect_AndConnects()
        Using board As New Board(synergy:=False), form As Form1 = Board.OpenForm()
            Assert.False(form.ConnectButton.Visible)
            Assert.Contains(Board.Port, form.PortComboBox.Items.Cast(Of String)())
            ' Selecting the item, with no click, is what must reveal Connect.
            form.PortComboBox.SelectedItem = Board.Port
            Assert.True(form.ConnectButton.Visible)
            form.ConnectButton.PerformClick()
            ' These are checked right after the click, so connecting must finish before
            ' PerformClick returns.
            Assert.Equal("14", form.PetHeightBox.Text)
            Assert.Equal("Pet Monitor V2.00  -  Firmware Version: 2.00", form.Text)
        End Using
    End Sub

End Class
