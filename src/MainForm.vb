Public Class MainForm
    Private codingBox As New SQXbox
    Private tuning As New TuningLogic
    Private startFrequency As Decimal
    Private endFrequency As Decimal
    Private channelList As Dictionary(Of Integer, Dictionary(Of String, String))
    ' connect leaves the laser off and the module powered.
    Private laserOn As Boolean = False
    Private powerOn As Boolean = True

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim result As Integer = codingBox.connect()
        If result <> 0 Then
            MsgBox("Could not connect to the SQX board, error code: " & result)
        Else
            tmrPoll.Start()
        End If
    End Sub

    ''' <summary>
    ''' Loads the grid once an SFP or XFP is in, then shows the live readings. The timer is stopped
    ''' during a tick, since the waits in GenerateGrid pump messages.
    ''' </summary>
    Private Sub tmrPoll_Tick(sender As Object, e As EventArgs) Handles tmrPoll.Tick
        tmrPoll.Stop()
        If tuning.ModuleRemoved(codingBox) Then
            tuning.gridLoaded = False
        ElseIf Not tuning.gridLoaded Then
            tuning.GenerateGrid(startFrequency, endFrequency, codingBox, channelList, laserOn)
        End If
        ShowReading(lblTemperature, tuning.GetTemperatureValue(codingBox), tuning.tempThresholdValues)
        ShowReading(lblVoltage, tuning.GetVoltageValue(codingBox), tuning.voltageThresholdValues)
        ShowReading(lblBiasCurrent, tuning.GetCurrentValue(codingBox), tuning.currentThresholdValues)
        ShowReading(lblTxPower, tuning.GetTXValue(codingBox), tuning.txThresholdValues)
        ShowReading(lblRxPower, tuning.GetRXValue(codingBox), tuning.rxThresholdValues)
        ' Closed during the grid's or the readings' waits, which pump messages: Application.Run does
        ' not return then under Mono, so the program ends here.
        If IsDisposed Then End
        tmrPoll.Start()
    End Sub

    ''' <summary>
    ''' Red while the grid is loaded when a value is above the high alarm (index 0) or below the low
    ''' alarm (index 1) of the thresholds that GenerateGrid stored.
    ''' </summary>
    Private Sub ShowReading(valueLabel As Label, values As List(Of Double), thresholds As Object)
        valueLabel.Text = String.Join(", ", values)
        Dim alarm As Boolean = tuning.gridLoaded AndAlso values.Any(Function(v) v > thresholds(0) OrElse v < thresholds(1))
        valueLabel.ForeColor = If(alarm, Color.Red, SystemColors.ControlText)
    End Sub

    Private Sub btnChangeChannel_Click(sender As Object, e As EventArgs) Handles btnChangeChannel.Click
        If lstvWavelengths.SelectedItems.Count = 0 Then Return
        ' The places GenerateGrid reads the channel from; the row index is the channel number.
        Dim sfpNotInserted As Boolean = codingBox.SFPNotInserted
        Dim location As Byte = If(sfpNotInserted, &H50, &H51)
        Dim channelLocation As Byte = If(sfpNotInserted, &H70, &H90)
        tuning.WriteChannel(location, channelLocation, CInt(lstvWavelengths.SelectedItems(0).Text), codingBox)
        Dim channel As Integer = tuning.ReadChannel(location, channelLocation, codingBox)
        lblCurrentWavelength.Text = channelList(channel)("wavelength")
        lblITUChannel.Text = channelList(channel)("ituChannel")
        lblFrequency.Text = channelList(channel)("frequency")
    End Sub

    Private Sub btnLaser_Click(sender As Object, e As EventArgs) Handles btnLaser.Click
        tuning.ToggleLaser(codingBox, laserOn)
    End Sub

    Private Sub btnPower_Click(sender As Object, e As EventArgs) Handles btnPower.Click
        tuning.TogglePower(codingBox, powerOn)
        btnPower.Text = If(powerOn, "Power On", "Power Off")
    End Sub

    Private Sub btnPowerCycle_Click(sender As Object, e As EventArgs) Handles btnPowerCycle.Click
        tuning.powerCycle(codingBox, powerOn, 1000)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        tmrPoll.Stop()
        codingBox.Disconnect()
    End Sub
End Class
