Module Program
    ''' <summary>
    ''' Runs the MainForm default instance, the one that TuningLogic writes to.
    ''' </summary>
    Sub Main()
        Application.Run(MainForm)
    End Sub
End Module
