' A progress dialog that runs on its own background thread while the calling thread does the work.
' The public instance is a controller: it builds a second, private instance that is the window
' actually shown, and the event handlers it wires on that window are its own methods, so they read
' and write the controller's flags. show starts the thread and blocks until the dialog is first
' activated or shown. After that, progress, add_log, title, end_process, show_message_on_dialog
' and show_dialog marshal onto the dialog thread with Invoke. Closing is refused until _closed is
' set by allow_close or close_progress_form. hide_temporary and show_again let the worker hide the
' dialog and bring it back.
Imports System.Threading
Public Class FormProgress
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _form_progress = New FormProgress(True)   '基本一度しか表示されないので

        Dim form As New Form
    End Sub
    ''' <summary>
    ''' Used only for the displayed instance, which does not build a further instance, so
    ''' construction stops after one level.
    ''' </summary>
    Private Sub New(for_ShowDialog As Boolean)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        inhibit_rtf_paste(Me.RichTextBoxLog)

    End Sub
    Private _form_owner As Form
    Private _thread As Threading.Thread
    Private _form_progress As FormProgress
    ''' <summary>
    ''' Starts unsignalled and is set once the dialog is activated or shown. Nothing in this class
    ''' resets it.
    ''' </summary>
    Private _thread_start As New ManualResetEvent(False)
    Private _progress_value As Integer
    Private _cancel As Boolean = False
    Private _message_log As String
    Private Delegate Function delegate_show_message_on_dialog_sync(message As String, msg_box_style As MsgBoxStyle) As Object
    ''' <summary>
    ''' A delegate that returns a value lets Invoke hand the message box result back to the calling
    ''' thread.
    ''' </summary>
    Private _del_show_message_on_dialog_sync As New delegate_show_message_on_dialog_sync(AddressOf show_message_on_dialog_sync)
    Private _wait_reopen As Boolean = False
    Private Delegate Sub delegate_show_dialog_form(frm_dialog As Form)
    Private _del_show_dialog_form As New delegate_show_dialog_form(AddressOf show_dialog_form)
    ''' <summary>
    ''' Must run before any method that invokes on the displayed form, because Invoke needs that
    ''' form's window handle to exist.
    ''' </summary>
    Public Sub show(form_owner As Form)

        _form_owner = form_owner

        _thread = New Threading.Thread(AddressOf show_form)
        _form_progress.ShowInTaskbar = Me.ShowInTaskbar

        ' As a background thread, it does not keep the process alive after the main threads end.
        _thread.IsBackground = True

        'subthread開始
        _thread.Start()
        'show_form内のフォームアクティベート後からの処理を待つ
        _thread_start.WaitOne()

        '開始メッセージ
        add_log(My.Resources.mes_0501)

    End Sub
    Private Sub show_form()

        With _form_progress

            AddHandler .Activated, AddressOf FormProgress_Activated
            ' Mono raises no Activated for a dialog shown on this thread; Shown signals it there.
            AddHandler .Shown, AddressOf FormProgress_Activated
            AddHandler .ButtonCancel.Click, AddressOf ButtonClose_Click
            AddHandler .FormClosing, AddressOf FormProgress_FormClosing

            If Not IsNothing(_form_owner) Then
                'ownerの存在するスクリーン上に表示する
                Dim scr As Rectangle = get_target_screen(_form_owner.Location).Bounds

                'オーナーフォームのスクリーン中央に移動
                .Location = New Point(scr.Left + (scr.Width - Me.Width) / 2, scr.Top + (scr.Height - Me.Height) / 2)
                ' Without Manual, ShowDialog would ignore the Location set above.
                .StartPosition = FormStartPosition.Manual
            End If

            'タイマー開始
            .TimerFormActivate.Start()
            'フォーム表示

            Do While _closed = False
                ' Hiding the form in hide_temporary ends ShowDialog. The inner loop then pumps
                ' messages until show_again clears _wait_reopen, and the outer loop reopens the
                ' dialog unless _closed has been set.
                .ShowDialog()
                While _wait_reopen = True
                    System.Windows.Forms.Application.DoEvents()
                End While
            Loop

        End With
    End Sub
    Public Property progress As Integer
        Get
            Return _form_progress.ProgressBar.Value
        End Get
        Set(value As Integer)
            ' While the dialog is hidden the new value is discarded rather than saved, so the bar
            ' keeps its old value.
            If _form_progress.Visible Then
                _progress_value = value
                _form_progress.Invoke(New MethodInvoker(AddressOf set_progress_value))
            End If
        End Set
    End Property
    Private Sub set_progress_value()
        _form_progress.ProgressBar.Value = _progress_value
    End Sub
    Public Sub dont_cancel()
        _form_progress.Invoke(New MethodInvoker(Sub() _form_progress.ButtonCancel.Enabled = False))
    End Sub
    Public Sub continue_activation(activate As Boolean)
        '「Clientメソッドを呼び出せるスレッドとは別のスレッドからアクセスされました。」
        'となる場合が有る為タイマーでアクティベート

        ' The timer is switched on the dialog's thread, so that its ticks run there.
        _form_progress.Invoke(New MethodInvoker(Sub() _form_progress.TimerFormActivate.Enabled = activate))
    End Sub
    ''' <summary>
    ''' Only a flag. The Cancel button sets it, and the working code must poll it to stop.
    ''' </summary>
    Public Property cancel As Boolean
        Get
            Return _cancel
        End Get
        Set(value As Boolean)
            _cancel = value
        End Set
    End Property
    Public Sub add_log(message As String)
        ' The message goes through a shared field. Because Invoke waits until add_log_thread has
        ' written it, the next call cannot overwrite it too early.
        _message_log = message
        _form_progress.Invoke(New MethodInvoker(AddressOf add_log_thread))
    End Sub
    Private Sub add_log_thread()

        With If(Not IsNothing(_form_progress), _form_progress, Me).RichTextBoxLog
            .SelectionStart = .TextLength
            ' Each entry is prefixed with the time in 24-hour HH:mm:ss and followed by a blank
            ' line.
            .SelectedText = "[" & Now.ToString("HH:mm:ss") & "] " & _message_log & vbCrLf & vbCrLf
            .ScrollToCaret()
        End With
    End Sub
    Public Sub end_process()
        _form_progress.Invoke(New MethodInvoker(AddressOf end_process_thread))
    End Sub
    ''' <summary>
    ''' Runs on the dialog thread, so the add_log call inside invokes on the form's own thread and
    ''' runs immediately.
    ''' </summary>
    Public Sub end_process_thread()
        With _form_progress

            .ButtonCancel.Text = My.Resources.mes_0502  'close
            add_log(My.Resources.mes_0503)
            .RichTextBoxLog.Focus()

        End With

        allow_close()

    End Sub
    Public Function show_message_on_dialog(message As String, msg_box_style As MsgBoxStyle) As MsgBoxResult
        ' Blocks the worker until the user answers the box, which is shown from the dialog thread.
        Return CInt(_form_progress.Invoke(_del_show_message_on_dialog_sync, message, msg_box_style))
    End Function
    Private Function show_message_on_dialog_sync(message, msg_box_style) As MsgBoxResult
        Return MsgBox(message, msg_box_style)
    End Function
    Public Function hide_temporary() As Boolean
        ' Spins while the Cancel click handler is still asking for confirmation, so the answer is
        ' known before the check below.
        Do
            '他スレッドでの読み込み中キャンセルの場合_canceling=false待ち
        Loop While _canceling

        If cancel Then
            Return False
        End If

        ' Set before hiding, so that show_form waits instead of reopening the dialog at once.
        _wait_reopen = True

        _form_progress.Invoke(New MethodInvoker(
            Sub()
                _form_progress.Visible = False
            End Sub))

        Return True

    End Function
    Public Sub show_again()
        _wait_reopen = False
        'show_form内でのshow_dialogが表示されるまで待つ
        Do
        Loop While _form_progress.Visible = False
    End Sub
    Public Sub show_dialog(frm As Form)
        '「Clientメソッドを呼び出せるスレッドとは別のスレッドからアクセスされました。」
        '対応として_form_progressからFormProgressでダイアログshowする

        Dim r As IAsyncResult = _form_progress.BeginInvoke(_form_progress._del_show_dialog_form, frm)
        ' EndInvoke keeps the caller waiting until the child dialog, owned by the progress form,
        ' is closed.
        _form_progress.EndInvoke(r)

    End Sub
    Private Sub show_dialog_form(frm_dialog As Form)
        ' The activation timer is paused while the child dialog is open, so its TopMost toggling
        ' does not run during that time.
        TimerFormActivate.Stop()

        frm_dialog.ShowDialog(Me)

        TimerFormActivate.Start()
    End Sub
    Private Sub FormProgress_Activated(sender As Object, e As EventArgs)
        ' Only Activated is removed. Shown still fires, but setting an already signalled event has
        ' no effect.
        RemoveHandler _form_progress.Activated, AddressOf FormProgress_Activated
        _thread_start.Set()

    End Sub
    Private pushed_close_button As Boolean = False
    Private _canceling As Boolean = False
    Private Sub ButtonClose_Click(sender As Object, e As EventArgs)
        pushed_close_button = True          'formclosingでbuttonclickを別途参照してから閉じる為のフラグ
        ' While this is True, hide_temporary waits.
        _canceling = True

        If Not _closed Then
            ' Once cancellation is set, a second click skips the confirmation.
            If Not cancel Then
                ' Answering No leaves cancel unchanged and processing continues.
                If MsgBoxResult.Yes <> MsgBox(My.Resources.mes_0504, MsgBoxStyle.YesNo) Then      '処理を中止しますか?
                    _canceling = False
                    Exit Sub
                End If

                add_log(My.Resources.mes_0505)
            End If

            cancel = True
        Else
            Me.Close()
        End If

        _canceling = False

    End Sub

    Private Sub FormProgress_FormClosing(sender As Object, e As FormClosingEventArgs)
        If _closed = False Then
            ' Any close attempt before _closed is refused. One that did not come from the button,
            ' such as the title bar close box, is turned into a Cancel click so the user still
            ' gets the confirmation.
            e.Cancel = True

            If pushed_close_button Then     'formclosing後に行う処理
                '閉じるボタン押下でクリックからの処理後にフォームCloseをかける分
                pushed_close_button = False
                Return
            End If

            If Not IsNothing(_form_progress) Then
                _form_progress.ButtonCancel.PerformClick()  'close processがある為クリックを実行して閉じる
            End If
        End If

        '閉じるボタン押下末分岐
        pushed_close_button = False
    End Sub
    Private _closed As Boolean = False
    Public Sub allow_close()
        ' Only permits closing. Unlike close_progress_form, it does not close the dialog.
        _closed = True
    End Sub
    Public Sub close_progress_form()
        _closed = True

        If Not IsNothing(_form_progress) AndAlso _form_progress.Visible Then
            ' Runs the displayed instance's own close_progress_form on its thread, which closes it
            ' because _closed is already True here. The loop then waits until the window is gone.
            _form_progress.Invoke(New MethodInvoker(AddressOf _form_progress.close_progress_form))

            Do
            Loop While _form_progress.Visible
            ' Mono's dialog thread is still destroying its windows (and the process-wide caret) here.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then _thread.Join()

            If Not IsNothing(_form_owner) Then
                _form_owner.BringToFront()
            End If
        End If

        If Me.Visible Then
            Me.Close()
        End If

    End Sub
    Public WriteOnly Property title As String
        Set(value As String)
            Me.Text = value

            _form_progress.Invoke(New MethodInvoker(Sub() _form_progress.Text = Me.Text))

        End Set
    End Property
    Private Sub TimerFormActivate_Tick(sender As Object, e As EventArgs) Handles TimerFormActivate.Tick
        '他のアプリからのキーが有効の為、校正中にキーが通ってしまう事がある
        '別フォームが表示（閉じる場合）の際
        '１：フォームをトップにする
        '２：別アプリがトップの場合は当アプリに戻す
        'のループでいずれかのアクティブ化で有効にする
        If IsNothing(Form.ActiveForm) Then
            Return
        End If

        ' Switching TopMost on and off brings the window to the front without leaving it always on
        ' top.
        Me.TopMost = True
        Me.TopMost = False


    End Sub

End Class
