' Drives an I2C bus through an FT4222 USB bridge that is opened with D2XX calls. connect opens
' device index 0, sets the bus rate and writes start-up values to registers of the device at &H38.
' Writes go through wrI2C, which puts the register offset in front of the data. Reads go through
' rdI2C, which writes the offset and then reads one byte at a time into a hex string. The presence
' and board properties build on rdI2C. All calls share handle, _I2CAddress and _ByteArray, so
' connect must succeed before any bus access.
Imports SolreTro.D2XX_Unit_NET

Public Class SQXbox
    Implements HardwareCommLibrary.intCodingBoxDll
    ''' <summary>
    ''' A value of zero means no device is open. connect uses this to skip reopening, and Disconnect
    ''' sets it back to zero.
    ''' </summary>
    Private handle As Integer
    Property I2CAddress() As UShort
        Get
            Return _I2CAddress
        End Get
        Set(Value As UShort)
            ' TestHexByte shows a message box for values above 255 before the assignment.
            TestHexByte(Value, "I2CAddress")
            _I2CAddress = Value
        End Set
    End Property

    Private _I2CAddress As UShort

    Property ByteData() As UShort
        Get
            Return _ByteData
        End Get
        Set(Value As UShort)
            TestHexByte(Value, "ByteData")
            _ByteData = Value
        End Set
    End Property

    Private _ByteData As Byte

    Property ByteArray() As Byte()
        Get
            Return _ByteArray
        End Get
        Set(Value As Byte())
            _ByteArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Receives the byte count reported by each FT4222 read or write.
    ''' </summary>
    Private _sizeTransferred As UShort

    Property I2CRate As UShort
        Get
            Return _I2CRate
        End Get
        Set(value As UShort)
            ' Re-initialises the FT4222 as I2C master at this rate on the current handle, so a
            ' device must already be open.
            FT4222_I2CMaster_Init(handle, value)
            _I2CRate = value
        End Set

    End Property
    Private _I2CRate As UShort
    Private _ByteArray() As Byte

    ''' <summary>
    ''' Checks to see if it's a valid hex byte if not displays error message
    ''' </summary>
    Private Function TestHexByte(intbyte As Short, varName As String) As Boolean
        ' For example, 256 shows the message and returns False, while 255 returns True.
        If intbyte > 255 Then
            MsgBox(varName & " is not a valid hex byte, value: " & intbyte)
            Return False
        End If
        Return True
    End Function


    Public Function connect() As Integer
        Dim retval As Integer

        ' If a device is already open, this returns 0 without opening it again.
        If handle <> 0 Then Return 0

        Try
            handle = 0
            ' Opens the first D2XX device, and the driver fills handle by reference.
            retval = FT_OpenByIndex(0, handle)
            If retval = FT_STATUS.FT_OK Then
                Console.WriteLine("Connected to QSFP-DD - Handle: " & handle)

                I2CRate = 100
                'PCF8551 on SFP
                wrI2C(&H38, &H3, {&H1E})
                ' Pauses 100 ms while UI events still run. Passing the current address leaves
                ' I2CAddress unchanged.
                waitFor(100, I2CAddress)

                ' SFPOnlyBoard performs a bus read from &H57, which also repoints I2CAddress
                ' through rdI2C. That is why the following wrI2C sets &H38 again.
                If SFPOnlyBoard = False Then
                    wrI2C(&H38, &H1, {&H1})
                    waitFor(100, I2CAddress)
                Else
                    wrI2C(&H38, &H1, {&H21})
                    waitFor(100, I2CAddress)
                End If

            Else
                Console.WriteLine("Failed to connect to QSFP-DD Board - Error Code: " & retval)
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
            Console.Write(ex.StackTrace)
            ' -1 marks an exception; otherwise the D2XX open status is returned.
            Return -1
        End Try

        Return retval
    End Function
    Public Sub Disconnect()
        'PCF8551 on QSFP-DD
        wrI2C(&H38, &H1, {&H0})

        ' Releases FT4222 mode, closes the handle, and then zeroes it so that connect can open the
        ' device again.
        FT4222_UnInitialize(handle)
        FT_Close(handle)
        handle = 0

    End Sub

    Public Sub wrSingleByte(Data As Byte)
        _ByteArray = New Byte(0) {}
        ByteArray(0) = Data
        ' In VB, comparing with Nothing tests for 0 here. The write still goes ahead after the
        ' message.
        If I2CAddress = Nothing Then MsgBox("No I2C Address set")
        Dim I2CRetval As Integer = FT4222_I2CMaster_Write(handle, _I2CAddress, _ByteArray(0), 1, _sizeTransferred)
        If I2CRetval <> FT_STATUS.FT_OK Then Console.WriteLine("failed to write to universal coder")
    End Sub

    Public Function wrI2C(I2CWriteAddress As Short, offset As Byte, Data As Byte()) As Integer

        Dim retval As Integer
        Me.I2CAddress = CUShort(I2CWriteAddress)
        ' New Byte(n) has n+1 elements. For example, wrI2C(&H38, &H3, {&H1E}) sends &H03 &H1E to
        ' address &H38.
        _ByteArray = New Byte(Data.Length) {}
        _ByteArray(0) = offset
        Array.Copy(Data, 0, _ByteArray, 1, Data.Length)

        If I2CAddress = Nothing Then MsgBox("No I2C Address set")
        retval = FT4222_I2CMaster_Write(handle, _I2CAddress, _ByteArray(0), CUShort(_ByteArray.Length), _sizeTransferred)
        If retval <> FT_STATUS.FT_OK Then Console.WriteLine("failed to write to universal coder")
        Return retval
    End Function

    ''' <summary>
    ''' Does not send an offset, so it reads from whatever address and register pointer the previous
    ''' calls left. A device that does not answer reads as &HFF, as the idle bus does.
    ''' </summary>
    Public Function rdSingleByte() As Byte
        If I2CAddress = Nothing Then MsgBox("No I2C Address set")
        ' On a failed read, the driver status is dropped and &HFF is returned instead.
        If FT4222_I2CMaster_Read(handle, _I2CAddress, _ByteData, 1, _sizeTransferred) <> FT_STATUS.FT_OK Then _ByteData = &HFF
        Return _ByteData
    End Function

    Public Function rdI2C(deviceAddress As Short, offset As Byte, length As Integer) As String
        Dim returnString As String = ""
        ' The wait sets I2CAddress to deviceAddress, so that the offset write and the reads that
        ' follow target that device.
        waitFor(5, deviceAddress)
        wrSingleByte(offset)
        For loopIndex As Integer = 1 To length
            ' Each byte becomes two hex digits, so the bytes 5 and &HAB give "05AB", and a length
            ' of 0 gives "".
            returnString += Hex(rdSingleByte()).PadLeft(2, "0"c)
        Next
        Return returnString
    End Function
    Private delayTime As Integer = 150

    ReadOnly Property SFPNotInserted As Boolean
        Get
            Dim mask As Integer = &H2
            ' Tests bit 1 of register 0. A read of &H02 gives True, and &H00 gives False.
            Return Not ((Convert.ToInt32(rdI2C(&H38, 0, 1), 16) And mask) / mask = 0)
        End Get

    End Property
    ReadOnly Property XFPNotInserted As Boolean
        Get
            Dim mask As Integer = &H4

            ' On an SFP-only board this returns True without reading the register.
            If SFPOnlyBoard() Then Return True

            Return Not ((Convert.ToInt32(rdI2C(&H38, 0, 1), 16) And mask) / mask = 0)
        End Get

    End Property
    ReadOnly Property QSFPNotInserted As Boolean
        Get
            Dim mask As Integer = &H8

            If SFPOnlyBoard() Then Return True

            Return Not ((Convert.ToInt32(rdI2C(&H38, 0, 1), 16) And mask) / mask = 0)
        End Get

    End Property
    ReadOnly Property SFPOnlyBoard As Boolean
        Get
            ' Reads 23 bytes from offset 0 and turns the hex text back into characters.
            Dim SQXVersion As String = TuningLogic.HexToASCII(rdI2C(&H57, 0, 23))

            If SQXVersion.Contains("SQX") Then Return False
            Return True
        End Get

    End Property
    ReadOnly Property Post23Board As Boolean
        Get
            ' A board built after 2023 has its year in the same ID text, e.g. "SQX QSFP-DD Board 2024".
            Dim year As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(TuningLogic.HexToASCII(rdI2C(&H57, 0, 23)), "\d{4}")
            ' Takes the first run of four digits. Text with no such run gives False.
            Return year.Success AndAlso CInt(year.Value) > 2023
        End Get
    End Property

    Public Sub waitFor(msToDelay, Optional newI2cAddress = Nothing)
        ' msToDelay is untyped and divided into seconds, so 100 waits 0.1 s. Application.DoEvents
        ' lets other UI handlers run during the wait.
        Dim timeToRunUntil As DateTime = DateTime.Now.AddSeconds(msToDelay / 1000)
        Dim timeRemaining As TimeSpan
        Do
            timeRemaining = timeToRunUntil.Subtract(DateTime.Now)
            Application.DoEvents()
        Loop Until timeRemaining.TotalSeconds <= 0
        ' An address of 0 equals Nothing, so it is never applied here.
        If newI2cAddress <> Nothing Then I2CAddress = newI2cAddress
    End Sub

    ''' <summary>
    ''' The same wait as waitFor, ended early as soon as exitClause returns True.
    ''' </summary>
    Public Sub waitForWithExitClause(msToDelay As Integer, exitClause As Func(Of Boolean))
        ' Thanks to OrElse, exitClause is called only while time remains, once after each DoEvents
        ' pass.
        Dim timeToRunUntil As DateTime = DateTime.Now.AddSeconds(msToDelay / 1000)
        Do
            Application.DoEvents()
        Loop Until DateTime.Now >= timeToRunUntil OrElse exitClause()
    End Sub

End Class
