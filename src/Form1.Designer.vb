<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.ConnectButton = New System.Windows.Forms.Button()
        Me.GetSettingsButton = New System.Windows.Forms.Button()
        Me.SetHeightButton = New System.Windows.Forms.Button()
        Me.ShowSettingsBox = New System.Windows.Forms.RichTextBox()
        Me.SetWeightButton = New System.Windows.Forms.Button()
        Me.VocalThresholdButton = New System.Windows.Forms.Button()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.PetHeightBox = New System.Windows.Forms.TextBox()
        Me.PetWeightBox = New System.Windows.Forms.TextBox()
        Me.VocalThresholdBox = New System.Windows.Forms.TextBox()
        Me.DisconnectButton = New System.Windows.Forms.Button()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.ShowLogButton = New System.Windows.Forms.Button()
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        Me.DataLogBox = New System.Windows.Forms.RichTextBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.MaxLabel = New System.Windows.Forms.Label()
        Me.LogHeaderBox = New System.Windows.Forms.RichTextBox()
        Me.ButtonExport = New System.Windows.Forms.Button()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.ChartButton = New System.Windows.Forms.Button()
        Me.ChartCloseButton = New System.Windows.Forms.Button()
        Me.DateText = New System.Windows.Forms.RichTextBox()
        Me.TimeText = New System.Windows.Forms.RichTextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SetDateTimeButton = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TempBufferBox = New System.Windows.Forms.RichTextBox()
        Me.PortComboBox = New System.Windows.Forms.ComboBox()
        Me.SelectPortLabel = New System.Windows.Forms.Label()
        Me.MonitorVersion = New System.Windows.Forms.RichTextBox()
        Me.UpdateButton = New System.Windows.Forms.Button()
        Me.RescanButton = New System.Windows.Forms.Button()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ConnectButton
        '
        resources.ApplyResources(Me.ConnectButton, "ConnectButton")
        Me.ConnectButton.Name = "ConnectButton"
        Me.ConnectButton.UseVisualStyleBackColor = True
        '
        'GetSettingsButton
        '
        resources.ApplyResources(Me.GetSettingsButton, "GetSettingsButton")
        Me.GetSettingsButton.Name = "GetSettingsButton"
        Me.GetSettingsButton.UseVisualStyleBackColor = True
        '
        'SetHeightButton
        '
        resources.ApplyResources(Me.SetHeightButton, "SetHeightButton")
        Me.SetHeightButton.Name = "SetHeightButton"
        Me.SetHeightButton.UseVisualStyleBackColor = True
        '
        'ShowSettingsBox
        '
        resources.ApplyResources(Me.ShowSettingsBox, "ShowSettingsBox")
        Me.ShowSettingsBox.Name = "ShowSettingsBox"
        '
        'SetWeightButton
        '
        resources.ApplyResources(Me.SetWeightButton, "SetWeightButton")
        Me.SetWeightButton.Name = "SetWeightButton"
        Me.SetWeightButton.UseVisualStyleBackColor = True
        '
        'VocalThresholdButton
        '
        resources.ApplyResources(Me.VocalThresholdButton, "VocalThresholdButton")
        Me.VocalThresholdButton.Name = "VocalThresholdButton"
        Me.VocalThresholdButton.UseVisualStyleBackColor = True
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 115200
        Me.SerialPort1.ReadBufferSize = 16384
        '
        'PetHeightBox
        '
        resources.ApplyResources(Me.PetHeightBox, "PetHeightBox")
        Me.PetHeightBox.Name = "PetHeightBox"
        '
        'PetWeightBox
        '
        resources.ApplyResources(Me.PetWeightBox, "PetWeightBox")
        Me.PetWeightBox.Name = "PetWeightBox"
        '
        'VocalThresholdBox
        '
        resources.ApplyResources(Me.VocalThresholdBox, "VocalThresholdBox")
        Me.VocalThresholdBox.Name = "VocalThresholdBox"
        '
        'DisconnectButton
        '
        resources.ApplyResources(Me.DisconnectButton, "DisconnectButton")
        Me.DisconnectButton.Name = "DisconnectButton"
        Me.DisconnectButton.UseVisualStyleBackColor = True
        '
        'ResetButton
        '
        resources.ApplyResources(Me.ResetButton, "ResetButton")
        Me.ResetButton.ForeColor = System.Drawing.Color.Red
        Me.ResetButton.Name = "ResetButton"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'ShowLogButton
        '
        resources.ApplyResources(Me.ShowLogButton, "ShowLogButton")
        Me.ShowLogButton.Name = "ShowLogButton"
        Me.ShowLogButton.UseVisualStyleBackColor = True
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'DataLogBox
        '
        resources.ApplyResources(Me.DataLogBox, "DataLogBox")
        Me.DataLogBox.Name = "DataLogBox"
        '
        'CloseButton
        '
        resources.ApplyResources(Me.CloseButton, "CloseButton")
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'MaxLabel
        '
        resources.ApplyResources(Me.MaxLabel, "MaxLabel")
        Me.MaxLabel.Name = "MaxLabel"
        '
        'LogHeaderBox
        '
        resources.ApplyResources(Me.LogHeaderBox, "LogHeaderBox")
        Me.LogHeaderBox.Name = "LogHeaderBox"
        '
        'ButtonExport
        '
        resources.ApplyResources(Me.ButtonExport, "ButtonExport")
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'Chart1
        '
        resources.ApplyResources(Me.Chart1, "Chart1")
        ChartArea1.AxisX.IsLabelAutoFit = False
        ChartArea1.AxisX.LabelStyle.Angle = -45
        ChartArea1.AxisX.LabelStyle.Interval = 0R
        ChartArea1.AxisX.LabelStyle.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisX.ScaleView.Position = 0R
        ChartArea1.AxisX.ScrollBar.ButtonStyle = System.Windows.Forms.DataVisualization.Charting.ScrollBarButtonStyles.SmallScroll
        ChartArea1.AxisX.ScrollBar.Size = 10R
        ChartArea1.CursorX.IsUserEnabled = True
        ChartArea1.CursorX.IsUserSelectionEnabled = True
        ChartArea1.CursorY.IsUserEnabled = True
        ChartArea1.CursorY.IsUserSelectionEnabled = True
        ChartArea1.IsSameFontSizeForAllAxes = True
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend1)
        Me.Chart1.Name = "Chart1"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Barks"
        Series2.ChartArea = "ChartArea1"
        Series2.Legend = "Legend1"
        Series2.Name = "Steps"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Series.Add(Series2)
        '
        'ChartButton
        '
        resources.ApplyResources(Me.ChartButton, "ChartButton")
        Me.ChartButton.Name = "ChartButton"
        Me.ChartButton.UseVisualStyleBackColor = True
        '
        'ChartCloseButton
        '
        resources.ApplyResources(Me.ChartCloseButton, "ChartCloseButton")
        Me.ChartCloseButton.Name = "ChartCloseButton"
        Me.ChartCloseButton.UseVisualStyleBackColor = True
        '
        'DateText
        '
        resources.ApplyResources(Me.DateText, "DateText")
        Me.DateText.Name = "DateText"
        '
        'TimeText
        '
        resources.ApplyResources(Me.TimeText, "TimeText")
        Me.TimeText.Name = "TimeText"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'SetDateTimeButton
        '
        resources.ApplyResources(Me.SetDateTimeButton, "SetDateTimeButton")
        Me.SetDateTimeButton.Name = "SetDateTimeButton"
        Me.SetDateTimeButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'TempBufferBox
        '
        resources.ApplyResources(Me.TempBufferBox, "TempBufferBox")
        Me.TempBufferBox.Name = "TempBufferBox"
        '
        'PortComboBox
        '
        Me.PortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PortComboBox.FormattingEnabled = True
        resources.ApplyResources(Me.PortComboBox, "PortComboBox")
        Me.PortComboBox.Name = "PortComboBox"
        '
        'SelectPortLabel
        '
        resources.ApplyResources(Me.SelectPortLabel, "SelectPortLabel")
        Me.SelectPortLabel.Name = "SelectPortLabel"
        '
        'MonitorVersion
        '
        resources.ApplyResources(Me.MonitorVersion, "MonitorVersion")
        Me.MonitorVersion.Name = "MonitorVersion"
        Me.MonitorVersion.TabStop = False
        '
        'UpdateButton
        '
        resources.ApplyResources(Me.UpdateButton, "UpdateButton")
        Me.UpdateButton.ForeColor = System.Drawing.Color.Red
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.UseVisualStyleBackColor = True
        '
        'RescanButton
        '
        resources.ApplyResources(Me.RescanButton, "RescanButton")
        Me.RescanButton.Name = "RescanButton"
        Me.RescanButton.UseVisualStyleBackColor = True
        '
        'Form1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RescanButton)
        Me.Controls.Add(Me.UpdateButton)
        Me.Controls.Add(Me.MonitorVersion)
        Me.Controls.Add(Me.SelectPortLabel)
        Me.Controls.Add(Me.PortComboBox)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.ChartCloseButton)
        Me.Controls.Add(Me.ChartButton)
        Me.Controls.Add(Me.ButtonExport)
        Me.Controls.Add(Me.LogHeaderBox)
        Me.Controls.Add(Me.DataLogBox)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ShowLogButton)
        Me.Controls.Add(Me.ResetButton)
        Me.Controls.Add(Me.VocalThresholdBox)
        Me.Controls.Add(Me.PetWeightBox)
        Me.Controls.Add(Me.PetHeightBox)
        Me.Controls.Add(Me.VocalThresholdButton)
        Me.Controls.Add(Me.SetWeightButton)
        Me.Controls.Add(Me.ShowSettingsBox)
        Me.Controls.Add(Me.SetHeightButton)
        Me.Controls.Add(Me.GetSettingsButton)
        Me.Controls.Add(Me.ConnectButton)
        Me.Controls.Add(Me.DisconnectButton)
        Me.Controls.Add(Me.MaxLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.SetDateTimeButton)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TimeText)
        Me.Controls.Add(Me.DateText)
        Me.Controls.Add(Me.TempBufferBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "Form1"
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ConnectButton As Button
    Friend WithEvents GetSettingsButton As Button
    Friend WithEvents SetHeightButton As Button
    Friend WithEvents ShowSettingsBox As RichTextBox
    Friend WithEvents SetWeightButton As Button
    Friend WithEvents VocalThresholdButton As Button
    Friend WithEvents PortsComboBox As ComboBox
    Friend WithEvents SerialPort1 As IO.Ports.SerialPort
    Friend WithEvents PetHeightBox As TextBox
    Friend WithEvents PetWeightBox As TextBox
    Friend WithEvents VocalThresholdBox As TextBox
    Friend WithEvents DisconnectButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents ResetButton As Button
    Friend WithEvents ShowLogButton As Button
    Friend WithEvents FileSystemWatcher1 As IO.FileSystemWatcher
    Friend WithEvents DataLogBox As RichTextBox
    Friend WithEvents CloseButton As Button
    Friend WithEvents MaxLabel As Label
    Friend WithEvents LogHeaderBox As RichTextBox
    Friend WithEvents ButtonExport As Button
    Friend WithEvents ChartButton As Button
    Friend WithEvents Chart1 As DataVisualization.Charting.Chart
    Friend WithEvents ChartCloseButton As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents TimeText As RichTextBox
    Friend WithEvents DateText As RichTextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents SetDateTimeButton As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents TempBufferBox As RichTextBox
    Friend WithEvents PortComboBox As ComboBox
    Friend WithEvents SelectPortLabel As Label
    Friend WithEvents MonitorVersion As RichTextBox
    Friend WithEvents UpdateButton As Button
    Friend WithEvents RescanButton As Button
End Class
