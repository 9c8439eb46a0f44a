Partial Class RibbonTexTra
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Windows フォーム デザイナーでコンポーネントを管理するために必要です。
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

    End Sub

    'コンポーネントがコンポーネント一覧をクリーンアップするために、dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RibbonTexTra))
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.GroupTrans = Me.Factory.CreateRibbonGroup
        Me.Button翻訳 = Me.Factory.CreateRibbonButton
        Me.Button翻訳_結合 = Me.Factory.CreateRibbonButton
        Me.Buttonシート翻訳 = Me.Factory.CreateRibbonButton
        Me.Separator1 = Me.Factory.CreateRibbonSeparator
        Me.DropDownLang1 = Me.Factory.CreateRibbonDropDown
        Me.DropDownLang2 = Me.Factory.CreateRibbonDropDown
        Me.ButtonReplaceLang = Me.Factory.CreateRibbonButton
        Me.Separator2 = Me.Factory.CreateRibbonSeparator
        Me.ComboBox訳文列 = Me.Factory.CreateRibbonComboBox
        Me.CheckBox右隣 = Me.Factory.CreateRibbonCheckBox
        Me.CheckBox訳文置換 = Me.Factory.CreateRibbonCheckBox
        Me.GroupProperty = Me.Factory.CreateRibbonGroup
        Me.ButtonAPI = Me.Factory.CreateRibbonButton
        Me.Buttonアプリケーション設定 = Me.Factory.CreateRibbonButton
        Me.ButtonHelp = Me.Factory.CreateRibbonButton
        Me.Buttonその他 = Me.Factory.CreateRibbonButton
        Me.btn_lang_changeEn_Ja = Me.Factory.CreateRibbonButton
        Me.btn_lang_changeJa_Ch = Me.Factory.CreateRibbonButton
        Me.btnAPIwindow = Me.Factory.CreateRibbonButton
        Me.btnTerm = Me.Factory.CreateRibbonButton
        Me.btnOthers = Me.Factory.CreateRibbonButton
        Me.Tab1.SuspendLayout()
        Me.GroupTrans.SuspendLayout()
        Me.GroupProperty.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Groups.Add(Me.GroupTrans)
        Me.Tab1.Groups.Add(Me.GroupProperty)
        resources.ApplyResources(Me.Tab1, "Tab1")
        Me.Tab1.Name = "Tab1"
        '
        'GroupTrans
        '
        Me.GroupTrans.Items.Add(Me.Button翻訳)
        Me.GroupTrans.Items.Add(Me.Button翻訳_結合)
        Me.GroupTrans.Items.Add(Me.Buttonシート翻訳)
        Me.GroupTrans.Items.Add(Me.Separator1)
        Me.GroupTrans.Items.Add(Me.DropDownLang1)
        Me.GroupTrans.Items.Add(Me.DropDownLang2)
        Me.GroupTrans.Items.Add(Me.ButtonReplaceLang)
        Me.GroupTrans.Items.Add(Me.btn_lang_changeEn_Ja)
        Me.GroupTrans.Items.Add(Me.btn_lang_changeJa_Ch)
        Me.GroupTrans.Items.Add(Me.Separator2)
        Me.GroupTrans.Items.Add(Me.ComboBox訳文列)
        Me.GroupTrans.Items.Add(Me.CheckBox右隣)
        Me.GroupTrans.Items.Add(Me.CheckBox訳文置換)
        resources.ApplyResources(Me.GroupTrans, "GroupTrans")
        Me.GroupTrans.Name = "GroupTrans"
        '
        'Button翻訳
        '
        Me.Button翻訳.Image = My.Resources.Resources.TexTra_cyan
        resources.ApplyResources(Me.Button翻訳, "Button翻訳")
        Me.Button翻訳.Name = "Button翻訳"
        Me.Button翻訳.ShowImage = True
        '
        'Button翻訳_結合
        '
        Me.Button翻訳_結合.Image = My.Resources.Resources.TexTra_cyan
        resources.ApplyResources(Me.Button翻訳_結合, "Button翻訳_結合")
        Me.Button翻訳_結合.Name = "Button翻訳_結合"
        Me.Button翻訳_結合.ShowImage = True
        '
        'Buttonシート翻訳
        '
        Me.Buttonシート翻訳.Image = My.Resources.Resources.TexTra_cyan
        resources.ApplyResources(Me.Buttonシート翻訳, "Buttonシート翻訳")
        Me.Buttonシート翻訳.Name = "Buttonシート翻訳"
        Me.Buttonシート翻訳.ShowImage = True
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        '
        'DropDownLang1
        '
        resources.ApplyResources(Me.DropDownLang1, "DropDownLang1")
        Me.DropDownLang1.Name = "DropDownLang1"
        '
        'DropDownLang2
        '
        resources.ApplyResources(Me.DropDownLang2, "DropDownLang2")
        Me.DropDownLang2.Name = "DropDownLang2"
        '
        'ButtonReplaceLang
        '
        resources.ApplyResources(Me.ButtonReplaceLang, "ButtonReplaceLang")
        Me.ButtonReplaceLang.Name = "ButtonReplaceLang"
        '
        'Separator2
        '
        Me.Separator2.Name = "Separator2"
        '
        'ComboBox訳文列
        '
        resources.ApplyResources(Me.ComboBox訳文列, "ComboBox訳文列")
        Me.ComboBox訳文列.Name = "ComboBox訳文列"
        '
        'CheckBox右隣
        '
        Me.CheckBox右隣.Checked = True
        resources.ApplyResources(Me.CheckBox右隣, "CheckBox右隣")
        Me.CheckBox右隣.Name = "CheckBox右隣"
        '
        'CheckBox訳文置換
        '
        resources.ApplyResources(Me.CheckBox訳文置換, "CheckBox訳文置換")
        Me.CheckBox訳文置換.Name = "CheckBox訳文置換"
        '
        'GroupProperty
        '
        Me.GroupProperty.Items.Add(Me.ButtonAPI)
        Me.GroupProperty.Items.Add(Me.Buttonアプリケーション設定)
        Me.GroupProperty.Items.Add(Me.ButtonHelp)
        Me.GroupProperty.Items.Add(Me.Buttonその他)
        Me.GroupProperty.Items.Add(Me.btnAPIwindow)
        Me.GroupProperty.Items.Add(Me.btnTerm)
        Me.GroupProperty.Items.Add(Me.btnOthers)
        resources.ApplyResources(Me.GroupProperty, "GroupProperty")
        Me.GroupProperty.Name = "GroupProperty"
        '
        'ButtonAPI
        '
        Me.ButtonAPI.Image = My.Resources.Resources.TexTra_orange
        resources.ApplyResources(Me.ButtonAPI, "ButtonAPI")
        Me.ButtonAPI.Name = "ButtonAPI"
        Me.ButtonAPI.ShowImage = True
        '
        'Buttonアプリケーション設定
        '
        Me.Buttonアプリケーション設定.Image = My.Resources.Resources.TexTra_blue
        resources.ApplyResources(Me.Buttonアプリケーション設定, "Buttonアプリケーション設定")
        Me.Buttonアプリケーション設定.Name = "Buttonアプリケーション設定"
        Me.Buttonアプリケーション設定.ShowImage = True
        '
        'ButtonHelp
        '
        Me.ButtonHelp.Image = My.Resources.Resources.ヘルプ
        resources.ApplyResources(Me.ButtonHelp, "ButtonHelp")
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.ShowImage = True
        '
        'Buttonその他
        '
        Me.Buttonその他.Image = My.Resources.Resources.TexTra_pink
        resources.ApplyResources(Me.Buttonその他, "Buttonその他")
        Me.Buttonその他.Name = "Buttonその他"
        Me.Buttonその他.ShowImage = True
        '
        'btn_lang_changeEn_Ja
        '
        resources.ApplyResources(Me.btn_lang_changeEn_Ja, "btn_lang_changeEn_Ja")
        Me.btn_lang_changeEn_Ja.Name = "btn_lang_changeEn_Ja"
        '
        'btn_lang_changeJa_Ch
        '
        resources.ApplyResources(Me.btn_lang_changeJa_Ch, "btn_lang_changeJa_Ch")
        Me.btn_lang_changeJa_Ch.Name = "btn_lang_changeJa_Ch"
        '
        'btnAPIwindow
        '
        resources.ApplyResources(Me.btnAPIwindow, "btnAPIwindow")
        Me.btnAPIwindow.Name = "btnAPIwindow"
        '
        'btnTerm
        '
        resources.ApplyResources(Me.btnTerm, "btnTerm")
        Me.btnTerm.Name = "btnTerm"
        '
        'btnOthers
        '
        resources.ApplyResources(Me.btnOthers, "btnOthers")
        Me.btnOthers.Name = "btnOthers"
        '
        'RibbonTexTra
        '
        Me.Name = "RibbonTexTra"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.Tab1)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.GroupTrans.ResumeLayout(False)
        Me.GroupTrans.PerformLayout()
        Me.GroupProperty.ResumeLayout(False)
        Me.GroupProperty.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents GroupProperty As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonAPI As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Buttonアプリケーション設定 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents GroupTrans As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonHelp As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents DropDownLang1 As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents DropDownLang2 As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents CheckBox訳文置換 As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents Separator2 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents ComboBox訳文列 As Microsoft.Office.Tools.Ribbon.RibbonComboBox
    Friend WithEvents ButtonReplaceLang As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Buttonその他 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button翻訳 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Separator1 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents CheckBox右隣 As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents Buttonシート翻訳 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button翻訳_結合 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btn_lang_changeEn_Ja As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btn_lang_changeJa_Ch As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnAPIwindow As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnTerm As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnOthers As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
