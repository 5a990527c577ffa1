Namespace Global.HardwareCommLibrary
    ''' <summary>
    ''' A coding box as the exit clause of TuningLogic.GenerateGrid captures it; SQXbox implements it.
    ''' </summary>
    Public Interface intCodingBoxDll
    End Interface
End Namespace
