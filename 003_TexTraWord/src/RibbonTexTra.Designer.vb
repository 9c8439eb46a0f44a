<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RibbonTexTra
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso (Not components Is Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RibbonTexTra))
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.ButtonTranslate = Me.Factory.CreateRibbonButton
        Me.Button辞書引き = Me.Factory.CreateRibbonButton
        Me.Button編集 = Me.Factory.CreateRibbonButton
        Me.ButtonInputVoice = Me.Factory.CreateRibbonButton
        Me.Button対訳登録 = Me.Factory.CreateRibbonButton
        Me.Button出力 = Me.Factory.CreateRibbonButton
        Me.Buttonその他 = Me.Factory.CreateRibbonButton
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
        Me.Group1.Items.Add(Me.Button辞書引き)
        Me.Group1.Items.Add(Me.Button編集)
        Me.Group1.Items.Add(Me.ButtonInputVoice)
        Me.Group1.Items.Add(Me.Button対訳登録)
        Me.Group1.Items.Add(Me.Button出力)
        Me.Group1.Items.Add(Me.Buttonその他)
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
        Me.ButtonTranslate.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonTranslate.Image = My.Resources.TexTra_blue
        resources.ApplyResources(Me.ButtonTranslate, "ButtonTranslate")
        Me.ButtonTranslate.Name = "ButtonTranslate"
        Me.ButtonTranslate.ShowImage = True
        '
        'Button辞書引き
        '
        Me.Button辞書引き.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button辞書引き.Image = My.Resources.TexTra_green
        resources.ApplyResources(Me.Button辞書引き, "Button辞書引き")
        Me.Button辞書引き.Name = "Button辞書引き"
        Me.Button辞書引き.ShowImage = True
        '
        'Button編集
        '
        Me.Button編集.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button編集.Image = My.Resources.TexTra_cyan
        resources.ApplyResources(Me.Button編集, "Button編集")
        Me.Button編集.Name = "Button編集"
        Me.Button編集.ShowImage = True
        '
        'ButtonInputVoice
        '
        Me.ButtonInputVoice.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonInputVoice.Image = My.Resources.TexTra_cyan
        resources.ApplyResources(Me.ButtonInputVoice, "ButtonInputVoice")
        Me.ButtonInputVoice.Name = "ButtonInputVoice"
        Me.ButtonInputVoice.ShowImage = True
        '
        'Button対訳登録
        '
        Me.Button対訳登録.Image = My.Resources.TexTra_orange
        resources.ApplyResources(Me.Button対訳登録, "Button対訳登録")
        Me.Button対訳登録.Name = "Button対訳登録"
        Me.Button対訳登録.ShowImage = True
        '
        'Button出力
        '
        Me.Button出力.Image = My.Resources.TexTra_pink
        resources.ApplyResources(Me.Button出力, "Button出力")
        Me.Button出力.Name = "Button出力"
        Me.Button出力.ShowImage = True
        '
        'Buttonその他
        '
        Me.Buttonその他.Image = My.Resources.TexTra_yellow
        resources.ApplyResources(Me.Buttonその他, "Buttonその他")
        Me.Buttonその他.Name = "Buttonその他"
        Me.Buttonその他.ShowImage = True
        '
        'Button設定
        '
        Me.Button設定.Image = My.Resources.TexTra_purple
        resources.ApplyResources(Me.Button設定, "Button設定")
        Me.Button設定.Name = "Button設定"
        Me.Button設定.ShowImage = True
        '
        'Buttonヘルプ
        '
        Me.Buttonヘルプ.Image = My.Resources.ヘルプ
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
        Me.RibbonType = "Microsoft.Word.Document"
        Me.Tabs.Add(Me.Tab1)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonInputVoice As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonTranslate As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button辞書引き As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button対訳登録 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button出力 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button設定 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Buttonヘルプ As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents DropDownLang1 As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents DropDownLang2 As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents Separator1 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents ButtonReplaceLang As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Buttonその他 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button編集 As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
