' Adds ribbon handlers that swap the translation language pair with two arrow buttons and open
' other windows. Each arrow click toggles that button's label between "→" and "←" and then calls
' ChangeLangPair. ChangeLangPair acts only on buttons whose label differs from the label it last
' recorded for them. For those, it sets both language dropdowns and runs the dropdown's selection
' handler. The API and others buttons pass their clicks on to existing handlers.
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class RibbonTexTra


    Private Sub contents_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs)
        ' Resets both arrows without calling ChangeLangPair, so the recorded labels in
        ' _arrows_shown keep their old values.
        Me.btn_lang_changeEn_Ja.Label = "→"
        Me.btn_lang_changeJa_Ch.Label = "→"
    End Sub

    Private Sub btn_lang_changeEn_Ja_Click(sender As Object, e As RibbonControlEventArgs) Handles btn_lang_changeEn_Ja.Click
        If Me.btn_lang_changeEn_Ja.Label = "→" Then
            Me.btn_lang_changeEn_Ja.Label = "←"
        Else
            Me.btn_lang_changeEn_Ja.Label = "→"
        End If
        ChangeLangPair()
    End Sub

    Private Sub btn_lang_changeJa_Ch_Click(sender As Object, e As RibbonControlEventArgs) Handles btn_lang_changeJa_Ch.Click
        If Me.btn_lang_changeJa_Ch.Label = "→" Then
            Me.btn_lang_changeJa_Ch.Label = "←"
        Else
            Me.btn_lang_changeJa_Ch.Label = "→"
        End If
        ChangeLangPair()
    End Sub

    Private Sub btnAPIwindow_Click(sender As Object, e As RibbonControlEventArgs) Handles btnAPIwindow.Click
        ButtonAPI_Click(sender, e)
    End Sub

    Private Sub btnTerm_Click(sender As Object, e As RibbonControlEventArgs) Handles btnTerm.Click
        Dim form1 As New FormProperty()
        ' Opens the property form with TabPage用語集 as the starting tab.
        form1.init_tab_panel = form1.TabPage用語集
        form1.Show()
    End Sub

    Private Sub btnOthers_Click(sender As Object, e As RibbonControlEventArgs) Handles btnOthers.Click
        Buttonその他_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Holds the label each arrow button had when its pair was last applied; a button with no entry
    ''' counts as "→".
    ''' </summary>
    Private ReadOnly _arrows_shown As New Dictionary(Of RibbonButton, String)

    ''' <summary>矢印のボタン（クリックされた側）が示す向きの言語の組をドロップダウンで選び、保存する。</summary>
    Private Sub ChangeLangPair()
        For Each btn In {btn_lang_changeEn_Ja, btn_lang_changeJa_Ch}
            Dim shown As String = If(_arrows_shown.ContainsKey(btn), _arrows_shown(btn), "→")
            ' A button whose label has not changed since its last recorded state is skipped, so
            ' only the clicked button's pair is applied.
            If shown = btn.Label Then Continue For
            _arrows_shown(btn) = btn.Label
            ' Example: btn_lang_changeEn_Ja labelled "←" takes {en, ja}, which is reversed to {ja,
            ' en}, so dropdown 1 gets ja and dropdown 2 gets en.
            Dim pair = If(btn Is btn_lang_changeEn_Ja, {Language.en, Language.ja}, {Language.ja, Language.cn})
            If btn.Label = "←" Then Array.Reverse(pair)
            ' First throws if no dropdown item has a Tag matching the language.
            DropDownLang1.SelectedItem = DropDownLang1.Items.First(Function(i) i.Tag = pair(0))
            DropDownLang2.SelectedItem = DropDownLang2.Items.First(Function(i) i.Tag = pair(1))
            ' The selection handler is called directly with the button as sender and no event
            ' args, so it runs as it would after a manual selection.
            DropDownLang1_SelectionChanged(btn, Nothing)
        Next
    End Sub
End Class
