''' <summary>
''' Checks SQXbox against board files that Board.Connect writes. Connecting and disconnecting set
''' the power bits of the expander at &amp;H38, and the board kind comes from the ID text at
''' &amp;H57. Module presence comes from the expander's input levels, and raw I2C reads return hex
''' text.
''' </summary>
Public Class SQXboxTests
    <Fact>
    Sub ConnectSetsTheExpanderDirectionAndPowersTheModule()
        Dim box As SQXbox = Board.Connect(SqxBoard, Sfp)
        ' Register 3 holds &H1E, the same bits that the NoModule input level has high. Register 1
        ' holds the power bit &H1.
        Assert.Equal(&H1E, Expander(box, 3))
        Assert.Equal(&H1, Expander(box, 1))
        ' On an SFP-only board the SFP's TX line is raised with the power.
        Assert.Equal(&H21, Expander(Board.Connect(SfpOnlyBoard, Sfp), 1))
    End Sub

    <Fact>
    Sub ConnectWithoutABoardReturnsTheDriversErrorCode()
        Environment.SetEnvironmentVariable("SQX_BOARD", Nothing)
        ' With SQX_BOARD cleared there is no board to open, so connect returns the driver's
        ' nonzero status, here 2, rather than raising an exception.
        Assert.Equal(2, New SQXbox().connect())
    End Sub

    <Fact>
    Sub DisconnectPowersTheModuleOffAndClosesTheDriver()
        Dim box As SQXbox = Board.Connect(SqxBoard, Sfp)
        box.Disconnect()
        Assert.Equal(0, Expander(box, 1))
        ' Closed, so connect opens and powers the board again.
        Assert.Equal(0, box.connect())
        Assert.Equal(&H1, Expander(box, 1))
    End Sub

    <Theory>
    <InlineData(Sfp, False, True, True)>
    <InlineData(Xfp, True, False, True)>
    <InlineData(Qsfp, True, True, False)>
    <InlineData(NoModule, True, True, True)>
    Sub DetectsTheModuleFromTheExpanderInputs(levels As String, sfpOut As Boolean, xfpOut As Boolean, qsfpOut As Boolean)
        ' An input bit that reads low marks a module: &H02 an SFP, &H04 an XFP and &H08 a QSFP.
        ' ModuleRemoved is true only when there is neither an SFP nor an XFP, so a QSFP on its own
        ' counts as removed.
        Dim box As SQXbox = Board.Connect(SqxBoard, levels)
        Assert.Equal(sfpOut, box.SFPNotInserted)
        Assert.Equal(xfpOut, box.XFPNotInserted)
        Assert.Equal(qsfpOut, box.QSFPNotInserted)
        Assert.Equal(sfpOut And xfpOut, New TuningLogic().ModuleRemoved(box))
    End Sub

    <Fact>
    Sub TellsTheBoardKindFromItsIdText()
        Dim sqx As SQXbox = Board.Connect(SqxBoard, Xfp)
        Assert.False(sqx.SFPOnlyBoard)
        ' Post23Board is true for the ID ending 2024 but false for the one ending 2023 and for the
        ' SFP-only ID.
        Assert.True(sqx.Post23Board)
        Assert.False(Board.Connect("SQX XFP Board 2023", Xfp).Post23Board)
        Dim sfpOnly As SQXbox = Board.Connect(SfpOnlyBoard, Xfp)
        Assert.True(sfpOnly.SFPOnlyBoard)
        Assert.False(sfpOnly.Post23Board)
        ' An SFP-only board has no XFP or QSFP port, whatever the expander reads.
        Assert.True(sfpOnly.XFPNotInserted)
        Assert.True(Board.Connect(SfpOnlyBoard, Qsfp).QSFPNotInserted)
    End Sub

    <Fact>
    Sub ExitClauseEndsTheWaitEarly()
        Dim box As New SQXbox
        Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        box.waitForWithExitClause(300, Function() False)
        ' The upper bounds leave room for slow machines. A false exit clause must still wait the
        ' full 300 ms, while a true one returns long before 10000 ms.
        Assert.InRange(watch.ElapsedMilliseconds, 300, 2000)
        watch.Restart()
        box.waitForWithExitClause(10000, Function() True)
        Assert.InRange(watch.ElapsedMilliseconds, 0, 1000)
    End Sub

    <Fact>
    Sub RawI2CReadsHexTextAndReportsADeviceThatDoesNotAnswer()
        Dim box As SQXbox = Board.Connect(SqxBoard, Sfp, "51 0 60 0A 1E")
        Assert.Equal("0A1E", box.rdI2C(&H51, &H60, 2))
        ' Not the byte that the last read left.
        Assert.Equal("FFFF", box.rdI2C(&H52, 0, 2))
        ' A device that has no data in the board file reads FF for every byte and returns a
        ' nonzero status for any write.
        Assert.NotEqual(0, box.wrI2C(&H52, 0, {&H1}))
    End Sub
End Class
