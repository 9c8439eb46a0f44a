<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form検索_対訳辞書
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form検索_対訳辞書))
        Dim DataGridViewCellStyle49 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle50 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.ButtonSearch = New System.Windows.Forms.Button()
        Me.GridViewSearchResult = New System.Windows.Forms.DataGridView()
        Me.番号 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.文書名 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PanelSearch = New System.Windows.Forms.Panel()
        Me.ButtonSwapLang = New System.Windows.Forms.Button()
        Me.ComboBoxLangTrans = New TexTraWord.ComboBoxLanguage(Me.components)
        Me.ComboBoxLangOrg = New TexTraWord.ComboBoxLanguage(Me.components)
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LabelSearchResult = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonSelect = New System.Windows.Forms.Button()
        CType(Me.GridViewSearchResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonClose
        '
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Name = "ButtonClose"
        Me.ToolTip.SetToolTip(Me.ButtonClose, resources.GetString("ButtonClose.ToolTip"))
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'ButtonSearch
        '
        resources.ApplyResources(Me.ButtonSearch, "ButtonSearch")
        Me.ButtonSearch.Name = "ButtonSearch"
        Me.ToolTip.SetToolTip(Me.ButtonSearch, resources.GetString("ButtonSearch.ToolTip"))
        Me.ButtonSearch.UseVisualStyleBackColor = True
        '
        'GridViewSearchResult
        '
        resources.ApplyResources(Me.GridViewSearchResult, "GridViewSearchResult")
        Me.GridViewSearchResult.AllowUserToAddRows = False
        Me.GridViewSearchResult.AllowUserToDeleteRows = False
        Me.GridViewSearchResult.AllowUserToOrderColumns = True
        Me.GridViewSearchResult.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        DataGridViewCellStyle49.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle49.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle49.Font = New System.Drawing.Font("メイリオ", 9.0!)
        DataGridViewCellStyle49.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle49.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle49.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle49.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GridViewSearchResult.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle49
        Me.GridViewSearchResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridViewSearchResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.番号, Me.文書名})
        Me.GridViewSearchResult.MultiSelect = False
        Me.GridViewSearchResult.Name = "GridViewSearchResult"
        Me.GridViewSearchResult.RowHeadersVisible = False
        Me.GridViewSearchResult.RowTemplate.Height = 21
        Me.GridViewSearchResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ToolTip.SetToolTip(Me.GridViewSearchResult, resources.GetString("GridViewSearchResult.ToolTip"))
        '
        '番号
        '
        Me.番号.DataPropertyName = "row_num"
        DataGridViewCellStyle50.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.番号.DefaultCellStyle = DataGridViewCellStyle50
        resources.ApplyResources(Me.番号, "番号")
        Me.番号.Name = "番号"
        '
        '文書名
        '
        Me.文書名.DataPropertyName = "name"
        resources.ApplyResources(Me.文書名, "文書名")
        Me.文書名.Name = "文書名"
        '
        'PanelSearch
        '
        resources.ApplyResources(Me.PanelSearch, "PanelSearch")
        Me.PanelSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PanelSearch.Controls.Add(Me.ButtonSwapLang)
        Me.PanelSearch.Controls.Add(Me.ComboBoxLangTrans)
        Me.PanelSearch.Controls.Add(Me.ComboBoxLangOrg)
        Me.PanelSearch.Controls.Add(Me.ButtonSearch)
        Me.PanelSearch.Controls.Add(Me.ButtonClose)
        Me.PanelSearch.Controls.Add(Me.Label13)
        Me.PanelSearch.Controls.Add(Me.Label12)
        Me.PanelSearch.Name = "PanelSearch"
        Me.ToolTip.SetToolTip(Me.PanelSearch, resources.GetString("PanelSearch.ToolTip"))
        '
        'ButtonSwapLang
        '
        resources.ApplyResources(Me.ButtonSwapLang, "ButtonSwapLang")
        Me.ButtonSwapLang.Name = "ButtonSwapLang"
        Me.ToolTip.SetToolTip(Me.ButtonSwapLang, resources.GetString("ButtonSwapLang.ToolTip"))
        Me.ButtonSwapLang.UseVisualStyleBackColor = True
        '
        'ComboBoxLangTrans
        '
        resources.ApplyResources(Me.ComboBoxLangTrans, "ComboBoxLangTrans")
        Me.ComboBoxLangTrans.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLangTrans.FormattingEnabled = True
        Me.ComboBoxLangTrans.InitialSelectedLanguage = TexTraWord.ModuleConstants.Language.none
        Me.ComboBoxLangTrans.InsertBlank = False
        Me.ComboBoxLangTrans.Name = "ComboBoxLangTrans"
        Me.ComboBoxLangTrans.SelectedLanguage = TexTraWord.ModuleConstants.Language.none
        Me.ToolTip.SetToolTip(Me.ComboBoxLangTrans, resources.GetString("ComboBoxLangTrans.ToolTip"))
        '
        'ComboBoxLangOrg
        '
        resources.ApplyResources(Me.ComboBoxLangOrg, "ComboBoxLangOrg")
        Me.ComboBoxLangOrg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLangOrg.FormattingEnabled = True
        Me.ComboBoxLangOrg.InitialSelectedLanguage = TexTraWord.ModuleConstants.Language.none
        Me.ComboBoxLangOrg.InsertBlank = False
        Me.ComboBoxLangOrg.Name = "ComboBoxLangOrg"
        Me.ComboBoxLangOrg.SelectedLanguage = TexTraWord.ModuleConstants.Language.none
        Me.ToolTip.SetToolTip(Me.ComboBoxLangOrg, resources.GetString("ComboBoxLangOrg.ToolTip"))
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        Me.ToolTip.SetToolTip(Me.Label13, resources.GetString("Label13.ToolTip"))
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        Me.ToolTip.SetToolTip(Me.Label12, resources.GetString("Label12.ToolTip"))
        '
        'LabelSearchResult
        '
        resources.ApplyResources(Me.LabelSearchResult, "LabelSearchResult")
        Me.LabelSearchResult.Name = "LabelSearchResult"
        Me.ToolTip.SetToolTip(Me.LabelSearchResult, resources.GetString("LabelSearchResult.ToolTip"))
        '
        'ButtonSelect
        '
        resources.ApplyResources(Me.ButtonSelect, "ButtonSelect")
        Me.ButtonSelect.Name = "ButtonSelect"
        Me.ToolTip.SetToolTip(Me.ButtonSelect, resources.GetString("ButtonSelect.ToolTip"))
        Me.ButtonSelect.UseVisualStyleBackColor = True
        '
        'Form検索_対訳辞書
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonClose
        Me.Controls.Add(Me.ButtonSelect)
        Me.Controls.Add(Me.PanelSearch)
        Me.Controls.Add(Me.LabelSearchResult)
        Me.Controls.Add(Me.GridViewSearchResult)
        Me.KeyPreview = True
        Me.Name = "Form検索_対訳辞書"
        Me.ShowInTaskbar = False
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.GridViewSearchResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelSearch.ResumeLayout(False)
        Me.PanelSearch.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonClose As Button
    Friend WithEvents ButtonSearch As Button
    Friend WithEvents GridViewSearchResult As DataGridView
    Friend WithEvents PanelSearch As Panel
    Friend WithEvents LabelSearchResult As Label
    Friend WithEvents ComboBoxLangTrans As ComboBoxLanguage
    Friend WithEvents ComboBoxLangOrg As ComboBoxLanguage
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents ButtonSwapLang As Button
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents 訳文書名 As DataGridViewTextBoxColumn
    Friend WithEvents 文書集名 As DataGridViewTextBoxColumn
    Friend WithEvents 元言語 As DataGridViewTextBoxColumn
    Friend WithEvents 訳言語 As DataGridViewTextBoxColumn
    Friend WithEvents タグ As DataGridViewTextBoxColumn
    Friend WithEvents ButtonSelect As Button
    Friend WithEvents 番号 As DataGridViewTextBoxColumn
    Friend WithEvents 文書名 As DataGridViewTextBoxColumn
End Class
