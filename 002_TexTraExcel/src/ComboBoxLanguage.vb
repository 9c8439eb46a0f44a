' A drop-down-list combo box of languages whose items are filled by set_lang_list_for_combo from
' ForOrg, InitialSelectedLanguage and InsertBlank. Filling happens only once, on the first
' visibility change, so these properties must be set before the control is first shown or
' set_items must be called again. The items are ComboItem objects, and SelectedLanguage and
' contain_language match them by id against a Language value.
Imports System.ComponentModel

Public Class ComboBoxLanguage
    Inherits System.Windows.Forms.ComboBox

    Public Property ForOrg As Boolean
    Public Property InsertBlank As Boolean
    Public Property InitialSelectedLanguage As Language = Language.none

    ''' <summary>
    ''' 前回言語リスト更新したときのシステム時間
    ''' </summary>
    ''' <remarks></remarks>
    Private _last_update_langlist As System.DateTime

    Public Sub New()
        MyBase.New()

        ' この呼び出しは、コンポーネント デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        Font = New Font("メイリオ", 9)

        ' The list starts empty. Until set_items runs, SelectedLanguage reads Language.none and
        ' contain_language returns False.
        Items.Clear()

    End Sub

    Public Sub set_items()
        set_lang_list_for_combo(Me, ForOrg, InitialSelectedLanguage, InsertBlank, Nothing)
        ' アイテムセット時刻記録
        _last_update_langlist = Now()
    End Sub

    Private first_shown As Boolean = True
    Private Sub ComboBoxLanguage_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' In an app domain named DefaultDomain the list is never filled, and first_shown stays
        ' True there.
        If AppDomain.CurrentDomain.FriendlyName = "DefaultDomain" Then
            Return
        End If

        ' The flag makes later hide and show cycles keep the existing items and selection instead
        ' of rebuilding the list.
        If first_shown Then
            set_items()
            first_shown = False
        End If
    End Sub

    ''' <summary>
    ''' コンボボックス上で指定の言語が選択可能かを返す。
    ''' </summary>
    ''' <param name="lang"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function contain_language(lang As Language) As Boolean
        ' Each item is cast to ComboItem, so the list must contain only ComboItem objects.
        For Each item As ComboItem In Items
            If item.id = lang Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' 選択言語を取得・設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)>
    Public Property SelectedLanguage As Language
        Get
            If IsNothing(SelectedItem) Then
                Return Language.none
            Else
                Return SelectedItem.id
            End If
        End Get
        Set(value As Language)
            ' A value that is not in the list leaves the current selection unchanged. If ids
            ' repeat, the first match wins.
            For Each i As ComboItem In Items
                If i.id = value Then
                    SelectedItem = i
                    Exit For
                End If
            Next
        End Set
    End Property

End Class
