<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ChartIgnMap = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.MapsPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.Map1Label = New System.Windows.Forms.Label()
        Me.NrIgnPointsMap1 = New System.Windows.Forms.NumericUpDown()
        Me.Ign1Rpm = New DalveLin.IgnRpm()
        Me.Ign1Angle = New DalveLin.IgnAngle()
        Me.Map2Label = New System.Windows.Forms.Label()
        Me.NrIgnPointsMap2 = New System.Windows.Forms.NumericUpDown()
        Me.Ign2Rpm = New DalveLin.IgnRpm()
        Me.Ign2Angle = New DalveLin.IgnAngle()
        Me.ControllerGroup = New System.Windows.Forms.GroupBox()
        Me.ControllerPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.AddressLabel = New System.Windows.Forms.Label()
        Me.AddressUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.ValueUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ConnectButton = New System.Windows.Forms.Button()
        Me.TestButton = New System.Windows.Forms.Button()
        Me.ReadEepromButton = New System.Windows.Forms.Button()
        Me.WriteEepromButton = New System.Windows.Forms.Button()
        Me.ReadDataButton = New System.Windows.Forms.Button()
        Me.WriteDataButton = New System.Windows.Forms.Button()
        Me.SendCommandButton = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.RtsCheckBox = New System.Windows.Forms.CheckBox()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.MapsPanel.SuspendLayout()
        Me.ControllerGroup.SuspendLayout()
        Me.ControllerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChartIgnMap
        '
        Me.ChartIgnMap.ChartAreas.Add(New System.Windows.Forms.DataVisualization.Charting.ChartArea())
        Me.ChartIgnMap.Series.Add("Series1")
        Me.ChartIgnMap.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'MapsPanel
        '
        Me.MapsPanel.AutoSize = True
        Me.MapsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MapsPanel.Controls.Add(Me.Map1Label)
        Me.MapsPanel.Controls.Add(Me.NrIgnPointsMap1)
        Me.MapsPanel.Controls.Add(Me.Ign1Rpm)
        Me.MapsPanel.Controls.Add(Me.Ign1Angle)
        Me.MapsPanel.Controls.Add(Me.Map2Label)
        Me.MapsPanel.Controls.Add(Me.NrIgnPointsMap2)
        Me.MapsPanel.Controls.Add(Me.Ign2Rpm)
        Me.MapsPanel.Controls.Add(Me.Ign2Angle)
        Me.MapsPanel.SetFlowBreak(Me.NrIgnPointsMap1, True)
        Me.MapsPanel.SetFlowBreak(Me.Ign1Rpm, True)
        Me.MapsPanel.SetFlowBreak(Me.Ign1Angle, True)
        Me.MapsPanel.SetFlowBreak(Me.NrIgnPointsMap2, True)
        Me.MapsPanel.SetFlowBreak(Me.Ign2Rpm, True)
        '
        'Map1Label
        '
        Me.Map1Label.AutoSize = True
        Me.Map1Label.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Map1Label.Text = "Map 1"
        '
        'NrIgnPointsMap1
        '
        Me.NrIgnPointsMap1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NrIgnPointsMap1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NrIgnPointsMap1.Width = 50
        '
        'Map2Label
        '
        Me.Map2Label.AutoSize = True
        Me.Map2Label.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Map2Label.Text = "Map 2"
        '
        'NrIgnPointsMap2
        '
        Me.NrIgnPointsMap2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NrIgnPointsMap2.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NrIgnPointsMap2.Width = 50
        '
        'ControllerGroup
        '
        Me.ControllerGroup.Controls.Add(Me.ControllerPanel)
        Me.ControllerGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.ControllerGroup.Width = 180
        Me.ControllerGroup.Text = "Controller"
        '
        'ControllerPanel
        '
        Me.ControllerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ControllerPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.ControllerPanel.WrapContents = False
        Me.ControllerPanel.Controls.Add(Me.AddressLabel)
        Me.ControllerPanel.Controls.Add(Me.AddressUpDown)
        Me.ControllerPanel.Controls.Add(Me.ValueLabel)
        Me.ControllerPanel.Controls.Add(Me.ValueUpDown)
        Me.ControllerPanel.Controls.Add(Me.ConnectButton)
        Me.ControllerPanel.Controls.Add(Me.TestButton)
        Me.ControllerPanel.Controls.Add(Me.ReadEepromButton)
        Me.ControllerPanel.Controls.Add(Me.WriteEepromButton)
        Me.ControllerPanel.Controls.Add(Me.ReadDataButton)
        Me.ControllerPanel.Controls.Add(Me.WriteDataButton)
        Me.ControllerPanel.Controls.Add(Me.SendCommandButton)
        Me.ControllerPanel.Controls.Add(Me.ApplyButton)
        Me.ControllerPanel.Controls.Add(Me.RtsCheckBox)
        Me.ControllerPanel.Controls.Add(Me.StatusLabel)
        '
        'AddressLabel
        '
        Me.AddressLabel.AutoSize = True
        Me.AddressLabel.Text = "Address"
        '
        'AddressUpDown
        '
        Me.AddressUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        '
        'ValueLabel
        '
        Me.ValueLabel.AutoSize = True
        Me.ValueLabel.Text = "Value"
        '
        'ValueUpDown
        '
        Me.ValueUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        '
        'Buttons
        '
        Me.ConnectButton.AutoSize = True
        Me.ConnectButton.Text = "Connect"
        Me.TestButton.AutoSize = True
        Me.TestButton.Text = "Test"
        Me.ReadEepromButton.AutoSize = True
        Me.ReadEepromButton.Text = "Read EEPROM"
        Me.WriteEepromButton.AutoSize = True
        Me.WriteEepromButton.Text = "Write EEPROM"
        Me.ReadDataButton.AutoSize = True
        Me.ReadDataButton.Text = "Read Data"
        Me.WriteDataButton.AutoSize = True
        Me.WriteDataButton.Text = "Write Data"
        Me.SendCommandButton.AutoSize = True
        Me.SendCommandButton.Text = "Send Command"
        Me.ApplyButton.AutoSize = True
        Me.ApplyButton.Text = "Apply Settings"
        '
        'RtsCheckBox
        '
        Me.RtsCheckBox.AutoSize = True
        Me.RtsCheckBox.Text = "RTS"
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.MaximumSize = New System.Drawing.Size(160, 0)
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(900, 620)
        Me.Controls.Add(Me.ChartIgnMap)
        Me.Controls.Add(Me.MapsPanel)
        Me.Controls.Add(Me.ControllerGroup)
        Me.Text = "DalveLin"
        Me.MapsPanel.ResumeLayout(False)
        Me.MapsPanel.PerformLayout()
        Me.ControllerGroup.ResumeLayout(False)
        Me.ControllerPanel.ResumeLayout(False)
        Me.ControllerPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents ChartIgnMap As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents MapsPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Map1Label As System.Windows.Forms.Label
    Friend WithEvents NrIgnPointsMap1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Ign1Rpm As DalveLin.IgnRpm
    Friend WithEvents Ign1Angle As DalveLin.IgnAngle
    Friend WithEvents Map2Label As System.Windows.Forms.Label
    Friend WithEvents NrIgnPointsMap2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Ign2Rpm As DalveLin.IgnRpm
    Friend WithEvents Ign2Angle As DalveLin.IgnAngle
    Friend WithEvents ControllerGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ControllerPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents AddressLabel As System.Windows.Forms.Label
    Friend WithEvents AddressUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents ValueUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ConnectButton As System.Windows.Forms.Button
    Friend WithEvents TestButton As System.Windows.Forms.Button
    Friend WithEvents ReadEepromButton As System.Windows.Forms.Button
    Friend WithEvents WriteEepromButton As System.Windows.Forms.Button
    Friend WithEvents ReadDataButton As System.Windows.Forms.Button
    Friend WithEvents WriteDataButton As System.Windows.Forms.Button
    Friend WithEvents SendCommandButton As System.Windows.Forms.Button
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents RtsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
End Class
