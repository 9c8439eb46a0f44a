''' <summary>
''' Maps the Language and ProcessingType enums to string codes, display labels and back, and holds
''' the lists of values offered and enabled. Strings are parsed in one of two ways:
''' convert_str_to_language ignores case and accepts short forms, while get_language accepts only
''' the exact underscore codes. Both fall back to en_us for anything they do not recognise.
''' get_lang_cd(String) runs the lenient parser and then the code formatter, so any input string
''' yields one of the eleven underscore codes. need_space_like_english splits the languages into ja
''' plus the two Chinese variants versus all the others.
''' </summary>
Module ModuleConstants

  ''' <summary>
  ''' Values run 0 to 10 in declaration order, and LIST_LANGUAGE repeats that order.
  ''' </summary>
  Public Enum Language
    ja = 0
    en_us
    zh_cn
    zh_tw
    ko_kr
    es_es
    fr_fr
    pt_pt
    de_de
    ru_ru
    it_it
  End Enum

  ''' <summary>
  ''' not_specified is 4, and neither it nor translate_only_except_circled_number appears in
  ''' LIST_PROCESSING_TYPE.
  ''' </summary>
  Public Enum ProcessingType
    translate_only = 0
    translate_only_except_circled_number
    translate_and_return
    translate_and_return_and_back
    not_specified
  End Enum

  Public LIST_LANGUAGE As New List(Of Language) From {
    Language.ja,
    Language.en_us,
    Language.zh_cn,
    Language.zh_tw,
    Language.ko_kr,
    Language.es_es,
    Language.fr_fr,
    Language.pt_pt,
    Language.de_de,
    Language.ru_ru,
    Language.it_it}

  ''' <summary>
  ''' Offers three of the five ProcessingType values; ENABLE_PROCESSING_TYPE narrows this to two.
  ''' </summary>
  Public LIST_PROCESSING_TYPE As New List(Of ProcessingType) From {
    ProcessingType.translate_only,
    ProcessingType.translate_and_return,
    ProcessingType.translate_and_return_and_back}

  ''' <summary>
  ''' Returns False only for ja, zh_cn and zh_tw; every other value, ko_kr included, returns True.
  ''' ModuleTranslationReplace uses this to choose between rule lists.
  ''' </summary>
  Public Function need_space_like_english(lang As Language) As Boolean
    Select Case lang
      Case Language.ja, Language.zh_cn, Language.zh_tw
        Return False
    End Select
    Return True
  End Function

  ''' <summary>
  ''' Four of the eleven entries in LIST_LANGUAGE.
  ''' </summary>
  Public ENABLE_LANGUAGE As New List(Of Language) From {
  Language.ja,
  Language.en_us,
  Language.zh_cn,
  Language.ko_kr}

  Public ENABLE_PROCESSING_TYPE As New List(Of ProcessingType) From {
  ProcessingType.translate_only,
  ProcessingType.translate_and_return}

  ''' <summary>
  ''' Each code equals the enum member name. Case Else is reached only by a number outside 0 to 10
  ''' cast to Language, for example CType(11, Language), which gives "?".
  ''' </summary>
  Public Function get_lang_cd(Lang As Language) As String
    Select Case Lang
      Case Language.ja
        Return "ja"
      Case Language.en_us
        Return "en_us"
      Case Language.zh_cn
        Return "zh_cn"
      Case Language.zh_tw
        Return "zh_tw"
      Case Language.ko_kr
        Return "ko_kr"
      Case Language.es_es
        Return "es_es"
      Case Language.fr_fr
        Return "fr_fr"
      Case Language.pt_pt
        Return "pt_pt"
      Case Language.de_de
        Return "de_de"
      Case Language.ru_ru
        Return "ru_ru"
      Case Language.it_it
        Return "it_it"
      Case Else
        Return "?"
    End Select
  End Function

  ''' <summary>
  ''' The prefix differs from get_lang_cd for all but ja and en_us: zh_cn gives "zh-CN …" here but
  ''' "zh_cn" there.
  ''' </summary>
  Public Function get_description(Lang As Language) As String
    Select Case Lang
      Case Language.ja
        Return "ja 日本語"
      Case Language.en_us
        Return "en_us 米国英語"
      Case Language.zh_cn
        Return "zh-CN 簡体字中国語"
      Case Language.zh_tw
        Return "zh-TW 繁体字中国語"
      Case Language.ko_kr
        Return "ko-KR 韓国語"
      Case Language.es_es
        Return "es-ES スペイン語"
      Case Language.fr_fr
        Return "fr-FR フランス語"
      Case Language.pt_pt
        Return "pt-PT ポルトガル語"
      Case Language.de_de
        Return "de-DE ドイツ語"
      Case Language.ru_ru
        Return "ru-RU ロシア語"
      Case Language.it_it
        Return "it-IT イタリア語"
      Case Else
        Return "?"
    End Select
  End Function

  ''' <summary>
  ''' Returns the same prefix as get_description for every value; only the case order differs.
  ''' </summary>
  Public Function get_description_short(Lang As Language) As String
    Select Case Lang
      Case Language.ja
        Return "ja"
      Case Language.en_us
        Return "en_us"
      Case Language.zh_cn
        Return "zh-CN"
      Case Language.zh_tw
        Return "zh-TW"
      Case Language.ko_kr
        Return "ko-KR"
      Case Language.de_de
        Return "de-DE"
      Case Language.es_es
        Return "es-ES"
      Case Language.fr_fr
        Return "fr-FR"
      Case Language.it_it
        Return "it-IT"
      Case Language.pt_pt
        Return "pt-PT"
      Case Language.ru_ru
        Return "ru-RU"
      Case Else
        Return "?"
    End Select
  End Function

  ''' <summary>
  ''' Null, empty or whitespace-only input gives en_us.
  ''' </summary>
  Public Function convert_str_to_language(src As String) As Language

    If String.IsNullOrWhiteSpace(src) Then
      Return Language.en_us
    End If

    ' The input is lowercased but not trimmed, so "ZH-CN" matches while " ja" with a leading space
    ' does not.
    Select Case src.ToLower

      Case "ja"
        Return Language.ja
      Case "en", "en_us"
        Return Language.en_us
      Case "zh-cn", "zh_cn"
        Return Language.zh_cn
      Case "zh-tw", "zh_tw"
        Return Language.zh_tw
      Case "ko-kr", "ko_kr", "ko"
        Return Language.ko_kr
      Case "es", "es_es"
        Return Language.es_es
      Case "fr", "fr_fr"
        Return Language.fr_fr
      Case "pt", "pt_pt"
        Return Language.pt_pt
      Case "de", "de_de"
        Return Language.de_de
      Case "ru", "ru_ru"
        Return Language.ru_ru
      Case "it", "it_it"
        Return Language.it_it
    End Select

    ' Reached by unlisted forms such as "zh" or "ja-JP", which are treated as en_us.
    Return Language.en_us
  End Function

  ''' <summary>
  ''' For example "ZH-TW" becomes zh_tw and then "zh_tw", while "xx" gives "en_us"; this overload
  ''' never returns "?".
  ''' </summary>
  Public Function get_lang_cd(target As String) As String
    Return get_lang_cd(convert_str_to_language(target))
  End Function

  ''' <summary>
  ''' Exact and case-sensitive, and the inverse of get_lang_cd(Language). "zh-cn" and "JA" give
  ''' en_us here, unlike convert_str_to_language. A Nothing argument compares as an empty string and
  ''' also gives en_us.
  ''' </summary>
  Public Function get_language(cd As String) As Language
    Select Case cd
      Case "ja"
        Return Language.ja
      Case "en_us"
        Return Language.en_us
      Case "zh_cn"
        Return Language.zh_cn
      Case "zh_tw"
        Return Language.zh_tw
      Case "ko_kr"
        Return Language.ko_kr
      Case "es_es"
        Return Language.es_es
      Case "fr_fr"
        Return Language.fr_fr
      Case "pt_pt"
        Return Language.pt_pt
      Case "de_de"
        Return Language.de_de
      Case "ru_ru"
        Return Language.ru_ru
      Case "it_it"
        Return Language.it_it
      Case Else
        Return Language.en_us
    End Select
  End Function

  ''' <summary>
  ''' Every value after translate_and_return, not_specified included, gives "ja-en-ja".
  ''' </summary>
  Public Function get_processing_type_desc(prc As ProcessingType) As String
    Select Case prc
      Case ProcessingType.translate_only
        Return "ja"
      Case ProcessingType.translate_only_except_circled_number
        Return "ja_circled_number"
      Case ProcessingType.translate_and_return
        Return "en-ja"
      Case Else
        Return "ja-en-ja"
    End Select
  End Function

End Module
