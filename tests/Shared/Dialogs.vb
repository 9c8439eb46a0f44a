''' <summary>
''' Answers the modal dialogs that the code under test opens (message boxes, file dialogs, forms),
''' so that no test waits on one; their texts are kept in Seen.
''' </summary>
Public Module Dialogs
    Public ReadOnly Seen As New List(Of String)
    ''' <summary>The answers given in turn; OK once none is left.</summary>
    Public ReadOnly Answers As New Queue(Of DialogResult)
    <ThreadStatic> Private _timer As Timer
    Private ReadOnly _answered As New HashSet(Of Form)

    ''' <summary>Starts answering on this thread, with no dialog seen yet.</summary>
    Public Sub watch(ParamArray answers_in_turn As DialogResult())
        If Started.Loaded Is Nothing Then Return
        Seen.Clear()
        Answers.Clear()
        For Each a In answers_in_turn
            Answers.Enqueue(a)
        Next
        If _timer Is Nothing Then
            _timer = New Timer With {.Interval = 100}
            AddHandler _timer.Tick, AddressOf answer
            _timer.Start()
        End If
    End Sub

    Private Sub answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            ' The progress dialog closes itself when the work is done.
            If Not f.Modal OrElse f.GetType.Name = "FormProgress" Then Continue For
            ' One still open after its answer (a file dialog with no file chosen) is cancelled.
            If _answered.Contains(f) Then f.DialogResult = DialogResult.Cancel : Continue For
            _answered.Add(f)
            ' A message box keeps its message in a field of its own.
            Dim field = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Seen.Add(If(field Is Nothing, f.Text, CStr(field.GetValue(f))))
            Dim result = If(Answers.Count > 0, Answers.Dequeue, DialogResult.OK)
            ' OK is its accept button's click, which a file dialog needs to take its file name.
            If result = DialogResult.OK AndAlso f.AcceptButton IsNot Nothing Then
                f.BeginInvoke(New MethodInvoker(AddressOf f.AcceptButton.PerformClick))
            Else
                f.DialogResult = result
            End If
        Next
    End Sub
End Module
