''' <summary>
''' What SQXbox calls of the FTDI D2XX driver and of LibFT4222, the FT4222 USB-to-I2C bridge library.
''' </summary>
Public Module D2XX_Unit_NET
    Public Enum FT_STATUS As UInteger
        FT_OK = 0
    End Enum

    Public Declare Function FT_OpenByIndex Lib "ftd2xx.dll" (ByVal iDevice As UInteger, ByRef ftHandle As Integer) As FT_STATUS
    Public Declare Function FT_Close Lib "ftd2xx.dll" (ByVal ftHandle As Integer) As FT_STATUS

    ' buffer is the first byte of bufferSize bytes that the driver writes out or reads into.
    Public Declare Function FT4222_I2CMaster_Init Lib "LibFT4222.dll" (ByVal ftHandle As Integer, ByVal kbps As UInteger) As Integer
    Public Declare Function FT4222_I2CMaster_Write Lib "LibFT4222.dll" (ByVal ftHandle As Integer, ByVal deviceAddress As UShort, ByRef buffer As Byte, ByVal bufferSize As UShort, ByRef sizeTransferred As UShort) As Integer
    Public Declare Function FT4222_I2CMaster_Read Lib "LibFT4222.dll" (ByVal ftHandle As Integer, ByVal deviceAddress As UShort, ByRef buffer As Byte, ByVal bufferSize As UShort, ByRef sizeTransferred As UShort) As Integer
    Public Declare Function FT4222_UnInitialize Lib "LibFT4222.dll" (ByVal ftHandle As Integer) As Integer
End Module
