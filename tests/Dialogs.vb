''' <summary>
''' While a test runs, answers each modal dialog the program opens: message boxes get the given
''' answer, other dialogs go to the test's own handler. The caption of every message box is kept.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Friend ReadOnly MessageCaptions As New List(Of String)
    Private WithEvents _timer As New Timer With {.Interval = 50}
    Private ReadOnly _answer As DialogResult
    Private ReadOnly _handler As Action(Of Form)
    Private ReadOnly _handled As New List(Of Form)

    Friend Sub New(answer As DialogResult, Optional handler As Action(Of Form) = Nothing)
        _answer = answer
        _handler = handler
        _timer.Start()
    End Sub

    Private Sub AnswerOpenDialogs(sender As Object, e As EventArgs) Handles _timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Modal AndAlso f.Visible AndAlso Not _handled.Contains(f) Then
                _handled.Add(f)
                If f.GetType().Name = "MessageBoxForm" Then
                    MessageCaptions.Add(f.Text)
                    f.DialogResult = _answer
                ElseIf _handler IsNot Nothing Then
                    ' run after this tick, so dialogs the handler opens are answered too
                    f.BeginInvoke(_handler, f)
                End If
            End If
        Next
    End Sub

    Friend ReadOnly Property ErrorShown As Boolean
        Get
            Return MessageCaptions.Contains("More Information")
        End Get
    End Property

    ''' <summary>Types an answer into an InputBox and presses its OK button.</summary>
    Friend Shared Sub AnswerInputBox(f As Form, answer As String)
        f.Controls.OfType(Of TextBox).Single().Text = answer
        f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Stop()
        _timer.Dispose()
    End Sub

End Class
