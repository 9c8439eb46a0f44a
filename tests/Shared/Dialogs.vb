''' <summary>
''' Answers the modal dialogs that the code under test opens (message boxes, file dialogs, forms),
''' so that no test waits on one; their texts are kept in Seen.
''' </summary>
Public Module Dialogs
    Public ReadOnly Seen As New List(Of String)
    ''' <summary>The answers given in turn; OK once none is left.</summary>
    Public ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>Ticks on a pool thread, so that it answers while the test's thread waits.</summary>
    Private _timer As Threading.Timer
    Private ReadOnly _answered As New HashSet(Of Form)

    ''' <summary>Starts answering on this thread, with no dialog seen yet.</summary>
    Public Sub watch(ParamArray answers_in_turn As DialogResult())
        If Started.Loaded Is Nothing Then Return
        Seen.Clear()
        Answers.Clear()
        For Each a In answers_in_turn
            Answers.Enqueue(a)
        Next
        If _timer Is Nothing Then _timer = New Threading.Timer(AddressOf answer, Nothing, 300, 300)
    End Sub

    ''' <summary>Where a save dialog answered with OK wrote the file: the folder Mono's file dialog
    ''' recorded as shown last in an earlier run, else the working folder.</summary>
    Public Function saved(ByVal name As String) As String
        Dim config = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".mono", "mwf_config")
        Dim folder = If(IO.File.Exists(config), XDocument.Load(config).Descendants("value").First(Function(v) v.@name = "LastFolder").Value, Environment.CurrentDirectory)
        Return IO.Path.Combine(folder, name)
    End Function

    Private Sub answer(ByVal state As Object)
        Dim forms As List(Of Form)
        Try
            forms = Application.OpenForms.Cast(Of Form).ToList
        Catch ex As InvalidOperationException
            Return
        End Try
        For Each f As Form In forms
            ' The progress dialog closes itself when the work is done.
            If Not f.Modal OrElse f.GetType.Name = "FormProgress" Then Continue For
            ' One still open after its answer (a file dialog with no file chosen) is cancelled.
            If _answered.Contains(f) Then
                f.BeginInvoke(New MethodInvoker(Sub() f.DialogResult = DialogResult.Cancel))
                Continue For
            End If
            _answered.Add(f)
            ' A message box keeps its message in a field of its own.
            Dim field = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Seen.Add(If(field Is Nothing, f.Text, CStr(field.GetValue(f))))
            Dim result = If(Answers.Count > 0, Answers.Dequeue, DialogResult.OK)
            ' OK is its accept button's click, which a file dialog needs to take its file name.
            ' Answered on the dialog's own thread.
            f.BeginInvoke(New MethodInvoker(Sub()
                                                If result = DialogResult.OK AndAlso f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.DialogResult = result
                                            End Sub))
        Next
    End Sub
End Module
