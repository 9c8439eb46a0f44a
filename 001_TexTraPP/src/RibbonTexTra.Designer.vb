Imports Microsoft.Office.Tools.Ribbon

Partial Class RibbonTexTra
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Windows.Forms クラス コンポーネント デザイナーのサポートに必要です。
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'この呼び出しは、Windows.Forms フォーム デザイナーで必要です。
        InitializeComponent()

    End Sub

    'コンポーネント オーバーライドは、コンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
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
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RibbonTexTra))
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.ButtonTranslate = Me.Factory.CreateRibbonButton
        Me.Button対訳登録 = Me.Factory.CreateRibbonButton
        Me.Button出力 = Me.Factory.CreateRibbonButton
        Me.Button設定 = Me.Factory.CreateRibbonButton
        Me.Buttonヘルプ = Me.Factory.CreateRibbonButton
        Me.Separator1 = Me.Factory.CreateRibbonSeparator
        Me.DropDownLang1 = Me.Factory.CreateRibbonDropDown
        Me.DropDownLang2 = Me.Factory.CreateRibbonDropDown
        Me.ButtonReplaceLang = Me.Factory.CreateRibbonButton
        Me.Tab1.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Groups.Add(Me.Group1)
        resources.ApplyResources(Me.Tab1, "Tab1")
        Me.Tab1.Name = "Tab1"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.ButtonTranslate)
        Me.Group1.Items.Add(Me.Button対訳登録)
        Me.Group1.Items.Add(Me.Button出力)
        Me.Group1.Items.Add(Me.Button設定)
        Me.Group1.Items.Add(Me.Buttonヘルプ)
        Me.Group1.Items.Add(Me.Separator1)
        Me.Group1.Items.Add(Me.DropDownLang1)
        Me.Group1.Items.Add(Me.DropDownLang2)
        Me.Group1.Items.Add(Me.ButtonReplaceLang)
        resources.ApplyResources(Me.Group1, "Group1")
        Me.Group1.Name = "Group1"
        '
        'ButtonTranslate
        '
        Me.ButtonTranslate.Image = My.Resources.Resources.TexTra_blue
        resources.ApplyResources(Me.ButtonTranslate, "ButtonTranslate")
        Me.ButtonTranslate.Name = "ButtonTranslate"
        Me.ButtonTranslate.ShowImage = True
        '
        'Button対訳登録
        '
        Me.Button対訳登録.Image = My.Resources.Resources.TexTra_orange
        resources.ApplyResources(Me.Button対訳登録, "Button対訳登録")
        Me.Button対訳登録.Name = "Button対訳登録"
        Me.Button対訳登録.ShowImage = True
        '
        'Button出力
        '
        Me.Button出力.Image = My.Resources.Resources.TexTra_pink
        resources.ApplyResources(Me.Button出力, "Button出力")
        Me.Button出力.Name = "Button出力"
        Me.Button出力.ShowImage = True
        '
        'Button設定
        '
        Me.Button設定.Image = My.Resources.Resources.TexTra_purple
        resources.ApplyResources(Me.Button設定, "Button設定")
        Me.Button設定.Name = "Button設定"
        Me.Button設定.ShowImage = True
        '
        'Buttonヘルプ
        '
        Me.Buttonヘルプ.Image = My.Resources.Resources.ヘルプ
        resources.ApplyResources(Me.Buttonヘルプ, "Buttonヘルプ")
        Me.Buttonヘルプ.Name = "Buttonヘルプ"
        Me.Buttonヘルプ.ShowImage = True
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
        'RibbonTexTra
        '
        Me.Name = "RibbonTexTra"
        Me.RibbonType = "Microsoft.PowerPoint.Presentation"
        Me.Tabs.Add(Me.Tab1)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tab1 As RibbonTab
    Friend WithEvents Group1 As RibbonGroup
    Friend WithEvents ButtonTranslate As RibbonButton
    Friend WithEvents Button対訳登録 As RibbonButton
    Friend WithEvents Button出力 As RibbonButton
    Friend WithEvents Button設定 As RibbonButton
    Friend WithEvents Buttonヘルプ As RibbonButton
    Friend WithEvents Separator1 As RibbonSeparator
    Friend WithEvents DropDownLang1 As RibbonDropDown
    Friend WithEvents DropDownLang2 As RibbonDropDown
    Friend WithEvents ButtonReplaceLang As RibbonButton

End Class
