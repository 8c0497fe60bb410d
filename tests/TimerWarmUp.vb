<Assembly: AssemblyFixture(GetType(TimerWarmUp))>

''' <summary>
''' Starts Mono's timer before the runner's last Task.Delay does: started first while the runner
''' shuts down, it aborts the process after the tests have passed.
''' </summary>
Public Class TimerWarmUp
    Public Sub New()
        Threading.Tasks.Task.Delay(1).Wait()
    End Sub
End Class
