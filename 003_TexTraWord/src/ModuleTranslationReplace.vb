' Shields marked spans of source text from machine translation and post-edits the result. Before
' translation, every span between NO_TRANS_ST and NO_TRANS_ED is replaced in text_org_rep by a
' letter token and recorded as a ReplacedInfo. The caller then sets text_trs, and the after-rules
' put the spans back and apply Japanese punctuation fixes. The same TranslationReplaceInfo must
' pass from the before call to the after call. do_翻訳補正_翻訳前 and 翻訳後 choose rule lists by an exact
' ja test, while replace_org and restore_org use need_space_like_english, so Chinese text takes
' the ja lists only in the second pair.
Imports System.Text.RegularExpressions
Imports System.Text

Module ModuleTranslationReplace

  ''' <summary>
  ''' Each token is this prefix plus four letters made from a zero-padded index, with digit n mapped
  ''' to the letter n after A. For example index 12 gives "0012", then "AABC", then "BBBBBAABC".
  ''' </summary>
  Private const NO_TRANS_REPLACE As String = "BBBBB"
  Public Class TranslationReplaceInfo
    ''' <summary>
    ''' Declared without a type, so these fields and their properties hold Object.
    ''' </summary>
    Private _lang_org
    Private _lang_trs
    Private _text_org
    Private _text_org_rep
    Private _text_trs
    ''' <summary>
    ''' One entry per match, in match order. rule_dont_translate_replace fills it and
    ''' rule_dont_translate_back reads it.
    ''' </summary>
    Public list_replaced_info As New List(Of ReplacedInfo)

    ''' <summary>
    ''' text_trs stays Nothing until the caller sets it. text_org_rep starts as a copy and is the
    ''' text the before-rules rewrite.
    ''' </summary>
    Public Sub New(txt_org As String, lang_org As Language, lang_trs As Language)
      _text_org = txt_org
      _text_org_rep = txt_org
      _lang_org = lang_org
      _lang_trs = lang_trs
    End Sub

    Public Property lang_org
      Get
        Return _lang_org
      End Get
      Set(value)
        _lang_org = value
      End Set
    End Property

    Public Property lang_trs
      Get
        Return _lang_trs
      End Get
      Set(value)
        _lang_trs = value
      End Set
    End Property

    Public Property text_org
      Get
        Return _text_org
      End Get
      Set(value)
        _text_org = value
      End Set
    End Property

    Public Property text_org_rep
      Get
        Return _text_org_rep
      End Get
      Set(value)
        _text_org_rep = value
      End Set
    End Property

    Public Property text_trs
      Get
        Return _text_trs
      End Get
      Set(value)
        _text_trs = value
      End Set
    End Property

    Public Function is_lang_org_like_en()
      Return need_space_like_english(_lang_org)
    End Function

    Public Function is_lang_trs_like_en()
      Return need_space_like_english(_lang_trs)
    End Function

  End Class

  ''' <summary>
  ''' target is the token and replaced is the original span, markers included. If the caller sets
  ''' need_translation, text_trans is restored in place of the span.
  ''' </summary>
  Public Class ReplacedInfo
    Private _target As String
    Private _replaced As String
    Private _need_translation As Boolean = False
    Private _text_trans As String


    Public Sub New(target As String, replaced As String)
      _target = target
      _replaced = replaced
    End Sub

    Public Property target As String
      Get
        Return _target
      End Get
      Set(value As String)
        _target = value
      End Set
    End Property

    Public Property replaced As String
      Get
        Return _replaced
      End Get
      Set(value As String)
        _replaced = value
      End Set
    End Property

    Public Property need_translation As Boolean
      Get
        Return _need_translation
      End Get
      Set(value As Boolean)
        _need_translation = value
      End Set
    End Property

    Public Property text_trans As String
      Get
        Return _text_trans
      End Get
      Set(value As String)
        _text_trans = value
      End Set
    End Property
  End Class

  Private Delegate Sub method_rule(info As TranslationReplaceInfo)

  ''' <summary>
  ''' Each list runs in the order its rules were added.
  ''' </summary>
  Private _rules_before_ja As New List(Of method_rule)
  Private _rules_before_en As New List(Of method_rule)
  Private _rules_after_ja As New List(Of method_rule)
  Private _rules_after_en As New List(Of method_rule)


  ''' <summary>
  ''' Runs once, before the module is first used, so the lists are filled before any call.
  ''' </summary>
  Sub New()
    set_rules()
  End Sub


  Private Sub set_rules()
    _rules_before_ja.Add(AddressOf rule_dont_translate_replace)
    _rules_before_en.Add(AddressOf rule_dont_translate_replace)

    ' Spans are restored before the punctuation rules run, so rule_00002 also converts commas
    ' inside restored spans.
    With _rules_after_ja
      .Add(AddressOf rule_dont_translate_back)
      .Add(AddressOf rule_00001)
      .Add(AddressOf rule_00002)
      .Add(AddressOf rule_00003)
    End With

    With _rules_after_en
      .Add(AddressOf rule_dont_translate_back)
      .Add(AddressOf rule_00003)
    End With
  End Sub

  Public Function do_翻訳補正_翻訳前(text_org As String, lang_org As Language, lang_trs As Language) As TranslationReplaceInfo
    Dim replace_info As New TranslationReplaceInfo(text_org, lang_org, lang_trs)

    ' Only ja selects the ja list, but both before-lists hold the same single rule.
    Dim rules As List(Of method_rule) = If(lang_org = Language.ja, _rules_before_ja, _rules_before_en)
    For Each rule As method_rule In rules
      rule.Invoke(replace_info)
    Next
    Return replace_info
  End Function

  Public Function do_翻訳補正_翻訳後(rep_info As TranslationReplaceInfo) As String
    ' Selects by target language, as restore_org does: the rules work on the translation.
    Dim rules As List(Of method_rule) = If(rep_info.lang_trs = Language.ja, _rules_after_ja, _rules_after_en)
    For Each rule As method_rule In rules
      rule.Invoke(rep_info)
    Next

    Return rep_info.text_trs
  End Function

  Private Sub rule_dont_translate_replace(info As TranslationReplaceInfo)
    ' The lazy .*? closes each span at the nearest end marker, and . does not match a newline, so
    ' a span broken across lines is left alone. Matches are found in text_org and replaced in
    ' text_org_rep.
    Dim r As New Regex(Regex.Escape(NO_TRANS_ST) & ".*?" & Regex.Escape(NO_TRANS_ED))
    Dim ind As Integer = 0
    For Each match As Match In r.Matches(info.text_org)
      ' Only four digits are read, so index 10000 gives "1000", the same token as index 1000.
      Dim ind_str As String = ind.ToString.PadLeft(4, "0")

      Dim sb As New StringBuilder(NO_TRANS_REPLACE)
      For ind_iter As Integer = 0 To 3
        sb.Append(Convert.ToChar(AscW("A") + Integer.Parse(ind_str(ind_iter))))
      Next
      Dim replaced_info As ReplacedInfo = New ReplacedInfo(sb.ToString, match.Value)
      info.list_replaced_info.Add(replaced_info)
      ' Replace changes every copy of the span. When a span text repeats, the first token covers
      ' all copies, and the later tokens are recorded but never appear in the text.
      info.text_org_rep = Replace(info.text_org_rep, match.Value, sb.ToString)
      ind += 1
    Next
  End Sub

  Private Sub rule_dont_translate_back(info As TranslationReplaceInfo)
    ' A stored span always begins and ends with the markers, since it came from the match, so both
    ' anchored patterns remove them.
    Dim re_start As New Regex("^" & Regex.Escape(NO_TRANS_ST))
    Dim re_end As New Regex(Regex.Escape(NO_TRANS_ED) & "$")

    For Each item As ReplacedInfo In info.list_replaced_info
      Dim rpl_str As String = item.replaced
      If item.need_translation Then
        rpl_str = item.text_trans
      Else
        rpl_str = re_start.Replace(rpl_str, "")
        rpl_str = re_end.Replace(rpl_str, "")
      End If
      info.text_trs = Replace(info.text_trs, item.target, rpl_str)
    Next
  End Sub

  Private Sub rule_00003(info As TranslationReplaceInfo)

  End Sub

  Private Sub rule_00002(info As TranslationReplaceInfo)
    ' Converts every ASCII comma, including those in numbers: "1,000" becomes "1、000".
    info.text_trs = Regex.Replace(info.text_trs, ",", "、")
  End Sub

  Private Sub rule_00001(info As TranslationReplaceInfo)
    ' Removes ASCII spaces after an ideographic full stop: "です。 次" becomes "です。次".
    info.text_trs = Regex.Replace(info.text_trs, "。 +", "。")
  End Sub


  Public Function replace_org(txt_org As String, lang_org As Language, lang_trs As Language) As TranslationReplaceInfo
    Dim replace_info As New TranslationReplaceInfo(txt_org, lang_org, lang_trs)

    ' ko_kr and other spaced languages take the en list; ja, zh_cn and zh_tw take the ja list.
    Dim rules As List(Of method_rule) = If(replace_info.is_lang_org_like_en, _rules_before_en, _rules_before_ja)
    For Each rule As method_rule In rules
      rule.Invoke(replace_info)
    Next
    Return replace_info
  End Function

  Public Function restore_org(info As TranslationReplaceInfo) As TranslationReplaceInfo
    ' A zh_cn or zh_tw target gets the ja after-rules, comma conversion included.
    Dim rules As List(Of method_rule) = If(info.is_lang_trs_like_en, _rules_after_en, _rules_after_ja)
    For Each rule As method_rule In rules
      rule.Invoke(info)
    Next
    Return info
  End Function
End Module
