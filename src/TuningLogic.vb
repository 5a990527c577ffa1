' Drives a pluggable optical module through an SQXBox over I2C: it builds a frequency/channel
' grid, tunes channels, switches the laser and power bits, and reads monitor and threshold values.
' GenerateGrid is the main path: it reads the frequency range, fills MainForm's list and the
' caller's channelList, resolves the current channel, then stores threshold lists in the shared
' fields and sets gridLoaded. The SFPNotInserted, XFPNotInserted and QSFPNotInserted flags pick
' the device address, register offsets and page in every reader. Each Get* function picks offsets
' and passes them to a Calculate* function that returns a List(Of Double). Laser and power changes
' read register 0 of &H38, change bits and write register 1.
Imports HardwareCommLibrary
Imports System.Text.RegularExpressions.Regex
Imports System.Text
Imports System.Windows.Forms.Application
Imports System.Math

Public Class TuningLogic

#Region "Variables"
    ''' <summary>
    ''' The five threshold fields start as Nothing and are filled by GenerateGrid with the List(Of
    ''' Double) from the matching Get*ThresholdValues call. GenerateGrid reads indexes 0 to 3 of the
    ''' TX and RX lists in this order: high alarm, low alarm, high warning, low warning.
    ''' </summary>
    Public txThresholdValues As Object = Nothing
    Public rxThresholdValues As Object = Nothing
    Public tempThresholdValues As Object = Nothing
    Public currentThresholdValues As Object = Nothing
    Public voltageThresholdValues As Object = Nothing
    ''' <summary>
    ''' GenerateGrid sets this False before the grid is built, and True once labels and thresholds
    ''' are filled but before its final wait.
    ''' </summary>
    Public gridLoaded As Object = False
#End Region

#Region "Wavelength Functions"
    ''' <summary>
    ''' The high word is the integer part and the low word is ten-thousandths. For example, "00C3"
    ''' and "0DAC" give 195 + 3500/10000, returned as "195.35". The page write happens only for
    ''' address &amp;H51.
    ''' </summary>
    Public Function ReadFreq(location As Byte, startByte As Byte, ByRef codingBox As SQXBox) As String
        If location = &H51 Then
            'page the device
            codingBox.wrI2C(&H51, &H7F, New Byte() {&H2})
        End If
        Dim highValue As String = codingBox.rdI2C(location, startByte, &H2)

        Dim highFrequencyValue As Integer = Convert.ToInt32(highValue, 16)
        Dim lowValue As String = codingBox.rdI2C(location, startByte + &H2, &H2)
        Dim lowFrequencyValue As Integer = Convert.ToInt32(lowValue, 16)
        Return (highFrequencyValue + lowFrequencyValue / 10000).ToString

    End Function
    ''' <summary>
    ''' Returns the 16-bit register value as decimal text. GenerateGrid keeps it in an Object and
    ''' compares it numerically through late binding.
    ''' </summary>
    Public Function ReadChannel(location As Byte, channelLocation As Integer, ByRef codingBox As SQXBox) As String
        If location = &H51 Then
            'page the device
            codingBox.wrI2C(&H51, &H7F, New Byte() {&H2})
        End If
        Dim currentChannel As String = codingBox.rdI2C(location, channelLocation, &H2)
        Dim currentChannelInt As Integer = Convert.ToInt32(currentChannel, 16)
        Return currentChannelInt
    End Function
    ''' <summary>
    ''' Returns 16 bytes as hex text starting at 40 + offset on &amp;H50. GenerateGrid passes offset
    ''' &amp;H80 when SFPNotInserted is set, and decodes the result with HexToASCII.
    ''' </summary>
    Public Function GetPartNumber(ByRef codingBox As SQXBox, Optional offset As Integer = 0) As String
        Dim partLocation As Integer = 40 + offset
        Dim PartNumber As String = codingBox.rdI2C(&H50, partLocation, &H10)
        Return PartNumber
    End Function
    ''' <summary>
    ''' Same as GetPartNumber, but the 16 bytes start at 68 + offset.
    ''' </summary>
    Public Function GetSerialNumber(ByRef codingBox As SQXBox, Optional offset As Integer = 0) As String
        Dim serialLocation As Integer = 68 + offset
        Dim serialNumber As String = codingBox.rdI2C(&H50, serialLocation, &H10)
        Return serialNumber
    End Function

    ''' <summary>
    ''' Tuning is two writes: 0 to channelSetLocation, then the channel number to the next register.
    ''' On &amp;H51 the page is selected again before each write so both land on page 2. The three
    ''' 500 ms sleeps block the calling thread for about 1.5 s.
    ''' </summary>
    Public Sub WriteChannel(location As Byte, channelSetLocation As Byte, channelToSet As Integer, ByRef codingBox As SQXBox)
        If location = &H51 Then
            codingBox.wrI2C(&H51, &H7F, New Byte() {&H2})
        End If
        System.Threading.Thread.Sleep(500)
        codingBox.wrI2C(location, channelSetLocation, {&H0})
        System.Threading.Thread.Sleep(500)
        If location = &H51 Then
            codingBox.wrI2C(&H51, &H7F, New Byte() {&H2})
        End If
        System.Threading.Thread.Sleep(500)
        codingBox.wrI2C(location, channelSetLocation + &H1, {channelToSet})
    End Sub

    ''' <summary>
    ''' Builds a three-character label from the last integer digit and the first hundredths digit.
    ''' "H" is used when the hundredths digit is nonzero, "C" when it is zero. For example, 195.35
    ''' gives intPart 195 and decimalPart 35, so the label is "H53". 195.30 gives "C53", and 195.05
    ''' pads to "05" and gives "H50".
    ''' </summary>
    Private Function GetITUChannel(originalCurrentFrequency As Decimal) As String
        Dim intPart As Integer = Math.Truncate(originalCurrentFrequency)
        ' Assigning the Decimal product to an Integer rounds instead of truncating.
        Dim decimalPart As Integer = (originalCurrentFrequency - intPart) * 100
        Dim firstDigit As String = intPart.ToString.Chars(intPart.ToString.Length - 1)
        Dim secondDigit As String = decimalPart.ToString.PadLeft(2, "0").Substring(0, 1)
        Dim isHighOrLow As Object = IIf((decimalPart Mod 10) <> 0, "H", "C")
        Dim ituString As String = isHighOrLow + firstDigit + secondDigit
        Return ituString
    End Function
    ''' <summary>
    ''' Runs on the UI thread and blocks it for about 20 s in total, counting the channel retries
    ''' and the final wait. startingFrequency, EndingFrequency, channelList and laserOn are all
    ''' written back to the caller.
    ''' </summary>
    Public Sub GenerateGrid(ByRef startingFrequency As Decimal, ByRef EndingFrequency As Decimal, ByRef codingBox As SQXBox, ByRef channelList As Dictionary(Of Integer, Dictionary(Of String, String)), ByRef laserOn As Boolean)
        MainForm.btnChangeChannel.Enabled = False
        MainForm.btnChangeChannel.Text = "Initializing..."
        codingBox.waitFor(1000)
        gridLoaded = False
        Dim stepSize As Decimal = 0.05D
        Dim resultGrid As String
        Dim currentChannel As Object
        ' An inserted SFP keeps its range at &H51 offsets &H84/&H88. Otherwise the range is read
        ' from &H50 offsets &H3C/&H40.
        If Not codingBox.SFPNotInserted Then
            'read freq info
            startingFrequency = ReadFreq(&H51, &H84, codingBox)
            EndingFrequency = ReadFreq(&H51, &H88, codingBox)
        Else
            'read freq info
            startingFrequency = ReadFreq(&H50, &H3C, codingBox)
            EndingFrequency = ReadFreq(&H50, &H40, codingBox)
        End If
        Dim currentStartTime As DateTime = DateTime.Now
        Dim lightVelocity As Integer = 299792458
        Dim currentFrequency As Decimal = startingFrequency
        ' Wavelength is the speed-of-light constant divided by the frequency and by 1000, rounded
        ' to 2 places. For example, 195.35 gives 299792458 / 195.35 / 1000 ≈ 1534.64.
        Dim currentWavelength As Decimal = Round(((lightVelocity / currentFrequency) / 1000), 2)
        Dim currentRowIndex As Integer = 1
        Dim currentITUChannel As String = GetITUChannel(FormatFrequency(currentFrequency.ToString))
        ' A new dictionary replaces whatever the caller passed. Its keys are 1-based row numbers,
        ' matching the first list column.
        channelList = New Dictionary(Of Integer, Dictionary(Of String, String))()
        MainForm.lstvWavelengths.Items.Clear()
        'configure grid based on step size
        If Not codingBox.SFPNotInserted Then
            codingBox.wrI2C(&H51, &H7F, New Byte() {&H2})
            codingBox.waitFor(200)
            resultGrid = codingBox.rdI2C(&H51, &H8C, &H2)
            If resultGrid.Equals("03E8") Then
                stepSize = 0.1
            End If
        End If

        ' The body runs at least once, so even a reversed range produces one row. The end is
        ' inclusive. For example, 191.30 to 191.40 at step 0.05 gives rows 191.30, 191.35 and
        ' 191.40, and stops once currentFrequency reaches 191.45.
        Do
            Dim newListItem As New ListViewItem(currentRowIndex)
            newListItem.SubItems.Add(currentITUChannel)
            newListItem.SubItems.Add(currentWavelength)
            newListItem.SubItems.Add(FormatFrequency(currentFrequency.ToString))
            MainForm.lstvWavelengths.Items.Add(newListItem)

            Dim newDictionary As New Dictionary(Of String, String)()
            newDictionary.Add("wavelength", currentWavelength.ToString)
            newDictionary.Add("ituChannel", currentITUChannel)
            newDictionary.Add("frequency", FormatFrequency(currentFrequency.ToString))
            channelList.Add(currentRowIndex, newDictionary)

            currentFrequency += stepSize
            currentWavelength = Round(((lightVelocity / currentFrequency) / 1000), 2)
            currentRowIndex += 1
            currentITUChannel = GetITUChannel(FormatFrequency(currentFrequency.ToString))
        Loop Until currentFrequency - stepSize >= EndingFrequency

        'read current channel and see if we can get info from it
        If Not codingBox.SFPNotInserted Then
            currentChannel = ReadChannel(&H51, &H90, codingBox)
        Else
            currentChannel = ReadChannel(&H50, &H70, codingBox)
        End If
        Dim counter As Integer = 0
        ' The laser is switched on for the retry reads and off afterwards. Both calls update
        ' laserOn and the laser button.
        TurnLaserOn(codingBox, laserOn)
        ' Keeps re-reading once a second, up to 15 more times, while the channel lies outside 1 to
        ' channelList.Count.
        While (currentChannel < 1 Or currentChannel > channelList.Count) And counter < 15
            'try again
            If Not codingBox.SFPNotInserted Then
                currentChannel = ReadChannel(&H51, &H90, codingBox)
            Else
                currentChannel = ReadChannel(&H50, &H70, codingBox)
            End If
            codingBox.waitFor(1000)
            counter += 1
        End While
        TurnLaserOff(codingBox, laserOn)
        If currentChannel >= 1 And currentChannel <= channelList.Count Then
            MainForm.lblCurrentWavelength.Text = channelList(currentChannel)("wavelength")
            MainForm.lblITUChannel.Text = channelList(currentChannel)("ituChannel")
            MainForm.lblFrequency.Text = channelList(currentChannel)("frequency")
        Else
            MainForm.lblCurrentWavelength.Text = "Not a valid channel"
        End If

        MainForm.lstvWavelengths.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        MainForm.lstvWavelengths.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        ' Column 0 holds the row number, which is only used as the dictionary key, so it is
        ' hidden.
        MainForm.lstvWavelengths.Columns(0).Width = 0
        'get part number
        If Not codingBox.SFPNotInserted Then
            MainForm.lblPartNumber.Text = HexToASCII(GetPartNumber(codingBox))
            MainForm.lblSerialNumber.Text = HexToASCII(GetSerialNumber(codingBox))
        Else
            MainForm.lblPartNumber.Text = HexToASCII(GetPartNumber(codingBox, &H80))
            MainForm.lblSerialNumber.Text = HexToASCII(GetSerialNumber(codingBox, &H80))
        End If

        txThresholdValues = GetTXThresholdValues(codingBox)
        rxThresholdValues = GetRXThresholdValues(codingBox)
        tempThresholdValues = GetTemperatureThresholdValues(codingBox)
        currentThresholdValues = GetCurrentThresholdValues(codingBox)
        voltageThresholdValues = GetVoltageThresholdValues(codingBox)

        ' Each list needs at least four entries. The fallback from the threshold getters has only
        ' one.
        MainForm.lblTxHighAlarm.Text = txThresholdValues(0)
        MainForm.lblTxLowAlarm.Text = txThresholdValues(1)
        MainForm.lblTxHighWarning.Text = txThresholdValues(2)
        MainForm.lblTxLowWarning.Text = txThresholdValues(3)

        MainForm.lblRxHighAlarm.Text = rxThresholdValues(0)
        MainForm.lblRxLowAlarm.Text = rxThresholdValues(1)
        MainForm.lblRxHighWarning.Text = rxThresholdValues(2)
        MainForm.lblRxLowWarning.Text = rxThresholdValues(3)

        gridLoaded = True
        ' A ByRef parameter cannot be captured in a lambda, so the box is copied to a local for
        ' the ModuleRemoved exit clause.
        Dim exitBox As intCodingBoxDll = codingBox
        Dim currentEndTime As DateTime = DateTime.Now
        Dim currentTimer As Integer = 20000
        ' Pads the whole routine out to 20 s. The remaining time is 20000 ms minus the time
        ' elapsed since currentStartTime, and the wait ends early if ModuleRemoved turns True.
        currentTimer = currentTimer - ((currentEndTime - currentStartTime).TotalSeconds * 1000)
        codingBox.waitForWithExitClause(currentTimer, Function() ModuleRemoved(exitBox))
        MainForm.btnChangeChannel.Enabled = True
        MainForm.btnChangeChannel.Text = "Tune"
    End Sub

    ''' <summary>
    ''' Pads a frequency string to six characters. "196" becomes "196.00", "195.3" becomes "195.30",
    ''' and longer strings pass through unchanged. The result is typed Object.
    ''' </summary>
    Public Function FormatFrequency(currentFrequency As String)
        If currentFrequency.Length = 3 Then
            currentFrequency = currentFrequency + "."
        End If
        Return currentFrequency.PadRight(6, "0")
    End Function

#End Region

#Region "Utility Functions"
    ''' <summary>
    ''' Scans the string from its last character. Each nonzero digit at position k from the right
    ''' (starting at 0) adds 2^k. For example, "0101" gives 1 + 4 = 5. The result is a Double.
    ''' </summary>
    Public Function BinToDec(Bin As String)
        Dim Total As Double = 0
        Dim BinLen As Integer
        BinLen = Len(Bin)
        Dim pwrVal As Integer = 0
        Dim count As Integer = 0
        For count = 1 To BinLen
            pwrVal = Val(Mid$(Bin, BinLen, 1))
            BinLen = BinLen - 1
            If pwrVal <> "0" Then Total = Total + 2 ^ (count - 1)
        Next 'count
        Return Total
    End Function
    ''' <summary>
    ''' Turns each pair of hex digits into one character, so "4142" becomes "AB". An odd trailing
    ''' digit is ignored.
    ''' </summary>
    Public Shared Function HexToASCII(ByVal hex As String) As String
        Dim value As New StringBuilder(hex.Length \ 2)

        For i As Integer = 0 To hex.Length - 2 Step 2
            value.Append(Chr(Convert.ToByte(hex.Substring(i, 2), 16)))
        Next

        Return value.ToString
    End Function
#End Region

#Region "Laser"
    ''' <summary>
    ''' The direction depends only on the caller's laserOn flag, not on the hardware state.
    ''' </summary>
    Public Sub ToggleLaser(ByRef codingBox As SQXBox, ByRef laserOn As Boolean)
        If (Not laserOn) Then
            TurnLaserOn(codingBox, laserOn)
        Else
            TurnLaserOff(codingBox, laserOn)
        End If
    End Sub
    Public Sub TurnTxBitOn(ByRef codingBox As SQXBox, ByRef laserOn As Boolean)
        Dim tx_bit, bitMask As Object
        ' The mask is &H20 when an SFP is inserted or the board is Post23. Otherwise it is &H40,
        ' and QSFP falls into that case too.
        If Not codingBox.SFPNotInserted Or codingBox.Post23Board Then
            bitMask = &H20
        Else
            'XFP
            bitMask = &H40
        End If
        ' The value is read from register 0 and written to register 1. For example, a read of "05"
        ' with mask &H20 writes &H25.
        Dim currentBit As String = codingBox.rdI2C(&H38, &H0, &H1)
        tx_bit = Convert.ToByte(currentBit, 16) Or bitMask
        codingBox.wrI2C(&H38, &H1, {tx_bit})
    End Sub
    Public Sub TurnLaserOn(ByRef codingBox As SQXBox, ByRef laserOn As Boolean)
        ' On an SFPOnlyBoard the TX bit has the opposite sense, so the bit is cleared to switch
        ' the laser on. The button and laserOn are updated the same way on both paths.
        If Not codingBox.SFPOnlyBoard Then
            'normal sfp+ board
            TurnTxBitOn(codingBox, laserOn)

            MainForm.btnLaser.BackColor = Color.Green
            MainForm.btnLaser.Text = "Laser On"
            laserOn = True
        Else
            TurnTxBitOff(codingBox, laserOn)

            MainForm.btnLaser.BackColor = Color.Green
            MainForm.btnLaser.Text = "Laser On"
            laserOn = True
        End If
    End Sub
    Public Sub TurnLaserOff(ByRef codingBox As SQXBox, ByRef laserOn As Boolean)
        ' This mirrors TurnLaserOn: on an SFPOnlyBoard the bit is set to switch the laser off.
        If Not codingBox.SFPOnlyBoard Then
            'normal sfp+ board
            TurnTxBitOff(codingBox, laserOn)

            MainForm.btnLaser.BackColor = Color.Red
            MainForm.btnLaser.Text = "Laser Off"
            laserOn = False
        Else
            TurnTxBitOn(codingBox, laserOn)

            MainForm.btnLaser.BackColor = Color.Red
            MainForm.btnLaser.Text = "Laser Off"
            laserOn = False
        End If


    End Sub
    Public Sub TurnTxBitOff(ByRef codingBox As SQXBox, ByRef laserOn As Boolean)
        Dim tx_bit, bitMask As Object
        ' QSFP is assumed when both the SFP and XFP flags are set. In that case &H9F clears both
        ' &H20 and &H40. &HDF clears only &H20 and &HBF clears only &H40, which undoes the
        ' matching TurnTxBitOn masks.
        If codingBox.SFPNotInserted And codingBox.XFPNotInserted Then
            'QSFP
            bitMask = &H9F
        ElseIf Not codingBox.SFPNotInserted Or codingBox.Post23Board Then
            bitMask = &HDF
        Else
            'XFP
            bitMask = &HBF
        End If
        Dim currentBit As String = codingBox.rdI2C(&H38, &H0, &H1)
        ' For example, a read of "FF" with mask &HDF writes &HDF.
        tx_bit = Convert.ToByte(currentBit, 16) And bitMask
        codingBox.wrI2C(&H38, &H1, {tx_bit})
    End Sub
#End Region

#Region "Laser Power"
    ''' <summary>
    ''' As with ToggleLaser, only the passed flag decides the direction.
    ''' </summary>
    Public Sub TogglePower(ByRef codingBox As SQXBox, ByRef powerOn As Boolean)
        If (Not powerOn) Then
            TurnPowerOn(codingBox, powerOn)
        Else
            TurnPowerOff(codingBox, powerOn)
        End If
    End Sub
    ''' <summary>
    ''' Sets bit 0 using the same read-register-0, write-register-1 pattern as the TX bit.
    ''' </summary>
    Public Sub TurnPowerOn(ByRef codingBox As SQXBox, ByRef powerOn As Boolean)
        Dim powerBit As String = codingBox.rdI2C(&H38, &H0, &H1)
        Dim bitMask As Integer = &H1
        Dim powerByte As Integer = Convert.ToByte(powerBit, 16) Or bitMask
        codingBox.wrI2C(&H38, &H1, {powerByte})
        powerOn = True
    End Sub
    Public Sub TurnPowerOff(ByRef codingBox As SQXBox, ByRef powerOn As Boolean)
        Dim powerBit As String = codingBox.rdI2C(&H38, &H0, &H1)
        ' &HFE clears only bit 0, so the other bits read from register 0 are written back
        ' unchanged.
        Dim bitMask As Integer = &HFE
        Dim powerByte As Integer = Convert.ToByte(powerBit, 16) And bitMask
        codingBox.wrI2C(&H38, &H1, {powerByte})
        powerOn = False
    End Sub
    ''' <summary>
    ''' Two toggles with three waits take 3 × delay and leave powerOn, and the bit, back in their
    ''' starting state.
    ''' </summary>
    Public Sub powerCycle(ByRef codingBox As SQXBox, ByRef powerOn As Boolean, delay As Integer)
        codingBox.waitFor(delay)
        TogglePower(codingBox, powerOn)
        codingBox.waitFor(delay)
        TogglePower(codingBox, powerOn)
        codingBox.waitFor(delay)
    End Sub
#End Region

#Region "Module Detection"
    ''' <summary>
    ''' The QSFP flag is not checked here, so this is True only when both the SFP and XFP flags are
    ''' set.
    ''' </summary>
    Public Function ModuleRemoved(ByRef codingBox As SQXBox) As Boolean
        Return codingBox.SFPNotInserted And codingBox.XFPNotInserted
    End Function

#End Region

#Region "Values"
    ''' <summary>
    ''' Paging is done only for XFP or QSFP, by writing page to register &amp;H7F of &amp;H50. The
    ''' SFP path reads &amp;H51 with no page write.
    ''' </summary>
    Public Function CalculateTemperature(ByRef codingBox As SQXBox, location As Byte, offsets() As Integer, Optional page As Byte = 0)
        If Not codingBox.XFPNotInserted Or Not codingBox.QSFPNotInserted Then
            codingBox.wrI2C(&H50, &H7F, New Byte() {page})
        End If
        Dim returnList As List(Of Double) = New List(Of Double)

        For Each element In offsets
            Dim startTemperature = Convert.ToInt32(codingBox.rdI2C(location, element, &H2), 16)
            ' Each 16-bit word is treated as two's complement in units of 1/256. For example,
            ' "1980" = 6528 gives 25.5, and "FF00" has its top bit set, so its inverted bits
            ' 0000000011111111 = 255, plus 1 gives -256 and the result is -1.0.
            Dim temp As String = Convert.ToString(startTemperature, 2).PadLeft(16, "0")
            Dim value As Double

            Select Case temp.ElementAt(0)
                Case "1"
                    ' Swaps 0 and 1 through the temporary "2" to invert every bit before BinToDec.
                    temp = temp.Replace("0", "2").Replace("1", "0").Replace("2", "1")
                    Dim result = BinToDec(temp) + 1
                    result = result / -1
                    value = result
                    Exit Select
                Case "0"
                    value = BinToDec(temp)
                    Exit Select
                ' The padded string holds only 0s and 1s, so this branch is not reached for 16-bit
                ' reads. If it were, value would stay 0.
                Case Else
            End Select
            value = value / 256
            returnList.Add(value)
        Next

        Return returnList
    End Function
    ''' <summary>
    ''' Checks SFP first, then XFP, then QSFP, so the first matching flag wins. With no module, the
    ''' result is a one-element list holding 88.88.
    ''' </summary>
    Public Function GetTemperatureValue(ByRef codingBox As SQXBox)
        Dim addressHigh As Byte
        Dim offsets As Integer()
        If Not codingBox.SFPNotInserted Then
            addressHigh = &H51
            offsets = New Integer() {&H60}
        ElseIf Not codingBox.XFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H60}
        ElseIf Not codingBox.QSFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {22}
        Else
            Dim returnList As List(Of Double) = New List(Of Double)
            returnList.Add(88.88)
            Return returnList
        End If

        Return CalculateTemperature(codingBox, addressHigh, offsets, 0)
    End Function
    Public Function GetVoltageValue(ByRef codingBox As SQXBox)
        Dim addressHigh As Byte
        Dim offsets As Integer()
        If Not codingBox.SFPNotInserted Then
            addressHigh = &H51
            offsets = New Integer() {&H62}
        ElseIf Not codingBox.XFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {106}
        ElseIf Not codingBox.QSFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {26}
        Else
            Dim returnList As List(Of Double) = New List(Of Double)
            returnList.Add(88.88)
            Return returnList
        End If

        Return CalculateVoltage(codingBox, addressHigh, offsets, 0)
    End Function

    ''' <summary>
    ''' Each raw word is divided by 10000, so 33000 (&amp;H80E8) gives 3.3. Paging follows the same
    ''' XFP/QSFP rule as CalculateTemperature.
    ''' </summary>
    Public Function CalculateVoltage(ByRef codingBox As SQXBox, location As Byte, offsets() As Integer, Optional page As Byte = 0)
        If Not codingBox.XFPNotInserted Or Not codingBox.QSFPNotInserted Then
            codingBox.wrI2C(&H50, &H7F, New Byte() {page})
        End If
        Dim returnList As List(Of Double) = New List(Of Double)
        For Each element In offsets
            Dim result As Double
            Dim voltage = Convert.ToInt32(codingBox.rdI2C(location, element, &H2), 16)
            result = voltage / 10000
            returnList.Add(result)
        Next

        Return returnList
    End Function
    ''' <summary>
    ''' QSFP returns four readings, one per offset. SFP and XFP return one.
    ''' </summary>
    Public Function GetCurrentValue(ByRef codingBox As SQXBox)
        Dim addressHigh As Byte
        Dim offsets As Integer()
        If Not codingBox.SFPNotInserted Then
            addressHigh = &H51
            offsets = New Integer() {100}
        ElseIf Not codingBox.XFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {100}
        ElseIf Not codingBox.QSFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {42, 44, 46, 48}
        Else
            Dim returnList As List(Of Double) = New List(Of Double)
            returnList.Add(88.88)
            Return returnList
        End If

        Return CalculateCurrent(codingBox, addressHigh, offsets, 0)
    End Function

    Public Function CalculateCurrent(ByRef codingBox As SQXBox, location As Byte, offsets() As Integer, Optional page As Byte = 0)
        If Not codingBox.XFPNotInserted Or Not codingBox.QSFPNotInserted Then
            codingBox.wrI2C(&H50, &H7F, New Byte() {page})
        End If

        ' The extra write of 0 to register &H7E happens only for page &H11. The callers in this
        ' class pass 0 or 3.
        If page = &H11 Then
            codingBox.wrI2C(&H50, &H7E, New Byte() {&H0})
        End If

        Dim returnList As List(Of Double) = New List(Of Double)
        For Each element In offsets
            Dim currentReading = Convert.ToInt32(codingBox.rdI2C(location, element, &H2), 16)
            ' Raw × 2 / 1000, floored to two decimals. For example, 6000 gives 12.0, and 3001
            ' gives 6.002, which becomes 6.00.
            Dim result As Double = currentReading * 2
            result = result / 1000
            returnList.Add(Math.Floor((result) * 100) / 100)

        Next
        Return returnList
    End Function

    ''' <summary>
    ''' QSFP thresholds come from page 3 and return early. SFP and XFP use page 0. The four offsets
    ''' set the order of the list.
    ''' </summary>
    Public Function GetTemperatureThresholdValues(ByRef codingBox As SQXBox)
        Dim addressHigh As Byte
        Dim offsets As Integer()
        Dim page As Byte = 0
        If Not codingBox.SFPNotInserted Then
            addressHigh = &H51
            offsets = New Integer() {&H0, &H2, &H4, &H6}
        ElseIf Not codingBox.XFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H2, &H4, &H6, &H8}
        ElseIf Not codingBox.QSFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H80, &H82, &H84, &H86}
            Return CalculateTemperature(codingBox, addressHigh, offsets, 3)
        Else
            Dim returnList As List(Of Double) = New List(Of Double)
            returnList.Add(88.88)
            Return returnList
        End If

        Return CalculateTemperature(codingBox, addressHigh, offsets, page)
    End Function
    ''' <summary>
    ''' The QSFP branch uses page 3. The other paths use CalculateVoltage's default page 0.
    ''' </summary>
    Public Function GetVoltageThresholdValues(ByRef codingBox As SQXBox)
        Dim addressHigh As Byte
        Dim offsets As Integer()

        If Not codingBox.SFPNotInserted Then
            addressHigh = &H51
            offsets = New Integer() {&H8, &HA, &HC, &HE}
        ElseIf Not codingBox.XFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H2A, &H2C, &H2E, &H30}
        ElseIf Not codingBox.QSFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H90, &H92, &H94, &H96}
            Return CalculateVoltage(codingBox, addressHigh, offsets, 3)
        Else
            Dim returnList As List(Of Double) = New List(Of Double)
            returnList.Add(88.88)
            Return returnList
        End If

        Return CalculateVoltage(codingBox, addressHigh, offsets)
    End Function
    ''' <summary>
    ''' Offsets are in the same four-value order as the other threshold getters. QSFP reads page 3.
    ''' </summary>
    Public Function GetCurrentThresholdValues(ByRef codingBox As SQXBox)
        Dim addressHigh As Byte
        Dim offsets As Integer()

        If Not codingBox.SFPNotInserted Then
            addressHigh = &H51
            offsets = New Integer() {&H10, &H12, &H14, &H16}
        ElseIf Not codingBox.XFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H12, &H14, &H16, &H18}
        ElseIf Not codingBox.QSFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&HB8, &HBA, &HBC, &HBE}
            Return CalculateCurrent(codingBox, addressHigh, offsets, 3)
        Else
            Dim returnList As List(Of Double) = New List(Of Double)
            returnList.Add(88.88)
            Return returnList
        End If

        Return CalculateCurrent(codingBox, addressHigh, offsets)
    End Function
    ''' <summary>
    ''' QSFP returns four values, one per offset pair. Page 0 is used through the default argument.
    ''' </summary>
    Public Function GetTXValue(ByRef codingBox As SQXBox)
        Dim addressHigh As Byte
        Dim offsets As Integer()

        If Not codingBox.SFPNotInserted Then
            addressHigh = &H51
            offsets = New Integer() {&H66}
        ElseIf Not codingBox.XFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H66}
        ElseIf Not codingBox.QSFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H32, &H34, &H36, &H38}
        Else
            Dim returnList As List(Of Double) = New List(Of Double)
            returnList.Add(88.88)
            Return returnList
        End If

        Return CalculateTXValue(codingBox, addressHigh, offsets)
    End Function
    Public Function GetTXThresholdValues(ByRef codingBox As SQXBox)
        Dim addressHigh As Byte
        Dim offsets As Integer()

        If Not codingBox.SFPNotInserted Then
            addressHigh = &H51
            offsets = New Integer() {&H18, &H1A, &H1C, &H1E}
        ElseIf Not codingBox.XFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H1A, &H1C, &H1E, &H20}
        ElseIf Not codingBox.QSFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&HC0, &HC2, &HC4, &HC6}
            Return CalculateTXValue(codingBox, addressHigh, offsets, 3)
        Else
            Dim returnList As List(Of Double) = New List(Of Double)
            returnList.Add(88.88)
            Return returnList
        End If

        Return CalculateTXValue(codingBox, addressHigh, offsets)
    End Function
    ''' <summary>
    ''' With m = 1 and b = 0 the linear step leaves the raw value unchanged. The value is scaled by
    ''' 0.1 and /1000, then converted with 10·log10. For example, 10000 gives 1000 then 1, which is
    ''' 0 dBm.
    ''' </summary>
    Public Function CalculateTXValue(ByRef codingBox As SQXBox, location As Byte, offsets() As Integer, Optional page As Byte = 0)
        If Not codingBox.XFPNotInserted Or Not codingBox.QSFPNotInserted Then
            codingBox.wrI2C(&H50, &H7F, New Byte() {page})
        End If

        Dim m As Double = 1

        Dim b As Double = 0
        Dim returnList As List(Of Double) = New List(Of Double)
        For Each element In offsets
            Dim txValue As Double = Convert.ToInt32(codingBox.rdI2C(location, element, &H2), 16)
            Dim txValueMultiplied As Double = txValue * m + b
            Dim txValueMicrowatts As Double = txValueMultiplied * 0.1
            Dim txValueMilliwatts As Double = txValueMicrowatts / 1000
            Dim txValueDBM As Double = 10 * Math.Log10(txValueMilliwatts)
            ' A raw reading of 0 gives Log10(0) = negative infinity, which is replaced by 99.99.
            If (Double.IsInfinity(txValueDBM)) Then
                txValueDBM = 99.99
            End If
            ' Floor rounds negative values down. For example, -3.011 becomes -3.02.
            returnList.Add(Math.Floor((txValueDBM) * 100) / 100)
        Next

        Return returnList
    End Function
    Public Function GetRXValue(ByRef codingBox As SQXBox)
        Dim addressHigh As Byte
        Dim offsets As Integer()

        If Not codingBox.SFPNotInserted Then
            addressHigh = &H51
            offsets = New Integer() {&H68}
        ElseIf Not codingBox.XFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H68}
        ElseIf Not codingBox.QSFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H22, &H24, &H26, &H28}
        Else
            Dim returnList As List(Of Double) = New List(Of Double)
            returnList.Add(88.88)
            Return returnList
        End If

        ' &H11 is passed as the page, so XFP and QSFP reads write &H11 to register &H7F first. SFP
        ' reads do no paging.
        Return CalculateRXValue(codingBox, addressHigh, offsets, &H11)
    End Function
    Public Function GetRXThresholdValues(ByRef codingBox As SQXBox)
        Dim addressHigh As Byte
        Dim offsets As Integer()
        Dim page As Byte = 0
        If Not codingBox.SFPNotInserted Then
            addressHigh = &H51
            offsets = New Integer() {&H20, &H22, &H24, &H26}
        ElseIf Not codingBox.XFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&H22, &H24, &H26, &H28}
        ElseIf Not codingBox.QSFPNotInserted Then
            addressHigh = &H50
            offsets = New Integer() {&HB0, &HB2, &HB4, &HB6}
            Return CalculateRXValue(codingBox, addressHigh, offsets, 3)
        Else
            Dim returnList As List(Of Double) = New List(Of Double)
            returnList.Add(88.88)
            Return returnList
        End If

        Return CalculateRXValue(codingBox, addressHigh, offsets, page)
    End Function
    ''' <summary>
    ''' With only A1 = 1, the polynomial reduces to the raw value. The conversion then matches
    ''' CalculateTXValue. For example, raw 5000 gives 0.5 mW, and 10·log10(0.5) = -3.0103 floors to
    ''' -3.02.
    ''' </summary>
    Public Function CalculateRXValue(ByRef codingBox As SQXBox, location As Byte, offsets() As Integer, Optional page As Byte = 0)
        If Not codingBox.XFPNotInserted Or Not codingBox.QSFPNotInserted Then
            codingBox.wrI2C(&H50, &H7F, New Byte() {page})
        End If

        Dim A0 As Double = 0
        Dim A1 As Double = 1
        Dim A2 As Double = 0
        Dim A3 As Double = 0
        Dim A4 As Double = 0
        Dim returnList As List(Of Double) = New List(Of Double)
        For Each element In offsets
            Dim rxValue As Double = Convert.ToInt32(codingBox.rdI2C(location, element, &H2), 16)
            Dim rxValueMultiplied As Double = A4 * rxValue ^ 4 + A3 * rxValue ^ 3 + A2 * rxValue ^ 2 + A1 * rxValue ^ 1 + A0
            Dim rxValueMicrowatts As Double = rxValueMultiplied * 0.1
            Dim rxValueMilliwatts As Double = rxValueMicrowatts / 1000
            Dim rxValueDBM As Double = 10 * Math.Log10(rxValueMilliwatts)
            If (Double.IsInfinity(rxValueDBM)) Then
                rxValueDBM = 99.99
            End If

            returnList.Add(Math.Floor((rxValueDBM) * 100) / 100)
        Next

        Return returnList
    End Function
#End Region

End Class
