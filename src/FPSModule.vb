' Wraps one shared ProcCounter so callers update, count and then wait each cycle.
Imports FPSControl.FPSControl

Friend Module FPSModule
    Private vFPS As New ProcCounter(60)

    Public Sub fps_UpdateTime()
        vFPS.UpdateTime()
        vFPS.Count()
    End Sub

    Public Sub fps_WaitforNext()
        vFPS.Wait()
    End Sub

End Module
