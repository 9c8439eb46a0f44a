<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form登録_対訳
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form登録_対訳))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ComboBoxBunsho = New System.Windows.Forms.ComboBox()
        Me.ButtonSearchBunsho = New System.Windows.Forms.Button()
        Me.ButtonRegist = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.登録用Excelを取得 = New System.Windows.Forms.Button()
        Me.ButtonExcelから取り込む = New System.Windows.Forms.Button()
        Me.GridViewTaiyaku = New System.Windows.Forms.DataGridView()
        Me.原文 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.翻訳文 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button翻訳文を取込 = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonHelp = New TexTraWord.ButtonHelp()
        Me.Button原訳_入替え = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.GridViewTaiyaku, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonClose
        '
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Name = "ButtonClose"
        Me.ToolTip1.SetToolTip(Me.ButtonClose, resources.GetString("ButtonClose.ToolTip"))
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel1.Controls.Add(Me.ComboBoxBunsho)
        Me.Panel1.Controls.Add(Me.ButtonSearchBunsho)
        Me.Panel1.Controls.Add(Me.ButtonRegist)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.ButtonClose)
        Me.Panel1.Name = "Panel1"
        Me.ToolTip1.SetToolTip(Me.Panel1, resources.GetString("Panel1.ToolTip"))
        '
        'ComboBoxBunsho
        '
        resources.ApplyResources(Me.ComboBoxBunsho, "ComboBoxBunsho")
        Me.ComboBoxBunsho.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBunsho.FormattingEnabled = True
        Me.ComboBoxBunsho.Name = "ComboBoxBunsho"
        Me.ToolTip1.SetToolTip(Me.ComboBoxBunsho, resources.GetString("ComboBoxBunsho.ToolTip"))
        '
        'ButtonSearchBunsho
        '
        resources.ApplyResources(Me.ButtonSearchBunsho, "ButtonSearchBunsho")
        Me.ButtonSearchBunsho.Name = "ButtonSearchBunsho"
        Me.ToolTip1.SetToolTip(Me.ButtonSearchBunsho, resources.GetString("ButtonSearchBunsho.ToolTip"))
        Me.ButtonSearchBunsho.UseVisualStyleBackColor = True
        '
        'ButtonRegist
        '
        resources.ApplyResources(Me.ButtonRegist, "ButtonRegist")
        Me.ButtonRegist.Name = "ButtonRegist"
        Me.ToolTip1.SetToolTip(Me.ButtonRegist, resources.GetString("ButtonRegist.ToolTip"))
        Me.ButtonRegist.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        '登録用Excelを取得
        '
        resources.ApplyResources(Me.登録用Excelを取得, "登録用Excelを取得")
        Me.登録用Excelを取得.Name = "登録用Excelを取得"
        Me.ToolTip1.SetToolTip(Me.登録用Excelを取得, resources.GetString("登録用Excelを取得.ToolTip"))
        Me.登録用Excelを取得.UseVisualStyleBackColor = True
        '
        'ButtonExcelから取り込む
        '
        resources.ApplyResources(Me.ButtonExcelから取り込む, "ButtonExcelから取り込む")
        Me.ButtonExcelから取り込む.Name = "ButtonExcelから取り込む"
        Me.ToolTip1.SetToolTip(Me.ButtonExcelから取り込む, resources.GetString("ButtonExcelから取り込む.ToolTip"))
        Me.ButtonExcelから取り込む.UseVisualStyleBackColor = True
        '
        'GridViewTaiyaku
        '
        resources.ApplyResources(Me.GridViewTaiyaku, "GridViewTaiyaku")
        Me.GridViewTaiyaku.AllowUserToAddRows = False
        Me.GridViewTaiyaku.AllowUserToDeleteRows = False
        Me.GridViewTaiyaku.AllowUserToOrderColumns = True
        Me.GridViewTaiyaku.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.GridViewTaiyaku.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridViewTaiyaku.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.原文, Me.翻訳文})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.0!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridViewTaiyaku.DefaultCellStyle = DataGridViewCellStyle1
        Me.GridViewTaiyaku.MultiSelect = False
        Me.GridViewTaiyaku.Name = "GridViewTaiyaku"
        Me.GridViewTaiyaku.RowHeadersVisible = False
        Me.GridViewTaiyaku.RowTemplate.Height = 21
        Me.GridViewTaiyaku.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.ToolTip1.SetToolTip(Me.GridViewTaiyaku, resources.GetString("GridViewTaiyaku.ToolTip"))
        '
        '原文
        '
        Me.原文.DataPropertyName = "source"
        resources.ApplyResources(Me.原文, "原文")
        Me.原文.Name = "原文"
        '
        '翻訳文
        '
        Me.翻訳文.DataPropertyName = "target"
        resources.ApplyResources(Me.翻訳文, "翻訳文")
        Me.翻訳文.Name = "翻訳文"
        '
        'Button翻訳文を取込
        '
        resources.ApplyResources(Me.Button翻訳文を取込, "Button翻訳文を取込")
        Me.Button翻訳文を取込.Name = "Button翻訳文を取込"
        Me.ToolTip1.SetToolTip(Me.Button翻訳文を取込, resources.GetString("Button翻訳文を取込.ToolTip"))
        Me.Button翻訳文を取込.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1})
        Me.StatusStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.ToolTip1.SetToolTip(Me.StatusStrip1, resources.GetString("StatusStrip1.ToolTip"))
        '
        'ToolStripProgressBar1
        '
        resources.ApplyResources(Me.ToolStripProgressBar1, "ToolStripProgressBar1")
        Me.ToolStripProgressBar1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        '
        'ButtonHelp
        '
        resources.ApplyResources(Me.ButtonHelp, "ButtonHelp")
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ToolTip1.SetToolTip(Me.ButtonHelp, resources.GetString("ButtonHelp.ToolTip"))
        Me.ButtonHelp.URLKey = Nothing
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'Button原訳_入替え
        '
        resources.ApplyResources(Me.Button原訳_入替え, "Button原訳_入替え")
        Me.Button原訳_入替え.Name = "Button原訳_入替え"
        Me.ToolTip1.SetToolTip(Me.Button原訳_入替え, resources.GetString("Button原訳_入替え.ToolTip"))
        Me.Button原訳_入替え.UseVisualStyleBackColor = True
        '
        'Form登録_対訳
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonClose
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Button原訳_入替え)
        Me.Controls.Add(Me.Button翻訳文を取込)
        Me.Controls.Add(Me.登録用Excelを取得)
        Me.Controls.Add(Me.ButtonExcelから取り込む)
        Me.Controls.Add(Me.GridViewTaiyaku)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.Name = "Form登録_対訳"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.GridViewTaiyaku, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonExcelから取り込む As System.Windows.Forms.Button
    Friend WithEvents 登録用Excelを取得 As System.Windows.Forms.Button
    Friend WithEvents ButtonRegist As System.Windows.Forms.Button
    Friend WithEvents GridViewTaiyaku As System.Windows.Forms.DataGridView
    Friend WithEvents Button翻訳文を取込 As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonHelp As TexTraWord.ButtonHelp
    Friend WithEvents ButtonSearchBunsho As System.Windows.Forms.Button
    Friend WithEvents ComboBoxBunsho As System.Windows.Forms.ComboBox
    Friend WithEvents 原文 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 翻訳文 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Button原訳_入替え As System.Windows.Forms.Button
End Class
