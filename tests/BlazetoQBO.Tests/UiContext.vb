Imports System.Threading

''' <summary>
''' The test thread's synchronization context: like the WinForms one it runs continuations on the
''' test thread's message loop, and it counts the program's Async Sub handlers still running, so a
''' test can wait for them.
''' </summary>
Friend Class UiContext
    Inherits SynchronizationContext

    Private ReadOnly Marshal As New Control
    Private Running As Integer

    Public Sub New()
        Marshal.CreateControl()
        Dim created = Marshal.Handle
    End Sub

    Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
        Marshal.BeginInvoke(d, state)
    End Sub

    Public Overrides Sub Send(d As SendOrPostCallback, state As Object)
        Marshal.Invoke(d, state)
    End Sub

    Public Overrides Function CreateCopy() As SynchronizationContext
        Return Me
    End Function

    Public Overrides Sub OperationStarted()
        Interlocked.Increment(Running)
    End Sub

    Public Overrides Sub OperationCompleted()
        Interlocked.Decrement(Running)
    End Sub

    ''' <summary>
    ''' Runs the message loop until every Async Sub started here, and the task if one is given,
    ''' has finished.
    ''' </summary>
    Public Sub WaitAll(Optional task As Task = Nothing)
        Dim deadline = Date.Now.AddSeconds(120)
        While Running > 0 OrElse (task IsNot Nothing AndAlso Not task.IsCompleted)
            If Date.Now > deadline Then Throw New TimeoutException("The program's handlers did not finish.")
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    Private Shared ReadOnly Instance As New Lazy(Of UiContext)(Function() New UiContext)

    ''' <summary>Installs the context on the test thread and returns it.</summary>
    Public Shared Function Current() As UiContext
        SetSynchronizationContext(Instance.Value)
        Return Instance.Value
    End Function
End Class
