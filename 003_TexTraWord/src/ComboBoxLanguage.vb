' A drop-down list of every Language value except none, each shown as a ComboItem with its name
' from get_言語名. Two instances can be paired through set_combo_pair. When one is changed to the
' language its partner already shows, the partner is moved away from it, to ja if the shared value
' is en and to en otherwise. SelectedLanguage converts between the enum and the matching list item
' and returns none when nothing is selected.
Imports System.ComponentModel

Class ComboBoxLanguage
    Inherits ComboBox
    'デザイナーに表示

    Private components As System.ComponentModel.IContainer  'デザイナーが使用
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As IContainer)
        ' MyClass.New runs this class's parameterless constructor, so the list is filled and
        ' styled even when the designer creates the control through a container.
        MyClass.New()

        If Not container Is Nothing Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
    End Sub


    Public Property ForOrg As Boolean
    Public Property InsertBlank As Boolean
    Public Property InitialSelectedLanguage As Language = Language.none

    ''' <summary>カレントインスタンスの表示言語が相手方言語なら相手方に表示言語を任せる</summary>
    Dim _combobox_lang_pair As ComboBoxLanguage = Nothing
    Dim first_shown As Boolean = True
    Public Sub New()
        InitializeComponent() 'デザイナーが使用

        Me.DropDownStyle = ComboBoxStyle.DropDownList       'デザインモードで保存するとリストの更新で正しく選択されなくなるためコードセット

        '非デザイン時にフォントがソースコードから反映されないための設定
        Me.Font = New Font("メイリオ", 9)

        set_items()
    End Sub
    Private Sub set_items()

        ' At design time the list is neither cleared nor filled.
        If is_design_mode() Then
            Return
        End If

        Me.Items.Clear()
        ' Items follow the order Enum.GetValues returns, which is sorted by the underlying values.
        For Each lang_val In [Enum].GetValues(GetType(Language))
            If lang_val = Language.none Then
                Continue For
            End If
            ' Each item stores the enum value as its id, and its text comes from get_言語名 with the
            ' integer value.
            Me.Items.Add(New ComboItem(lang_val, get_言語名(CInt(lang_val))))
        Next

    End Sub

    ''' <summary>
    ''' The link is made in both directions. Pairing A with C later leaves B still pointing at A.
    ''' </summary>
    Public Sub set_combo_pair(combo_pair As ComboBoxLanguage)
        _combobox_lang_pair = combo_pair
        combo_pair._combobox_lang_pair = Me
    End Sub
    Private Sub ComboBoxLanguage_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        If is_design_mode() Then
            Return
        End If


    End Sub


    ''' <summary>コンボボックスに指定された言語が表示されるか</summary>
    ''' <param name="lang"></param>
    Public Function contain_language(lang As Language) As Boolean
        ' The loop casts every item to ComboItem, which holds for lists built by set_items.
        For Each item As ComboItem In Items
            If item.id = lang Then
                Return True
            End If
        Next

        Return False
    End Function
    <Browsable(False)>
    Public Property SelectedLanguage As Language
        Set(ByVal value As Language)
            ' A value with no matching item, including none, leaves the current selection
            ' unchanged.
            For Each combo_item As ComboItem In Items
                If combo_item.id = value Then
                    Me.SelectedItem = combo_item
                    Return
                End If
            Next

        End Set
        Get
            If IsNothing(SelectedItem) Then
                Return Language.none
            Else
                Return SelectedItem.id
            End If
        End Get
    End Property

    Private Sub ComboBoxLanguage_SelectedValueChanged(sender As Object, e As EventArgs) Handles Me.SelectedValueChanged
        Dim c As ComboBoxLanguage = _combobox_lang_pair
        If IsNothing(c) Then
            Return
        End If

        Dim my_lang As Language = SelectedLanguage
        Dim pair_lang As Language = c.SelectedLanguage
        ' For example, if this box is set to en while the partner shows en, the partner becomes
        ' ja. If both show ja, the partner becomes en. If neither has a selection, both read as
        ' none and the partner is set to en. The partner's own change event then sees different
        ' languages, so the swapping stops after one step.
        If my_lang = pair_lang Then
            c.SelectedLanguage = If(my_lang = Language.en, Language.ja, Language.en)
        End If
    End Sub


End Class
