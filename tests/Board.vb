''' <summary>
''' Each test writes its own board file for the device stand-in (stubs/sqxboard.c) and connects a new
''' SQXbox to it, as MainForm does on load.
''' </summary>
Module Board
    Public Const SqxBoard As String = "SQX SFP+ Board 2024"
    Public Const OlderSqxBoard As String = "SQX XFP Board 2020"
    Public Const SfpOnlyBoard As String = "SFP+ Board"
    ' Expander input levels (register 0 of &H38): a low bit &H02, &H04 or &H08 is a module present.
    Public Const Sfp As String = "38 0 0 1C"
    Public Const Xfp As String = "38 0 0 1A"
    Public Const Qsfp As String = "38 0 0 16"
    Public Const NoModule As String = "38 0 0 1E"

    ''' <summary>
    ''' Writes the board ID text at &H57 and the given lines ("device page offset byte ...", in hex),
    ''' points SQX_BOARD at the file and connects.
    ''' </summary>
    Function Connect(id As String, ParamArray lines() As String) As SQXbox
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(path, lines.Concat({"57 0 0 " & Ascii(id, 23)}))
        Environment.SetEnvironmentVariable("SQX_BOARD", path)
        Dim box As New SQXbox
        Assert.Equal(0, box.connect())
        Return box
    End Function

    ''' <summary>
    ''' Text padded with spaces to length bytes, as hex for a board file line.
    ''' </summary>
    Function Ascii(text As String, length As Integer) As String
        Return BitConverter.ToString(Global.System.Text.Encoding.ASCII.GetBytes(text.PadRight(length))).Replace("-", " ")
    End Function

    Function Expander(box As SQXbox, register As Byte) As Integer
        Return Convert.ToInt32(box.rdI2C(&H38, register, 1), 16)
    End Function

    ''' <summary>
    ''' The MainForm default instance, the one that TuningLogic writes to.
    ''' </summary>
    Function Form() As MainForm
        Return Global.SolreTro.My.MyProject.Forms.MainForm
    End Function
End Module
