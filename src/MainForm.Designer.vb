<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lstvWavelengths = New System.Windows.Forms.ListView()
        Me.colIndex = New System.Windows.Forms.ColumnHeader()
        Me.colITUChannel = New System.Windows.Forms.ColumnHeader()
        Me.colWavelength = New System.Windows.Forms.ColumnHeader()
        Me.colFrequency = New System.Windows.Forms.ColumnHeader()
        Me.btnChangeChannel = New System.Windows.Forms.Button()
        Me.btnLaser = New System.Windows.Forms.Button()
        Me.btnPower = New System.Windows.Forms.Button()
        Me.btnPowerCycle = New System.Windows.Forms.Button()
        Me.capCurrentWavelength = New System.Windows.Forms.Label()
        Me.lblCurrentWavelength = New System.Windows.Forms.Label()
        Me.capITUChannel = New System.Windows.Forms.Label()
        Me.lblITUChannel = New System.Windows.Forms.Label()
        Me.capFrequency = New System.Windows.Forms.Label()
        Me.lblFrequency = New System.Windows.Forms.Label()
        Me.capPartNumber = New System.Windows.Forms.Label()
        Me.lblPartNumber = New System.Windows.Forms.Label()
        Me.capSerialNumber = New System.Windows.Forms.Label()
        Me.lblSerialNumber = New System.Windows.Forms.Label()
        Me.capTxHighAlarm = New System.Windows.Forms.Label()
        Me.lblTxHighAlarm = New System.Windows.Forms.Label()
        Me.capTxLowAlarm = New System.Windows.Forms.Label()
        Me.lblTxLowAlarm = New System.Windows.Forms.Label()
        Me.capTxHighWarning = New System.Windows.Forms.Label()
        Me.lblTxHighWarning = New System.Windows.Forms.Label()
        Me.capTxLowWarning = New System.Windows.Forms.Label()
        Me.lblTxLowWarning = New System.Windows.Forms.Label()
        Me.capRxHighAlarm = New System.Windows.Forms.Label()
        Me.lblRxHighAlarm = New System.Windows.Forms.Label()
        Me.capRxLowAlarm = New System.Windows.Forms.Label()
        Me.lblRxLowAlarm = New System.Windows.Forms.Label()
        Me.capRxHighWarning = New System.Windows.Forms.Label()
        Me.lblRxHighWarning = New System.Windows.Forms.Label()
        Me.capRxLowWarning = New System.Windows.Forms.Label()
        Me.lblRxLowWarning = New System.Windows.Forms.Label()
        Me.capTemperature = New System.Windows.Forms.Label()
        Me.lblTemperature = New System.Windows.Forms.Label()
        Me.capVoltage = New System.Windows.Forms.Label()
        Me.lblVoltage = New System.Windows.Forms.Label()
        Me.capBiasCurrent = New System.Windows.Forms.Label()
        Me.lblBiasCurrent = New System.Windows.Forms.Label()
        Me.capTxPower = New System.Windows.Forms.Label()
        Me.lblTxPower = New System.Windows.Forms.Label()
        Me.capRxPower = New System.Windows.Forms.Label()
        Me.lblRxPower = New System.Windows.Forms.Label()
        Me.tmrPoll = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        Me.lstvWavelengths.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colIndex, Me.colITUChannel, Me.colWavelength, Me.colFrequency})
        Me.lstvWavelengths.FullRowSelect = True
        Me.lstvWavelengths.HideSelection = False
        Me.lstvWavelengths.Location = New System.Drawing.Point(12, 12)
        Me.lstvWavelengths.MultiSelect = False
        Me.lstvWavelengths.Name = "lstvWavelengths"
        Me.lstvWavelengths.Size = New System.Drawing.Size(330, 440)
        Me.lstvWavelengths.View = System.Windows.Forms.View.Details
        Me.colIndex.Text = "#"
        Me.colITUChannel.Text = "ITU channel"
        Me.colWavelength.Text = "Wavelength (nm)"
        Me.colFrequency.Text = "Frequency (THz)"
        Me.btnChangeChannel.Location = New System.Drawing.Point(354, 12)
        Me.btnChangeChannel.Name = "btnChangeChannel"
        Me.btnChangeChannel.Size = New System.Drawing.Size(110, 30)
        Me.btnChangeChannel.Text = "Tune"
        Me.btnLaser.Location = New System.Drawing.Point(354, 48)
        Me.btnLaser.Name = "btnLaser"
        Me.btnLaser.Size = New System.Drawing.Size(110, 30)
        Me.btnLaser.Text = "Laser Off"
        Me.btnPower.Location = New System.Drawing.Point(354, 84)
        Me.btnPower.Name = "btnPower"
        Me.btnPower.Size = New System.Drawing.Size(110, 30)
        Me.btnPower.Text = "Power On"
        Me.btnPowerCycle.Location = New System.Drawing.Point(354, 120)
        Me.btnPowerCycle.Name = "btnPowerCycle"
        Me.btnPowerCycle.Size = New System.Drawing.Size(110, 30)
        Me.btnPowerCycle.Text = "Power cycle"
        Me.capCurrentWavelength.AutoSize = True
        Me.capCurrentWavelength.Location = New System.Drawing.Point(480, 12)
        Me.capCurrentWavelength.Name = "capCurrentWavelength"
        Me.capCurrentWavelength.Text = "Wavelength (nm)"
        Me.lblCurrentWavelength.AutoSize = True
        Me.lblCurrentWavelength.Location = New System.Drawing.Point(630, 12)
        Me.lblCurrentWavelength.Name = "lblCurrentWavelength"
        Me.lblCurrentWavelength.Text = "-"
        Me.capITUChannel.AutoSize = True
        Me.capITUChannel.Location = New System.Drawing.Point(480, 36)
        Me.capITUChannel.Name = "capITUChannel"
        Me.capITUChannel.Text = "ITU channel"
        Me.lblITUChannel.AutoSize = True
        Me.lblITUChannel.Location = New System.Drawing.Point(630, 36)
        Me.lblITUChannel.Name = "lblITUChannel"
        Me.lblITUChannel.Text = "-"
        Me.capFrequency.AutoSize = True
        Me.capFrequency.Location = New System.Drawing.Point(480, 60)
        Me.capFrequency.Name = "capFrequency"
        Me.capFrequency.Text = "Frequency (THz)"
        Me.lblFrequency.AutoSize = True
        Me.lblFrequency.Location = New System.Drawing.Point(630, 60)
        Me.lblFrequency.Name = "lblFrequency"
        Me.lblFrequency.Text = "-"
        Me.capPartNumber.AutoSize = True
        Me.capPartNumber.Location = New System.Drawing.Point(480, 84)
        Me.capPartNumber.Name = "capPartNumber"
        Me.capPartNumber.Text = "Part number"
        Me.lblPartNumber.AutoSize = True
        Me.lblPartNumber.Location = New System.Drawing.Point(630, 84)
        Me.lblPartNumber.Name = "lblPartNumber"
        Me.lblPartNumber.Text = "-"
        Me.capSerialNumber.AutoSize = True
        Me.capSerialNumber.Location = New System.Drawing.Point(480, 108)
        Me.capSerialNumber.Name = "capSerialNumber"
        Me.capSerialNumber.Text = "Serial number"
        Me.lblSerialNumber.AutoSize = True
        Me.lblSerialNumber.Location = New System.Drawing.Point(630, 108)
        Me.lblSerialNumber.Name = "lblSerialNumber"
        Me.lblSerialNumber.Text = "-"
        Me.capTxHighAlarm.AutoSize = True
        Me.capTxHighAlarm.Location = New System.Drawing.Point(480, 132)
        Me.capTxHighAlarm.Name = "capTxHighAlarm"
        Me.capTxHighAlarm.Text = "TX high alarm (dBm)"
        Me.lblTxHighAlarm.AutoSize = True
        Me.lblTxHighAlarm.Location = New System.Drawing.Point(630, 132)
        Me.lblTxHighAlarm.Name = "lblTxHighAlarm"
        Me.lblTxHighAlarm.Text = "-"
        Me.capTxLowAlarm.AutoSize = True
        Me.capTxLowAlarm.Location = New System.Drawing.Point(480, 156)
        Me.capTxLowAlarm.Name = "capTxLowAlarm"
        Me.capTxLowAlarm.Text = "TX low alarm (dBm)"
        Me.lblTxLowAlarm.AutoSize = True
        Me.lblTxLowAlarm.Location = New System.Drawing.Point(630, 156)
        Me.lblTxLowAlarm.Name = "lblTxLowAlarm"
        Me.lblTxLowAlarm.Text = "-"
        Me.capTxHighWarning.AutoSize = True
        Me.capTxHighWarning.Location = New System.Drawing.Point(480, 180)
        Me.capTxHighWarning.Name = "capTxHighWarning"
        Me.capTxHighWarning.Text = "TX high warning (dBm)"
        Me.lblTxHighWarning.AutoSize = True
        Me.lblTxHighWarning.Location = New System.Drawing.Point(630, 180)
        Me.lblTxHighWarning.Name = "lblTxHighWarning"
        Me.lblTxHighWarning.Text = "-"
        Me.capTxLowWarning.AutoSize = True
        Me.capTxLowWarning.Location = New System.Drawing.Point(480, 204)
        Me.capTxLowWarning.Name = "capTxLowWarning"
        Me.capTxLowWarning.Text = "TX low warning (dBm)"
        Me.lblTxLowWarning.AutoSize = True
        Me.lblTxLowWarning.Location = New System.Drawing.Point(630, 204)
        Me.lblTxLowWarning.Name = "lblTxLowWarning"
        Me.lblTxLowWarning.Text = "-"
        Me.capRxHighAlarm.AutoSize = True
        Me.capRxHighAlarm.Location = New System.Drawing.Point(480, 228)
        Me.capRxHighAlarm.Name = "capRxHighAlarm"
        Me.capRxHighAlarm.Text = "RX high alarm (dBm)"
        Me.lblRxHighAlarm.AutoSize = True
        Me.lblRxHighAlarm.Location = New System.Drawing.Point(630, 228)
        Me.lblRxHighAlarm.Name = "lblRxHighAlarm"
        Me.lblRxHighAlarm.Text = "-"
        Me.capRxLowAlarm.AutoSize = True
        Me.capRxLowAlarm.Location = New System.Drawing.Point(480, 252)
        Me.capRxLowAlarm.Name = "capRxLowAlarm"
        Me.capRxLowAlarm.Text = "RX low alarm (dBm)"
        Me.lblRxLowAlarm.AutoSize = True
        Me.lblRxLowAlarm.Location = New System.Drawing.Point(630, 252)
        Me.lblRxLowAlarm.Name = "lblRxLowAlarm"
        Me.lblRxLowAlarm.Text = "-"
        Me.capRxHighWarning.AutoSize = True
        Me.capRxHighWarning.Location = New System.Drawing.Point(480, 276)
        Me.capRxHighWarning.Name = "capRxHighWarning"
        Me.capRxHighWarning.Text = "RX high warning (dBm)"
        Me.lblRxHighWarning.AutoSize = True
        Me.lblRxHighWarning.Location = New System.Drawing.Point(630, 276)
        Me.lblRxHighWarning.Name = "lblRxHighWarning"
        Me.lblRxHighWarning.Text = "-"
        Me.capRxLowWarning.AutoSize = True
        Me.capRxLowWarning.Location = New System.Drawing.Point(480, 300)
        Me.capRxLowWarning.Name = "capRxLowWarning"
        Me.capRxLowWarning.Text = "RX low warning (dBm)"
        Me.lblRxLowWarning.AutoSize = True
        Me.lblRxLowWarning.Location = New System.Drawing.Point(630, 300)
        Me.lblRxLowWarning.Name = "lblRxLowWarning"
        Me.lblRxLowWarning.Text = "-"
        Me.capTemperature.AutoSize = True
        Me.capTemperature.Location = New System.Drawing.Point(480, 324)
        Me.capTemperature.Name = "capTemperature"
        Me.capTemperature.Text = "Temperature (C)"
        Me.lblTemperature.AutoSize = True
        Me.lblTemperature.Location = New System.Drawing.Point(630, 324)
        Me.lblTemperature.Name = "lblTemperature"
        Me.lblTemperature.Text = "-"
        Me.capVoltage.AutoSize = True
        Me.capVoltage.Location = New System.Drawing.Point(480, 348)
        Me.capVoltage.Name = "capVoltage"
        Me.capVoltage.Text = "Voltage (V)"
        Me.lblVoltage.AutoSize = True
        Me.lblVoltage.Location = New System.Drawing.Point(630, 348)
        Me.lblVoltage.Name = "lblVoltage"
        Me.lblVoltage.Text = "-"
        Me.capBiasCurrent.AutoSize = True
        Me.capBiasCurrent.Location = New System.Drawing.Point(480, 372)
        Me.capBiasCurrent.Name = "capBiasCurrent"
        Me.capBiasCurrent.Text = "Bias current (mA)"
        Me.lblBiasCurrent.AutoSize = True
        Me.lblBiasCurrent.Location = New System.Drawing.Point(630, 372)
        Me.lblBiasCurrent.Name = "lblBiasCurrent"
        Me.lblBiasCurrent.Text = "-"
        Me.capTxPower.AutoSize = True
        Me.capTxPower.Location = New System.Drawing.Point(480, 396)
        Me.capTxPower.Name = "capTxPower"
        Me.capTxPower.Text = "TX power (dBm)"
        Me.lblTxPower.AutoSize = True
        Me.lblTxPower.Location = New System.Drawing.Point(630, 396)
        Me.lblTxPower.Name = "lblTxPower"
        Me.lblTxPower.Text = "-"
        Me.capRxPower.AutoSize = True
        Me.capRxPower.Location = New System.Drawing.Point(480, 420)
        Me.capRxPower.Name = "capRxPower"
        Me.capRxPower.Text = "RX power (dBm)"
        Me.lblRxPower.AutoSize = True
        Me.lblRxPower.Location = New System.Drawing.Point(630, 420)
        Me.lblRxPower.Name = "lblRxPower"
        Me.lblRxPower.Text = "-"
        Me.tmrPoll.Interval = 1000
        Me.ClientSize = New System.Drawing.Size(800, 464)
        Me.Controls.Add(Me.lstvWavelengths)
        Me.Controls.Add(Me.btnChangeChannel)
        Me.Controls.Add(Me.btnLaser)
        Me.Controls.Add(Me.btnPower)
        Me.Controls.Add(Me.btnPowerCycle)
        Me.Controls.Add(Me.capCurrentWavelength)
        Me.Controls.Add(Me.lblCurrentWavelength)
        Me.Controls.Add(Me.capITUChannel)
        Me.Controls.Add(Me.lblITUChannel)
        Me.Controls.Add(Me.capFrequency)
        Me.Controls.Add(Me.lblFrequency)
        Me.Controls.Add(Me.capPartNumber)
        Me.Controls.Add(Me.lblPartNumber)
        Me.Controls.Add(Me.capSerialNumber)
        Me.Controls.Add(Me.lblSerialNumber)
        Me.Controls.Add(Me.capTxHighAlarm)
        Me.Controls.Add(Me.lblTxHighAlarm)
        Me.Controls.Add(Me.capTxLowAlarm)
        Me.Controls.Add(Me.lblTxLowAlarm)
        Me.Controls.Add(Me.capTxHighWarning)
        Me.Controls.Add(Me.lblTxHighWarning)
        Me.Controls.Add(Me.capTxLowWarning)
        Me.Controls.Add(Me.lblTxLowWarning)
        Me.Controls.Add(Me.capRxHighAlarm)
        Me.Controls.Add(Me.lblRxHighAlarm)
        Me.Controls.Add(Me.capRxLowAlarm)
        Me.Controls.Add(Me.lblRxLowAlarm)
        Me.Controls.Add(Me.capRxHighWarning)
        Me.Controls.Add(Me.lblRxHighWarning)
        Me.Controls.Add(Me.capRxLowWarning)
        Me.Controls.Add(Me.lblRxLowWarning)
        Me.Controls.Add(Me.capTemperature)
        Me.Controls.Add(Me.lblTemperature)
        Me.Controls.Add(Me.capVoltage)
        Me.Controls.Add(Me.lblVoltage)
        Me.Controls.Add(Me.capBiasCurrent)
        Me.Controls.Add(Me.lblBiasCurrent)
        Me.Controls.Add(Me.capTxPower)
        Me.Controls.Add(Me.lblTxPower)
        Me.Controls.Add(Me.capRxPower)
        Me.Controls.Add(Me.lblRxPower)
        Me.Name = "MainForm"
        Me.Text = "SolreTro"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lstvWavelengths As System.Windows.Forms.ListView
    Friend WithEvents colIndex As System.Windows.Forms.ColumnHeader
    Friend WithEvents colITUChannel As System.Windows.Forms.ColumnHeader
    Friend WithEvents colWavelength As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFrequency As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnChangeChannel As System.Windows.Forms.Button
    Friend WithEvents btnLaser As System.Windows.Forms.Button
    Friend WithEvents btnPower As System.Windows.Forms.Button
    Friend WithEvents btnPowerCycle As System.Windows.Forms.Button
    Friend WithEvents capCurrentWavelength As System.Windows.Forms.Label
    Friend WithEvents lblCurrentWavelength As System.Windows.Forms.Label
    Friend WithEvents capITUChannel As System.Windows.Forms.Label
    Friend WithEvents lblITUChannel As System.Windows.Forms.Label
    Friend WithEvents capFrequency As System.Windows.Forms.Label
    Friend WithEvents lblFrequency As System.Windows.Forms.Label
    Friend WithEvents capPartNumber As System.Windows.Forms.Label
    Friend WithEvents lblPartNumber As System.Windows.Forms.Label
    Friend WithEvents capSerialNumber As System.Windows.Forms.Label
    Friend WithEvents lblSerialNumber As System.Windows.Forms.Label
    Friend WithEvents capTxHighAlarm As System.Windows.Forms.Label
    Friend WithEvents lblTxHighAlarm As System.Windows.Forms.Label
    Friend WithEvents capTxLowAlarm As System.Windows.Forms.Label
    Friend WithEvents lblTxLowAlarm As System.Windows.Forms.Label
    Friend WithEvents capTxHighWarning As System.Windows.Forms.Label
    Friend WithEvents lblTxHighWarning As System.Windows.Forms.Label
    Friend WithEvents capTxLowWarning As System.Windows.Forms.Label
    Friend WithEvents lblTxLowWarning As System.Windows.Forms.Label
    Friend WithEvents capRxHighAlarm As System.Windows.Forms.Label
    Friend WithEvents lblRxHighAlarm As System.Windows.Forms.Label
    Friend WithEvents capRxLowAlarm As System.Windows.Forms.Label
    Friend WithEvents lblRxLowAlarm As System.Windows.Forms.Label
    Friend WithEvents capRxHighWarning As System.Windows.Forms.Label
    Friend WithEvents lblRxHighWarning As System.Windows.Forms.Label
    Friend WithEvents capRxLowWarning As System.Windows.Forms.Label
    Friend WithEvents lblRxLowWarning As System.Windows.Forms.Label
    Friend WithEvents capTemperature As System.Windows.Forms.Label
    Friend WithEvents lblTemperature As System.Windows.Forms.Label
    Friend WithEvents capVoltage As System.Windows.Forms.Label
    Friend WithEvents lblVoltage As System.Windows.Forms.Label
    Friend WithEvents capBiasCurrent As System.Windows.Forms.Label
    Friend WithEvents lblBiasCurrent As System.Windows.Forms.Label
    Friend WithEvents capTxPower As System.Windows.Forms.Label
    Friend WithEvents lblTxPower As System.Windows.Forms.Label
    Friend WithEvents capRxPower As System.Windows.Forms.Label
    Friend WithEvents lblRxPower As System.Windows.Forms.Label
    Friend WithEvents tmrPoll As System.Windows.Forms.Timer
End Class
