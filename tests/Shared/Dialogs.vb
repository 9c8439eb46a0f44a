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

    ''' <summary>The folder of this run where file dialogs answered with OK save and open.</summary>
    Public ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName

    ''' <summary>The name typed into a file dialog that shows none.</summary>
    Public Property FileName As String = ""

    ''' <summary>Where a file dialog answered with OK takes the file of this name.</summary>
    Public Function saved(ByVal name As String) As String
        Return IO.Path.Combine(Folder, name)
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
            ' OK is its accept button's click, which a file dialog needs to take its file name,
            ' typed as a full path in Folder. Answered on the dialog's own thread.
            f.BeginInvoke(New MethodInvoker(Sub()
                                                Dim file_name = f.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                                                If file_name IsNot Nothing Then file_name.Text = saved(If(file_name.Text = "", FileName, IO.Path.GetFileName(file_name.Text)))
                                                If result = DialogResult.OK AndAlso f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.DialogResult = result
                                            End Sub))
        Next
    End Sub
End Module
