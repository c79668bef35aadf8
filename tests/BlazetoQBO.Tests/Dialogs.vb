Imports System.Reflection

''' <summary>
''' Answers the program's modal windows while a test runs, since tests run headless: each message
''' box is closed with the given answer and its text kept; any other modal form is handed to
''' OnForm, or closed.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Private WithEvents Ticker As New Timer With {.Interval = 50}
    Private ReadOnly Answer As DialogResult
    Public ReadOnly Texts As New List(Of String)
    Public OnForm As Action(Of Form)
    Private ReadOnly Handling As New HashSet(Of Form)

    Public Sub New(Optional answer As DialogResult = DialogResult.OK)
        Me.Answer = answer
        Ticker.Start()
    End Sub

    Public ReadOnly Property All As String
        Get
            Return String.Join(vbLf, Texts)
        End Get
    End Property

    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not open.Modal OrElse Not open.Visible OrElse Handling.Contains(open) Then Continue For
            Dim textField = open.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If textField IsNot Nothing Then
                Texts.Add(CStr(textField.GetValue(open)))
                open.DialogResult = Answer
            ElseIf OnForm IsNot Nothing Then
                ' Handed on through the message loop, so that the message boxes it opens are
                ' answered by later ticks.
                Handling.Add(open)
                open.BeginInvoke(OnForm, open)
            Else
                open.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
        ' The dialogs handed on are closed, not disposed, by the program; they and the others are
        ' disposed or finalized now, while the display is there.
        For Each handled In Handling
            handled.Dispose()
        Next
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
End Class
