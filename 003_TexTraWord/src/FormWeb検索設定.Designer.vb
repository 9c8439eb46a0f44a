<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWeb検索設定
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWeb検索設定))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.SaveFileDialogCSV = New System.Windows.Forms.SaveFileDialog()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGridSearchSite = New System.Windows.Forms.DataGridView()
        Me.使用 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.サイト名 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.言語 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ＵＲＬ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.コメント = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ButtonSiteUp = New System.Windows.Forms.Button()
        Me.ButtonSiteDown = New System.Windows.Forms.Button()
        Me.ButtonDefaultSite = New System.Windows.Forms.Button()
        Me.ButtonDeleteSite = New System.Windows.Forms.Button()
        Me.ButtonOpenSite = New System.Windows.Forms.Button()
        Me.ButtonHelp = New TexTraWord.ButtonHelp()
        Me.ComboBoxKeyWord = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.DataGridSearchSite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonSave
        '
        resources.ApplyResources(Me.ButtonSave, "ButtonSave")
        Me.ButtonSave.Name = "ButtonSave"
        Me.ToolTip.SetToolTip(Me.ButtonSave, resources.GetString("ButtonSave.ToolTip"))
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'SaveFileDialogCSV
        '
        resources.ApplyResources(Me.SaveFileDialogCSV, "SaveFileDialogCSV")
        '
        'ButtonClose
        '
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.Name = "ButtonClose"
        Me.ToolTip.SetToolTip(Me.ButtonClose, resources.GetString("ButtonClose.ToolTip"))
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'DataGridSearchSite
        '
        resources.ApplyResources(Me.DataGridSearchSite, "DataGridSearchSite")
        Me.DataGridSearchSite.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.0!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridSearchSite.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridSearchSite.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridSearchSite.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.使用, Me.サイト名, Me.言語, Me.ＵＲＬ, Me.コメント})
        Me.DataGridSearchSite.Name = "DataGridSearchSite"
        Me.DataGridSearchSite.RowHeadersVisible = False
        Me.DataGridSearchSite.RowTemplate.Height = 21
        Me.ToolTip.SetToolTip(Me.DataGridSearchSite, resources.GetString("DataGridSearchSite.ToolTip"))
        '
        '使用
        '
        resources.ApplyResources(Me.使用, "使用")
        Me.使用.Name = "使用"
        Me.使用.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.使用.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'サイト名
        '
        resources.ApplyResources(Me.サイト名, "サイト名")
        Me.サイト名.Name = "サイト名"
        Me.サイト名.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        '言語
        '
        resources.ApplyResources(Me.言語, "言語")
        Me.言語.Name = "言語"
        Me.言語.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'ＵＲＬ
        '
        resources.ApplyResources(Me.ＵＲＬ, "ＵＲＬ")
        Me.ＵＲＬ.Name = "ＵＲＬ"
        Me.ＵＲＬ.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'コメント
        '
        resources.ApplyResources(Me.コメント, "コメント")
        Me.コメント.Name = "コメント"
        Me.コメント.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ButtonSiteUp
        '
        resources.ApplyResources(Me.ButtonSiteUp, "ButtonSiteUp")
        Me.ButtonSiteUp.Name = "ButtonSiteUp"
        Me.ToolTip.SetToolTip(Me.ButtonSiteUp, resources.GetString("ButtonSiteUp.ToolTip"))
        Me.ButtonSiteUp.UseVisualStyleBackColor = True
        '
        'ButtonSiteDown
        '
        resources.ApplyResources(Me.ButtonSiteDown, "ButtonSiteDown")
        Me.ButtonSiteDown.Name = "ButtonSiteDown"
        Me.ToolTip.SetToolTip(Me.ButtonSiteDown, resources.GetString("ButtonSiteDown.ToolTip"))
        Me.ButtonSiteDown.UseVisualStyleBackColor = True
        '
        'ButtonDefaultSite
        '
        resources.ApplyResources(Me.ButtonDefaultSite, "ButtonDefaultSite")
        Me.ButtonDefaultSite.Name = "ButtonDefaultSite"
        Me.ToolTip.SetToolTip(Me.ButtonDefaultSite, resources.GetString("ButtonDefaultSite.ToolTip"))
        Me.ButtonDefaultSite.UseVisualStyleBackColor = True
        '
        'ButtonDeleteSite
        '
        resources.ApplyResources(Me.ButtonDeleteSite, "ButtonDeleteSite")
        Me.ButtonDeleteSite.Name = "ButtonDeleteSite"
        Me.ToolTip.SetToolTip(Me.ButtonDeleteSite, resources.GetString("ButtonDeleteSite.ToolTip"))
        Me.ButtonDeleteSite.UseVisualStyleBackColor = True
        '
        'ButtonOpenSite
        '
        resources.ApplyResources(Me.ButtonOpenSite, "ButtonOpenSite")
        Me.ButtonOpenSite.Name = "ButtonOpenSite"
        Me.ToolTip.SetToolTip(Me.ButtonOpenSite, resources.GetString("ButtonOpenSite.ToolTip"))
        Me.ButtonOpenSite.UseVisualStyleBackColor = True
        '
        'ButtonHelp
        '
        resources.ApplyResources(Me.ButtonHelp, "ButtonHelp")
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ToolTip.SetToolTip(Me.ButtonHelp, resources.GetString("ButtonHelp.ToolTip"))
        Me.ButtonHelp.URLKey = Nothing
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'ComboBoxKeyWord
        '
        resources.ApplyResources(Me.ComboBoxKeyWord, "ComboBoxKeyWord")
        Me.ComboBoxKeyWord.FormattingEnabled = True
        Me.ComboBoxKeyWord.Items.AddRange(New Object() {resources.GetString("ComboBoxKeyWord.Items"), resources.GetString("ComboBoxKeyWord.Items1"), resources.GetString("ComboBoxKeyWord.Items2")})
        Me.ComboBoxKeyWord.Name = "ComboBoxKeyWord"
        Me.ToolTip.SetToolTip(Me.ComboBoxKeyWord, resources.GetString("ComboBoxKeyWord.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'FormWeb検索設定
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBoxKeyWord)
        Me.Controls.Add(Me.ButtonSiteUp)
        Me.Controls.Add(Me.ButtonSiteDown)
        Me.Controls.Add(Me.ButtonDefaultSite)
        Me.Controls.Add(Me.ButtonOpenSite)
        Me.Controls.Add(Me.ButtonDeleteSite)
        Me.Controls.Add(Me.DataGridSearchSite)
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.ButtonSave)
        Me.KeyPreview = True
        Me.Name = "FormWeb検索設定"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.DataGridSearchSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialogCSV As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonHelp As TexTraWord.ButtonHelp
    Friend WithEvents DataGridSearchSite As System.Windows.Forms.DataGridView
    Friend WithEvents 使用 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents サイト名 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 言語 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ＵＲＬ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents コメント As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ButtonSiteUp As System.Windows.Forms.Button
    Friend WithEvents ButtonSiteDown As System.Windows.Forms.Button
    Friend WithEvents ButtonDefaultSite As System.Windows.Forms.Button
    Friend WithEvents ButtonDeleteSite As System.Windows.Forms.Button
    Friend WithEvents ButtonOpenSite As System.Windows.Forms.Button
    Friend WithEvents ComboBoxKeyWord As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
