''' <summary>
''' Drives TuningLogic against board files and checks what it writes to the MainForm default
''' instance, which every test shares, so each test reads the form straight after its own calls.
''' GenerateGrid fills channels and the grid list from the module's frequency range and spacing.
''' ToggleLaser, TogglePower and powerCycle set expander bits, and each Get...Value reading returns
''' one value per lane.
''' </summary>
Public Class TuningLogicTests
    Private ReadOnly tuning As New TuningLogic
    Private startFrequency, endFrequency As Decimal
    Private channels As Dictionary(Of Integer, Dictionary(Of String, String))

    ''' <summary>
    ''' Returns the cells of one grid row in column order: channel number, ITU channel, wavelength
    ''' in nm and frequency in THz.
    ''' </summary>
    Private Function Row(index As Integer) As String()
        Return Form().lstvWavelengths.Items(index).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()
    End Function

    Private Function Labels(ParamArray names() As Label) As String()
        Return names.Select(Function(l) l.Text).ToArray()
    End Function

    <Fact>
    Sub GridOfATunableSfpOnA100GHzGrid()
        ' 191.3 to 196.1 THz, spacing &H03E8, current channel 32; TX and RX thresholds 2, 0.1 or 0.01, 1.58, 0.2 or 0.02 mW.
        Dim box As SQXbox = Board.Connect(SqxBoard, Sfp, "50 0 28 " & Ascii("TUNABLE-SFP+-C", 16), "50 0 44 " & Ascii("SQX24A00017", 16),
            "51 0 00 4B 00 FB 00 46 00 00 00", "51 0 18 4E 20 03 E8 3D B8 07 D0 4E 20 00 64 3D B8 00 C8",
            "51 2 84 00 BF 0B B8 00 C4 03 E8 03 E8", "51 2 90 00 20")
        Dim laserOn As Boolean = True
        tuning.GenerateGrid(startFrequency, endFrequency, box, channels, laserOn)
        Dim f As MainForm = Form()
        ' Going from 191.3 to 196.1 THz in 0.1 THz steps gives 48 steps plus the first point, so
        ' 49 rows. Channel 32 is 191.3 + 31 × 0.1 = 194.4 THz, which is ITU C44 and 299792.458 /
        ' 194.4 = 1542.14 nm.
        Assert.Equal(49, f.lstvWavelengths.Items.Count)
        ' ITU numbers count 0.1 THz steps from 190.0 THz, so 191.30 is C13 and 196.10 is C61.
        Assert.Equal({"1", "C13", "1567.13", "191.30"}, Row(0))
        Assert.Equal({"49", "C61", "1528.77", "196.10"}, Row(48))
        Assert.Equal({"1542.14", "C44", "194.40"}, Labels(f.lblCurrentWavelength, f.lblITUChannel, f.lblFrequency))
        Assert.Equal({"TUNABLE-SFP+-C  ", "SQX24A00017     "}, Labels(f.lblPartNumber, f.lblSerialNumber))
        ' dBm is 10 × log10 of the power in mW, rounded down to two decimals. For example, 1.58 mW
        ' is 1.9866 dBm and shows as 1.98, and 0.2 mW is -6.9897 dBm and shows as -6.99.
        Assert.Equal({"3.01", "-10", "1.98", "-6.99"}, Labels(f.lblTxHighAlarm, f.lblTxLowAlarm, f.lblTxHighWarning, f.lblTxLowWarning))
        Assert.Equal({"3.01", "-20", "1.98", "-16.99"}, Labels(f.lblRxHighAlarm, f.lblRxLowAlarm, f.lblRxHighWarning, f.lblRxLowWarning))
        ' The temperature thresholds are stored as high alarm, low alarm, high warning, low
        ' warning; MainForm.ShowReading uses indexes 0 and 1.
        Assert.Equal(Of Double)({75, -5, 70, 0}, tuning.tempThresholdValues)
        Assert.True(tuning.gridLoaded)
        ' GenerateGrid turns the laser off and clears the caller's flag, even though the flag came
        ' in as True.
        Assert.False(laserOn)
        Assert.True(f.btnChangeChannel.Enabled)
        Assert.Equal("Tune", f.btnChangeChannel.Text)
    End Sub

    <Fact>
    Sub GridOfAnXfpOn50GHzSteps()
        ' 192.0 to 192.3 THz, current channel 4; identity 0x80 higher on &H50.
        Dim box As SQXbox = Board.Connect(OlderSqxBoard, Xfp, "50 0 3C 00 C0 00 00 00 C0 0B B8", "50 0 70 00 04",
            "50 0 A8 " & Ascii("XFP-TUN-C", 16), "50 0 C4 " & Ascii("XF2020B0042", 16), "50 0 1A 4E 20 03 E8 3D B8 07 D0")
        tuning.GenerateGrid(startFrequency, endFrequency, box, channels, False)
        Dim f As MainForm = Form()
        ' Seven rows mean 0.05 THz steps from 192.0 to 192.3. Half steps carry an H, so 192.05 is
        ' H20, and the current channel 4, at 192.0 + 3 × 0.05 = 192.15, is H21.
        Assert.Equal(7, f.lstvWavelengths.Items.Count)
        Assert.Equal({"2", "H20", "1561.01", "192.05"}, Row(1))
        Assert.Equal({"1560.20", "H21", "192.15"}, Labels(f.lblCurrentWavelength, f.lblITUChannel, f.lblFrequency))
        Assert.Equal({"XFP-TUN-C       ", "XF2020B0042     "}, Labels(f.lblPartNumber, f.lblSerialNumber))
        ' The XFP's TX thresholds are read from &H50 rather than &H51, yet they give the same
        ' labels as the SFP's.
        Assert.Equal({"3.01", "-10", "1.98", "-6.99"}, Labels(f.lblTxHighAlarm, f.lblTxLowAlarm, f.lblTxHighWarning, f.lblTxLowWarning))
    End Sub

    <Fact>
    Sub GridWithTheCurrentChannelOutOfRange()
        Dim box As SQXbox = Board.Connect(SqxBoard, Sfp, "51 2 84 00 BF 0B B8 00 C4 03 E8 03 E8", "51 2 90 00 00")
        tuning.GenerateGrid(startFrequency, endFrequency, box, channels, False)
        ' Channel 0 lies outside 1 to 49. The grid is still built in full, and only the
        ' current-channel label reports the bad channel.
        Assert.Equal(49, channels.Count)
        Assert.Equal("Not a valid channel", Form().lblCurrentWavelength.Text)
    End Sub

    <Fact>
    Sub TuneWritesTheChannelAndReadsItBack()
        Dim box As SQXbox = Board.Connect(SqxBoard, Sfp, "51 2 90 00 20")
        tuning.WriteChannel(&H51, &H90, 40, box)
        ' ReadChannel returns the channel as text.
        Assert.Equal("40", tuning.ReadChannel(&H51, &H90, box))
    End Sub

    <Theory>
    <InlineData(SqxBoard, Sfp, &H20, &H20, 0)>
    <InlineData(OlderSqxBoard, Xfp, &H40, &H40, 0)>
    <InlineData("SQX XFP Board 2024", Xfp, &H20, &H20, 0)>
    <InlineData(SfpOnlyBoard, Sfp, &H20, 0, &H20)>
    Sub ToggleLaserDrivesTheTxBitOfTheBoard(id As String, levels As String, txBit As Integer, whenOn As Integer, whenOff As Integer)
        Dim box As SQXbox = Board.Connect(id, levels)
        Dim laserOn As Boolean = False
        tuning.ToggleLaser(box, laserOn)
        Assert.True(laserOn)
        Assert.Equal(whenOn, Expander(box, 0) And txBit)
        Assert.Equal(Color.Green, Form().btnLaser.BackColor)
        tuning.ToggleLaser(box, laserOn)
        Assert.False(laserOn)
        Assert.Equal(whenOff, Expander(box, 0) And txBit)
        Assert.Equal(Color.Red, Form().btnLaser.BackColor)
    End Sub

    <Fact>
    Sub TogglePowerAndPowerCycleDriveThePowerBit()
        Dim box As SQXbox = Board.Connect(SqxBoard, Sfp)
        Dim powerOn As Boolean = True
        tuning.TogglePower(box, powerOn)
        Assert.False(powerOn)
        Assert.Equal(0, Expander(box, 0) And &H1)
        ' Off, so the cycle switches on, then off again.
        tuning.powerCycle(box, powerOn, 10)
        Assert.False(powerOn)
        Assert.Equal(0, Expander(box, 0) And &H1)
        tuning.TogglePower(box, powerOn)
        Assert.True(powerOn)
        Assert.Equal(&H1, Expander(box, 0) And &H1)
    End Sub

    <Fact>
    Sub ReadingsOfAnSfp()
        ' -5 C, 3.3 V, 40 mA, TX 0 (no light), RX 0.5 mW.
        Dim box As SQXbox = Board.Connect(SqxBoard, Sfp, "51 0 60 FB 00 80 E8 4E 20 00 00 13 88")
        Assert.Equal(Of Double)({-5}, tuning.GetTemperatureValue(box))
        Assert.Equal(Of Double)({3.3}, tuning.GetVoltageValue(box))
        Assert.Equal(Of Double)({40}, tuning.GetCurrentValue(box))
        ' A TX power of zero has no dBm value, so it reads as 99.99. An RX power of 0.5 mW is
        ' -3.0103 dBm, rounded down to -3.02.
        Assert.Equal(Of Double)({99.99}, tuning.GetTXValue(box))
        Assert.Equal(Of Double)({-3.02}, tuning.GetRXValue(box))
    End Sub

    <Fact>
    Sub ReadingsOfAnXfpAQsfpAndNoModule()
        Assert.Equal(Of Double)({25.5}, tuning.GetTemperatureValue(Board.Connect(SqxBoard, Xfp, "50 0 60 19 80")))
        ' Bias current of the four lanes: 6, 8, 10 and 12 mA.
        Assert.Equal(Of Double)({6, 8, 10, 12}, tuning.GetCurrentValue(Board.Connect(SqxBoard, Qsfp, "50 0 2A 0B B8 0F A0 13 88 17 70")))
        Dim box As SQXbox = Board.Connect(SqxBoard, NoModule)
        For Each reading In {tuning.GetTemperatureValue(box), tuning.GetVoltageValue(box), tuning.GetCurrentValue(box), tuning.GetTXValue(box), tuning.GetRXValue(box)}
            ' With no module, every reading is the single value 88.88.
            Assert.Equal(Of Double)({88.88}, reading)
        Next
    End Sub
End Class
