Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Module ModuleUtils

#Region "判定"

    ''' <summary>
    ''' オブジェクトが空かどうかを返します。
    ''' </summary>
    Public Function is_empty(list As System.Collections.IList) As Boolean
        ' Nothing and a zero count are both empty.
        Return IsNothing(list) OrElse list.Count = 0
    End Function

#End Region

#Region "エラー出力"

    ''' <summary>
    ''' Set once StrConv has failed. From then on, Wide and Narrow return their input unchanged for
    ''' the rest of the process.
    ''' </summary>
    Private _dont_use_strconv As Boolean = False

    ''' <summary>
    ''' サーバのレスポンスの状態によってエラーメッセージを表示する。
    ''' </summary>
    ''' <returns>true の場合サーバーからのエラーが発生してない、false の場合なんらかのエラーが発生している。</returns>
    Friend Function show_error_message_from_server(mes_ok As String, mes_fail As String, response As ServerAccessor.APIResponseBean,
                                                   Optional is_ok As Nullable(Of Boolean) = Nothing,
                                                   Optional list_ignore_err_code As List(Of String) = Nothing,
                                                   Optional form_progress As FormProgress = Nothing) As Boolean
        ' メッセージに null を入れることはできない。問答無用で空文字に置換。
        If (String.IsNullOrWhiteSpace(mes_ok)) Then
            ' An empty text here later means no message box is shown for that outcome.
            mes_ok = ""
        End If
        If (String.IsNullOrWhiteSpace(mes_fail)) Then
            mes_fail = ""
        End If

        Dim message As String = response.error_message
        If (String.IsNullOrWhiteSpace(message)) Then
            message = ""
        End If
        ' A value passed in is_ok overrides the server's code check entirely.
        If (IsNothing(is_ok)) Then
            ' is_ok stays Nothing in this branch, and If treats that as false, so this branch
            ' always ends in the failure path.
            If (Not String.IsNullOrWhiteSpace(response.code) AndAlso
                response.code <> "0" AndAlso
                (is_empty(list_ignore_err_code) OrElse Not list_ignore_err_code.Contains(response.code))) Then
                ' エラーコードのハンドリング。
                ' (無視するエラーコードは対象外)
                message = response.code_message
                ' Fallback order: code_message, then message_processing, then error_message.
                If (String.IsNullOrWhiteSpace(message)) Then
                    message = response.message_processing
                End If
                If (String.IsNullOrWhiteSpace(message)) Then
                    message = response.error_message
                End If

                ' 再翻訳エラーの時は本文にてエラーが割り当てられているので
                ' errorに対応するエラーを使用
                If (response.code = ServerAccessor.APIResponseBean.ERROR_CD_NOT_FROM_SERVER) Then
                    ' Code "100" always uses error_message, whatever the fallbacks found.
                    message = response.error_message
                End If

                ' 上記チェックで該当するエラーコードがなかった場合のはなしです。
                If (String.IsNullOrEmpty(message)) Then
                    message = My.Resources.mes_1001
                End If
            Else
                ' Empty, "0" or ignored codes are judged only by is_error.
                is_ok = Not response.is_error
            End If
        End If
        If (is_ok) Then
            If (Not String.IsNullOrWhiteSpace(mes_ok)) Then
                MsgBox(mes_ok, MsgBoxStyle.Information)
            End If
            Return True
        Else
            If (Not String.IsNullOrWhiteSpace(mes_fail)) Then
                Dim msg As String = mes_fail & vbCrLf & vbCrLf & My.Resources.mes_1002 & vbCrLf & message
                ' When a progress form is given, the message is shown through it instead of a
                ' plain message box.
                If (Not IsNothing(form_progress)) Then
                    form_progress.show_message_on_dialog(msg, MsgBoxStyle.Critical)
                Else
                    MsgBox(msg, MsgBoxStyle.Critical)
                End If
            End If
            Return False
        End If
    End Function


    Friend Sub show_error_message_exception(ex As Exception, Optional msg_caption As String = Nothing)
        Dim mes As String = ""
        If (Not String.IsNullOrWhiteSpace(msg_caption)) Then
            mes &= msg_caption & vbCrLf & vbCrLf
        End If

        mes &= ex.Message & vbCrLf & vbCrLf & ex.StackTrace

        MsgBox(mes, MsgBoxStyle.Critical)
    End Sub

#End Region

#Region "画面表示"

    Public Function is_design_mode() As Boolean
        ' True only when the current AppDomain is named "DefaultDomain".
        Return AppDomain.CurrentDomain.FriendlyName = "DefaultDomain"
    End Function

#Region "入力フォームを開く"

    ''' <summary>
    ''' プロジェクトに含まれる、指定された型のフォームが既に開いている場合は
    ''' 通常モードでトップに表示します。
    ''' </summary>
    ''' <param name="type_form"></param>
    Public Function open_form(type_form As Type) As Form
        ' Matches an open form whose Name equals the type name. Never creates a form. Gives
        ' Nothing when none is open.
        Dim form As Form = System.Windows.Forms.Application.OpenForms(type_form.Name)
        If (Not IsNothing(form)) Then
            form.WindowState = FormWindowState.Normal
            form.Visible = True
            form.Activate()
            Return form
        End If
        Return Nothing
    End Function

#End Region

#Region "モニタ情報"

    '作業中のスクリーンを返す
    Public Function get_target_screen(base_pos As Point) As Screen
        Dim screen_found As Screen = Nothing
        For Each scr In Screen.AllScreens
            ' if the window is on this screen...
            If (scr.Bounds.Contains(base_pos)) Then
                screen_found = scr
                Exit For
            End If
        Next

        ' and return the screen it is on...
        Return If(IsNothing(screen_found), Screen.AllScreens(0), screen_found)
    End Function

#End Region

#Region "メッセージ"

    ''' <summary>
    ''' リソース文字列に変数を挿入して返す。
    ''' </summary>
    ''' <param name="code">リソースコード</param>
    ''' <param name="args">プレースホルダに挿入する値</param>
    Public Function get_message(code As Integer, ParamArray args As Integer()) As String
        Dim list As New List(Of String)()
        For Each i As Integer In args
            Dim val As String = i.ToString()
            ' Pads to four digits: 5 gives "0005", 12 gives "0012". Values above 9999 keep only
            ' their last four digits.
            val = ("0000" & val).Substring(val.Length, 4)
            ' Each integer names another resource message, and that message's text is what gets
            ' inserted.
            list.Add(My.Resources.ResourceManager.GetString("mes_" & val))
        Next
        Return ModuleUtils.get_message(code, list.ToArray())
    End Function

    ''' <summary>
    ''' リソース文字列に変数を挿入して返す。
    ''' </summary>
    ''' <param name="code">リソースコード</param>
    ''' <param name="args">プレースホルダに挿入する値</param>
    Public Function get_message(code As Integer, ParamArray args As String()) As String
        Dim val As String = code.ToString()
        val = ("0000" & val).Substring(val.Length, 4)
        Dim ans As String = My.Resources.ResourceManager.GetString("mes_" & val)
        ' An unknown code gives "", not Nothing.
        If (String.IsNullOrWhiteSpace(ans)) Then
            Return ""
        End If
        For i As Integer = 0 To args.Count() - 1
            ' Literal "{i}" replacement, not String.Format. Other braces are untouched, and extra
            ' args are ignored.
            ans = ans.Replace("{" & i.ToString() & "}", args(i))
        Next
        Return ans
    End Function

#End Region

#Region "strconv"

    '厳密な言語設定がされていない場合 StrConv でエラーが発生するので
    'それを回避する。
    '(対象となる文字に該当する日本語が存在しない場合のみエラーになるので、
    ' 特に該当する変換対象がない場合は StrConv を使わないことでとりあえず対応)
    Public Function StrConv(str As String, conv As VbStrConv) As String
        Try
            ' Only Wide and Narrow are skipped after a failure. Other conversions are always
            ' attempted.
            If (conv = VbStrConv.Wide OrElse
                conv = VbStrConv.Narrow) Then

                If (_dont_use_strconv) Then
                    Return str
                End If
            End If
            Return Strings.StrConv(str, conv)
        Catch ex As Exception
            ' Any exception sets the flag and returns the input unchanged.
            _dont_use_strconv = True
            Return str
        End Try
    End Function

#End Region

#Region "チェックボックスセル"
    ''' <summary>
    ''' Sets a clicked check box cell's value. Mono raises CellClick as the button goes down,
    ''' toggles a clicked check box itself as it comes up and stores that when the edit ends: there
    ''' the value is set at the grid's MouseUp, which follows that toggle, once the edit is ended.
    ''' </summary>
    Public Sub set_clicked_check_value(grid As DataGridView, cell As DataGridViewCell, value As Boolean)
        If Type.GetType("Mono.Runtime") Is Nothing Then
            cell.Value = value
            Return
        End If
        Dim set_value As MouseEventHandler = Nothing
        set_value = Sub()
                        RemoveHandler grid.MouseUp, set_value
                        grid.EndEdit()
                        cell.Value = value
                    End Sub
        AddHandler grid.MouseUp, set_value
    End Sub
#End Region

#End Region

End Module

''' <summary>
''' Process whose Start(target) opens a URL or a document: by shell execution on Windows, and
''' under Mono, whose shell execution reaches no opener, through the desktop's opener xdg-open
''' found on PATH, with the target as one argument.
''' </summary>
Friend Class Process
    Inherits System.Diagnostics.Process

    Public Overloads Shared Function Start(ByVal target As String) As System.Diagnostics.Process
        If Type.GetType("Mono.Runtime") Is Nothing Then Return System.Diagnostics.Process.Start(target)
        ' The code's paths separate folders with "\", which names no folder here.
        If System.IO.File.Exists(target) Then target = target.Replace("\", "/")
        Return System.Diagnostics.Process.Start(New ProcessStartInfo("xdg-open", """" & target.Replace("\", "\\").Replace("""", "\""") & """") With {.UseShellExecute = False})
    End Function
End Class
