<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormProperty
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormProperty))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.PanelButton = New System.Windows.Forms.Panel()
        Me.ButtonHelp = New TexTraExcel.ButtonHelp()
        Me.SaveFileDialogBackup = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialogBackup = New System.Windows.Forms.OpenFileDialog()
        Me.TabPageバックアップ = New System.Windows.Forms.TabPage()
        Me.Label翻訳長 = New System.Windows.Forms.Label()
        Me.checkBox繁簡 = New System.Windows.Forms.CheckBox()
        Me.Numeric翻訳制限長 = New System.Windows.Forms.NumericUpDown()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.ButtonReCover = New System.Windows.Forms.Button()
        Me.ButtonBackUp = New System.Windows.Forms.Button()
        Me.TabPage翻訳メモリ検索 = New System.Windows.Forms.TabPage()
        Me.DataGridView翻訳メモリ = New System.Windows.Forms.DataGridView()
        Me.チェック_翻訳メモリ = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage用語集 = New System.Windows.Forms.TabPage()
        Me.DataGridView用語集 = New System.Windows.Forms.DataGridView()
        Me.チェック_用語集 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.辞書名 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabPage言語 = New System.Windows.Forms.TabPage()
        Me.ButtonSwapLangLang = New System.Windows.Forms.Button()
        Me.ComboBoxLangTrans = New TexTraExcel.ComboBoxLanguage(Me.components)
        Me.ComboBoxLangOrg = New TexTraExcel.ComboBoxLanguage(Me.components)
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TabControlProperty = New System.Windows.Forms.TabControl()
        Me.TabPage機械翻訳 = New System.Windows.Forms.TabPage()
        Me.ButtonInitAutoTrans = New System.Windows.Forms.Button()
        Me.ButtonDeleteAutoTrans = New System.Windows.Forms.Button()
        Me.DataGridView機械翻訳 = New System.Windows.Forms.DataGridView()
        Me.使用 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.名前 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.原言語 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.訳言語 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.URL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelButton.SuspendLayout()
        Me.TabPageバックアップ.SuspendLayout()
        CType(Me.Numeric翻訳制限長, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage翻訳メモリ検索.SuspendLayout()
        CType(Me.DataGridView翻訳メモリ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage用語集.SuspendLayout()
        CType(Me.DataGridView用語集, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage言語.SuspendLayout()
        Me.TabControlProperty.SuspendLayout()
        Me.TabPage機械翻訳.SuspendLayout()
        CType(Me.DataGridView機械翻訳, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonSave
        '
        resources.ApplyResources(Me.ButtonSave, "ButtonSave")
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'PanelButton
        '
        Me.PanelButton.Controls.Add(Me.ButtonHelp)
        Me.PanelButton.Controls.Add(Me.ButtonClose)
        Me.PanelButton.Controls.Add(Me.ButtonSave)
        resources.ApplyResources(Me.PanelButton, "PanelButton")
        Me.PanelButton.Name = "PanelButton"
        '
        'ButtonHelp
        '
        resources.ApplyResources(Me.ButtonHelp, "ButtonHelp")
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Tag = ""
        Me.ButtonHelp.URLKey = ""
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'SaveFileDialogBackup
        '
        Me.SaveFileDialogBackup.FileName = "TexTraExcelSettings.xml"
        resources.ApplyResources(Me.SaveFileDialogBackup, "SaveFileDialogBackup")
        '
        'OpenFileDialogBackup
        '
        Me.OpenFileDialogBackup.FileName = "TexTraExcelSettings.xml"
        resources.ApplyResources(Me.OpenFileDialogBackup, "OpenFileDialogBackup")
        '
        'TabPageバックアップ
        '
        Me.TabPageバックアップ.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageバックアップ.Controls.Add(Me.Label翻訳長)
        Me.TabPageバックアップ.Controls.Add(Me.checkBox繁簡)
        Me.TabPageバックアップ.Controls.Add(Me.Numeric翻訳制限長)
        Me.TabPageバックアップ.Controls.Add(Me.LabelVersion)
        Me.TabPageバックアップ.Controls.Add(Me.ButtonReCover)
        Me.TabPageバックアップ.Controls.Add(Me.ButtonBackUp)
        resources.ApplyResources(Me.TabPageバックアップ, "TabPageバックアップ")
        Me.TabPageバックアップ.Name = "TabPageバックアップ"
        '
        'Label翻訳長
        '
        resources.ApplyResources(Me.Label翻訳長, "Label翻訳長")
        Me.Label翻訳長.Name = "Label翻訳長"
        '
        'checkBox繁簡
        '
        resources.ApplyResources(Me.checkBox繁簡, "checkBox繁簡")
        Me.checkBox繁簡.Checked = True
        Me.checkBox繁簡.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBox繁簡.Name = "checkBox繁簡"
        Me.ToolTip.SetToolTip(Me.checkBox繁簡, resources.GetString("checkBox繁簡.ToolTip"))
        Me.checkBox繁簡.UseVisualStyleBackColor = True
        '
        'Numeric翻訳制限長
        '
        resources.ApplyResources(Me.Numeric翻訳制限長, "Numeric翻訳制限長")
        Me.Numeric翻訳制限長.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.Numeric翻訳制限長.Minimum = New Decimal(New Integer() {900, 0, 0, 0})
        Me.Numeric翻訳制限長.Name = "Numeric翻訳制限長"
        Me.ToolTip.SetToolTip(Me.Numeric翻訳制限長, resources.GetString("Numeric翻訳制限長.ToolTip"))
        Me.Numeric翻訳制限長.Value = New Decimal(New Integer() {10000, 0, 0, 0})
        '
        'LabelVersion
        '
        resources.ApplyResources(Me.LabelVersion, "LabelVersion")
        Me.LabelVersion.Name = "LabelVersion"
        '
        'ButtonReCover
        '
        resources.ApplyResources(Me.ButtonReCover, "ButtonReCover")
        Me.ButtonReCover.Name = "ButtonReCover"
        Me.ButtonReCover.UseVisualStyleBackColor = True
        '
        'ButtonBackUp
        '
        resources.ApplyResources(Me.ButtonBackUp, "ButtonBackUp")
        Me.ButtonBackUp.Name = "ButtonBackUp"
        Me.ButtonBackUp.UseVisualStyleBackColor = True
        '
        'TabPage翻訳メモリ検索
        '
        Me.TabPage翻訳メモリ検索.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage翻訳メモリ検索.Controls.Add(Me.DataGridView翻訳メモリ)
        Me.TabPage翻訳メモリ検索.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.TabPage翻訳メモリ検索, "TabPage翻訳メモリ検索")
        Me.TabPage翻訳メモリ検索.Name = "TabPage翻訳メモリ検索"
        '
        'DataGridView翻訳メモリ
        '
        Me.DataGridView翻訳メモリ.AllowUserToAddRows = False
        Me.DataGridView翻訳メモリ.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.DataGridView翻訳メモリ, "DataGridView翻訳メモリ")
        Me.DataGridView翻訳メモリ.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.0!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView翻訳メモリ.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView翻訳メモリ.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView翻訳メモリ.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.チェック_翻訳メモリ, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3})
        Me.DataGridView翻訳メモリ.Name = "DataGridView翻訳メモリ"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("メイリオ", 9.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView翻訳メモリ.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView翻訳メモリ.RowHeadersVisible = False
        Me.DataGridView翻訳メモリ.RowTemplate.Height = 21
        Me.DataGridView翻訳メモリ.StandardTab = True
        '
        'チェック_翻訳メモリ
        '
        Me.チェック_翻訳メモリ.DataPropertyName = "checked"
        resources.ApplyResources(Me.チェック_翻訳メモリ, "チェック_翻訳メモリ")
        Me.チェック_翻訳メモリ.Name = "チェック_翻訳メモリ"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "language"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn2, "DataGridViewTextBoxColumn2")
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "name"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn3, "DataGridViewTextBoxColumn3")
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'TabPage用語集
        '
        Me.TabPage用語集.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage用語集.Controls.Add(Me.DataGridView用語集)
        Me.TabPage用語集.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.TabPage用語集, "TabPage用語集")
        Me.TabPage用語集.Name = "TabPage用語集"
        '
        'DataGridView用語集
        '
        Me.DataGridView用語集.AllowUserToAddRows = False
        Me.DataGridView用語集.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.DataGridView用語集, "DataGridView用語集")
        Me.DataGridView用語集.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("メイリオ", 9.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView用語集.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView用語集.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView用語集.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.チェック_用語集, Me.DataGridViewTextBoxColumn1, Me.辞書名})
        Me.DataGridView用語集.Name = "DataGridView用語集"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("メイリオ", 9.0!)
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView用語集.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView用語集.RowHeadersVisible = False
        Me.DataGridView用語集.RowTemplate.Height = 21
        Me.DataGridView用語集.StandardTab = True
        '
        'チェック_用語集
        '
        Me.チェック_用語集.DataPropertyName = "checked"
        resources.ApplyResources(Me.チェック_用語集, "チェック_用語集")
        Me.チェック_用語集.Name = "チェック_用語集"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "language"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn1, "DataGridViewTextBoxColumn1")
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        '辞書名
        '
        Me.辞書名.DataPropertyName = "name"
        resources.ApplyResources(Me.辞書名, "辞書名")
        Me.辞書名.Name = "辞書名"
        Me.辞書名.ReadOnly = True
        Me.辞書名.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.辞書名.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TabPage言語
        '
        Me.TabPage言語.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage言語.Controls.Add(Me.ButtonSwapLangLang)
        Me.TabPage言語.Controls.Add(Me.ComboBoxLangTrans)
        Me.TabPage言語.Controls.Add(Me.ComboBoxLangOrg)
        Me.TabPage言語.Controls.Add(Me.Label23)
        Me.TabPage言語.Controls.Add(Me.Label24)
        resources.ApplyResources(Me.TabPage言語, "TabPage言語")
        Me.TabPage言語.Name = "TabPage言語"
        '
        'ButtonSwapLangLang
        '
        resources.ApplyResources(Me.ButtonSwapLangLang, "ButtonSwapLangLang")
        Me.ButtonSwapLangLang.Name = "ButtonSwapLangLang"
        Me.ButtonSwapLangLang.UseVisualStyleBackColor = True
        '
        'ComboBoxLangTrans
        '
        Me.ComboBoxLangTrans.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxLangTrans, "ComboBoxLangTrans")
        Me.ComboBoxLangTrans.FormattingEnabled = True
        Me.ComboBoxLangTrans.ForOrg = False
        Me.ComboBoxLangTrans.InitialSelectedLanguage = TexTraExcel.ModuleConstants.Language.none
        Me.ComboBoxLangTrans.InsertBlank = False
        Me.ComboBoxLangTrans.Name = "ComboBoxLangTrans"
        Me.ComboBoxLangTrans.SelectedLanguage = TexTraExcel.ModuleConstants.Language.none
        '
        'ComboBoxLangOrg
        '
        Me.ComboBoxLangOrg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxLangOrg, "ComboBoxLangOrg")
        Me.ComboBoxLangOrg.FormattingEnabled = True
        Me.ComboBoxLangOrg.ForOrg = False
        Me.ComboBoxLangOrg.InitialSelectedLanguage = TexTraExcel.ModuleConstants.Language.none
        Me.ComboBoxLangOrg.InsertBlank = False
        Me.ComboBoxLangOrg.Name = "ComboBoxLangOrg"
        Me.ComboBoxLangOrg.SelectedLanguage = TexTraExcel.ModuleConstants.Language.none
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'TabControlProperty
        '
        Me.TabControlProperty.Controls.Add(Me.TabPage言語)
        Me.TabControlProperty.Controls.Add(Me.TabPage用語集)
        Me.TabControlProperty.Controls.Add(Me.TabPage翻訳メモリ検索)
        Me.TabControlProperty.Controls.Add(Me.TabPage機械翻訳)
        Me.TabControlProperty.Controls.Add(Me.TabPageバックアップ)
        resources.ApplyResources(Me.TabControlProperty, "TabControlProperty")
        Me.TabControlProperty.Multiline = True
        Me.TabControlProperty.Name = "TabControlProperty"
        Me.TabControlProperty.SelectedIndex = 0
        '
        'TabPage機械翻訳
        '
        Me.TabPage機械翻訳.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage機械翻訳.Controls.Add(Me.ButtonInitAutoTrans)
        Me.TabPage機械翻訳.Controls.Add(Me.ButtonDeleteAutoTrans)
        Me.TabPage機械翻訳.Controls.Add(Me.DataGridView機械翻訳)
        resources.ApplyResources(Me.TabPage機械翻訳, "TabPage機械翻訳")
        Me.TabPage機械翻訳.Name = "TabPage機械翻訳"
        '
        'ButtonInitAutoTrans
        '
        resources.ApplyResources(Me.ButtonInitAutoTrans, "ButtonInitAutoTrans")
        Me.ButtonInitAutoTrans.Name = "ButtonInitAutoTrans"
        Me.ButtonInitAutoTrans.UseVisualStyleBackColor = True
        '
        'ButtonDeleteAutoTrans
        '
        resources.ApplyResources(Me.ButtonDeleteAutoTrans, "ButtonDeleteAutoTrans")
        Me.ButtonDeleteAutoTrans.Name = "ButtonDeleteAutoTrans"
        Me.ButtonDeleteAutoTrans.UseVisualStyleBackColor = True
        '
        'DataGridView機械翻訳
        '
        Me.DataGridView機械翻訳.AllowUserToDeleteRows = False
        Me.DataGridView機械翻訳.AllowUserToResizeRows = False
        resources.ApplyResources(Me.DataGridView機械翻訳, "DataGridView機械翻訳")
        Me.DataGridView機械翻訳.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("メイリオ", 9.0!)
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView機械翻訳.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridView機械翻訳.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView機械翻訳.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.使用, Me.名前, Me.原言語, Me.訳言語, Me.URL})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("メイリオ", 9.0!)
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView機械翻訳.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridView機械翻訳.MultiSelect = False
        Me.DataGridView機械翻訳.Name = "DataGridView機械翻訳"
        Me.DataGridView機械翻訳.RowHeadersVisible = False
        Me.DataGridView機械翻訳.RowTemplate.Height = 25
        Me.DataGridView機械翻訳.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridView機械翻訳.StandardTab = True
        '
        '使用
        '
        resources.ApplyResources(Me.使用, "使用")
        Me.使用.Name = "使用"
        '
        '名前
        '
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.名前.DefaultCellStyle = DataGridViewCellStyle7
        resources.ApplyResources(Me.名前, "名前")
        Me.名前.Name = "名前"
        Me.名前.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        '原言語
        '
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.原言語.DefaultCellStyle = DataGridViewCellStyle8
        resources.ApplyResources(Me.原言語, "原言語")
        Me.原言語.Name = "原言語"
        '
        '訳言語
        '
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.訳言語.DefaultCellStyle = DataGridViewCellStyle9
        resources.ApplyResources(Me.訳言語, "訳言語")
        Me.訳言語.Name = "訳言語"
        '
        'URL
        '
        resources.ApplyResources(Me.URL, "URL")
        Me.URL.Name = "URL"
        Me.URL.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FormProperty
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonClose
        Me.Controls.Add(Me.PanelButton)
        Me.Controls.Add(Me.TabControlProperty)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormProperty"
        Me.PanelButton.ResumeLayout(False)
        Me.TabPageバックアップ.ResumeLayout(False)
        Me.TabPageバックアップ.PerformLayout()
        CType(Me.Numeric翻訳制限長, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage翻訳メモリ検索.ResumeLayout(False)
        Me.TabPage翻訳メモリ検索.PerformLayout()
        CType(Me.DataGridView翻訳メモリ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage用語集.ResumeLayout(False)
        Me.TabPage用語集.PerformLayout()
        CType(Me.DataGridView用語集, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage言語.ResumeLayout(False)
        Me.TabPage言語.PerformLayout()
        Me.TabControlProperty.ResumeLayout(False)
        Me.TabPage機械翻訳.ResumeLayout(False)
        CType(Me.DataGridView機械翻訳, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents PanelButton As System.Windows.Forms.Panel
    Friend WithEvents ButtonHelp As TexTraExcel.ButtonHelp
    Friend WithEvents SaveFileDialogBackup As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialogBackup As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TabPageバックアップ As System.Windows.Forms.TabPage
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents ButtonReCover As System.Windows.Forms.Button
    Friend WithEvents ButtonBackUp As System.Windows.Forms.Button
    Friend WithEvents TabPage翻訳メモリ検索 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView翻訳メモリ As System.Windows.Forms.DataGridView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TabPage用語集 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView用語集 As System.Windows.Forms.DataGridView
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabPage言語 As System.Windows.Forms.TabPage
    Friend WithEvents ButtonSwapLangLang As System.Windows.Forms.Button
    Friend WithEvents ComboBoxLangTrans As TexTraExcel.ComboBoxLanguage
    Friend WithEvents ComboBoxLangOrg As TexTraExcel.ComboBoxLanguage
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TabControlProperty As System.Windows.Forms.TabControl
    Friend WithEvents TabPage機械翻訳 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView機械翻訳 As System.Windows.Forms.DataGridView
    Friend WithEvents ButtonDeleteAutoTrans As System.Windows.Forms.Button
    Friend WithEvents ButtonInitAutoTrans As System.Windows.Forms.Button
    Friend WithEvents チェック_翻訳メモリ As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents チェック_用語集 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 辞書名 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 使用 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents 名前 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 原言語 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents 訳言語 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents URL As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents checkBox繁簡 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label翻訳長 As System.Windows.Forms.Label
    Friend WithEvents Numeric翻訳制限長 As System.Windows.Forms.NumericUpDown
End Class
