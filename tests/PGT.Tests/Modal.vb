Imports System.Reflection

''' <summary>
''' Answers, in turn, the modal windows that a job opens: message boxes, input boxes, file dialogs
''' and the program's own dialogs. A timer on the test's thread hands the topmost modal window to
''' the next answer, once for each showing; a window left with no answer is closed and recorded,
''' so a test fails rather than hangs.
''' </summary>
Friend Class Modal
    Implements IDisposable

    Private ReadOnly mAnswers As Queue(Of Action(Of Form))
    Private ReadOnly mAnswered As New HashSet(Of Form)
    Private ReadOnly mTimer As New Timer With {.Interval = 50}
    ''' <summary>
    ''' Each window answered, as "title: text".
    ''' </summary>
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ParamArray answers() As Action(Of Form))
        mAnswers = New Queue(Of Action(Of Form))(answers)
        AddHandler mTimer.Tick, AddressOf Tick
        mTimer.Start()
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.Modal AndAlso Not mAnswered.Contains(x))
        If f Is Nothing Then Return
        mAnswered.Add(f)
        AddHandler f.VisibleChanged, AddressOf Hidden
        Seen.Add(Describe(f))
        Dim Answer As Action(Of Form) = If(mAnswers.Count > 0, mAnswers.Dequeue(), Sub(x)
                                                                                       Seen.Add("UNANSWERED")
                                                                                       x.Close()
                                                                                   End Sub)
        ' The answer runs from the message loop rather than inside the tick, because Mono fires
        ' no timer while its tick runs and an answer may open another modal window.
        f.BeginInvoke(Sub()
                          ' Mono keeps a dialog's last result when it is shown again, so it is
                          ' cleared, as ShowDialog clears it on Windows.
                          f.DialogResult = DialogResult.None
                          Answer(f)
                          ' A window that stays open with no result, such as a dialog whose check
                          ' failed, is answered again.
                          If f.DialogResult = DialogResult.None Then Hidden(f, EventArgs.Empty)
                      End Sub)
    End Sub

    Private Sub Hidden(sender As Object, e As EventArgs)
        Dim f As Form = DirectCast(sender, Form)
        If f.Visible AndAlso f.DialogResult <> DialogResult.None Then Return
        RemoveHandler f.VisibleChanged, AddressOf Hidden
        mAnswered.Remove(f)
    End Sub

    Private Shared Function Describe(f As Form) As String
        Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim body As String = If(text IsNot Nothing, CStr(text.GetValue(f)), String.Join(" ", f.Controls.OfType(Of Label).Select(Function(l) l.Text)))
        Return f.Text & ": " & body
    End Function

    ''' <summary>
    ''' Runs the messages until the condition holds, for at most the given seconds.
    ''' </summary>
    Public Shared Function PumpUntil(condition As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim stopAt As Date = Date.Now.AddSeconds(seconds)
        Do Until condition()
            If Date.Now > stopAt Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Stop()
        mTimer.Dispose()
    End Sub

    ''' <summary>
    ''' Clicks the button with this caption: "OK", "Yes", "No", "Cancel", "Open", "Save".
    ''' </summary>
    Public Shared Function Click(caption As String) As Action(Of Form)
        Return Sub(f) Controls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = caption).PerformClick()
    End Function

    ''' <summary>
    ''' Types the text into an input box and clicks OK.
    ''' </summary>
    Public Shared Function Type(text As String) As Action(Of Form)
        Return Sub(f)
                   Controls(f).OfType(Of TextBox).First().Text = text
                   Click("OK")(f)
               End Sub
    End Function

    ''' <summary>
    ''' Picks the file in an open or save dialog.
    ''' </summary>
    Public Shared Function Pick(path As String) As Action(Of Form)
        Return Sub(f)
                   Controls(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   Controls(f).OfType(Of Button).First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Fills one of the program's dialogs.
    ''' </summary>
    Public Shared Function Fill(Of T As Form)(action As Action(Of T)) As Action(Of Form)
        Return Sub(f) action(DirectCast(f, T))
    End Function

    Private Shared Function Controls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function
End Class
