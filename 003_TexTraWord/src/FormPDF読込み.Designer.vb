<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPDF読込み
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPDF読込み))
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Numeric行間 = New System.Windows.Forms.NumericUpDown()
        Me.Button読込み = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RadioButton縦書き = New System.Windows.Forms.RadioButton()
        Me.RadioButton横書き = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RadioOutputClipBoard = New System.Windows.Forms.RadioButton()
        Me.RadioOutputWord = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.LabelFilePath = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.RadioButtonEN = New System.Windows.Forms.RadioButton()
        Me.RadioButtonJA = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonHelp = New TexTraWord.ButtonHelp()
        CType(Me.Numeric行間, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Numeric行間
        '
        resources.ApplyResources(Me.Numeric行間, "Numeric行間")
        Me.Numeric行間.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.Numeric行間.Name = "Numeric行間"
        Me.ToolTip.SetToolTip(Me.Numeric行間, resources.GetString("Numeric行間.ToolTip"))
        '
        'Button読込み
        '
        resources.ApplyResources(Me.Button読込み, "Button読込み")
        Me.Button読込み.Name = "Button読込み"
        Me.ToolTip.SetToolTip(Me.Button読込み, resources.GetString("Button読込み.ToolTip"))
        Me.Button読込み.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Name = "ButtonClose"
        Me.ToolTip.SetToolTip(Me.ButtonClose, resources.GetString("ButtonClose.ToolTip"))
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'RadioButton縦書き
        '
        resources.ApplyResources(Me.RadioButton縦書き, "RadioButton縦書き")
        Me.RadioButton縦書き.Name = "RadioButton縦書き"
        Me.RadioButton縦書き.TabStop = True
        Me.ToolTip.SetToolTip(Me.RadioButton縦書き, resources.GetString("RadioButton縦書き.ToolTip"))
        Me.RadioButton縦書き.UseVisualStyleBackColor = True
        '
        'RadioButton横書き
        '
        resources.ApplyResources(Me.RadioButton横書き, "RadioButton横書き")
        Me.RadioButton横書き.Checked = True
        Me.RadioButton横書き.Name = "RadioButton横書き"
        Me.RadioButton横書き.TabStop = True
        Me.ToolTip.SetToolTip(Me.RadioButton横書き, resources.GetString("RadioButton横書き.ToolTip"))
        Me.RadioButton横書き.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.RadioButton横書き)
        Me.Panel1.Controls.Add(Me.RadioButton縦書き)
        Me.Panel1.Name = "Panel1"
        Me.ToolTip.SetToolTip(Me.Panel1, resources.GetString("Panel1.ToolTip"))
        '
        'RadioOutputClipBoard
        '
        resources.ApplyResources(Me.RadioOutputClipBoard, "RadioOutputClipBoard")
        Me.RadioOutputClipBoard.Name = "RadioOutputClipBoard"
        Me.RadioOutputClipBoard.TabStop = True
        Me.ToolTip.SetToolTip(Me.RadioOutputClipBoard, resources.GetString("RadioOutputClipBoard.ToolTip"))
        Me.RadioOutputClipBoard.UseVisualStyleBackColor = True
        '
        'RadioOutputWord
        '
        resources.ApplyResources(Me.RadioOutputWord, "RadioOutputWord")
        Me.RadioOutputWord.Checked = True
        Me.RadioOutputWord.Name = "RadioOutputWord"
        Me.RadioOutputWord.TabStop = True
        Me.ToolTip.SetToolTip(Me.RadioOutputWord, resources.GetString("RadioOutputWord.ToolTip"))
        Me.RadioOutputWord.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.RadioOutputWord)
        Me.Panel2.Controls.Add(Me.RadioOutputClipBoard)
        Me.Panel2.Name = "Panel2"
        Me.ToolTip.SetToolTip(Me.Panel2, resources.GetString("Panel2.ToolTip"))
        '
        'LabelFilePath
        '
        resources.ApplyResources(Me.LabelFilePath, "LabelFilePath")
        Me.LabelFilePath.Name = "LabelFilePath"
        Me.ToolTip.SetToolTip(Me.LabelFilePath, resources.GetString("LabelFilePath.ToolTip"))
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Controls.Add(Me.RadioButtonEN)
        Me.Panel3.Controls.Add(Me.RadioButtonJA)
        Me.Panel3.Name = "Panel3"
        Me.ToolTip.SetToolTip(Me.Panel3, resources.GetString("Panel3.ToolTip"))
        '
        'RadioButtonEN
        '
        resources.ApplyResources(Me.RadioButtonEN, "RadioButtonEN")
        Me.RadioButtonEN.Name = "RadioButtonEN"
        Me.RadioButtonEN.TabStop = True
        Me.ToolTip.SetToolTip(Me.RadioButtonEN, resources.GetString("RadioButtonEN.ToolTip"))
        Me.RadioButtonEN.UseVisualStyleBackColor = True
        '
        'RadioButtonJA
        '
        resources.ApplyResources(Me.RadioButtonJA, "RadioButtonJA")
        Me.RadioButtonJA.Checked = True
        Me.RadioButtonJA.Name = "RadioButtonJA"
        Me.RadioButtonJA.TabStop = True
        Me.ToolTip.SetToolTip(Me.RadioButtonJA, resources.GetString("RadioButtonJA.ToolTip"))
        Me.RadioButtonJA.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'ButtonHelp
        '
        resources.ApplyResources(Me.ButtonHelp, "ButtonHelp")
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Tag = ""
        Me.ToolTip.SetToolTip(Me.ButtonHelp, resources.GetString("ButtonHelp.ToolTip"))
        Me.ButtonHelp.URLKey = ""
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'FormPDF読込み
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonClose
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.Numeric行間)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelFilePath)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.Button読込み)
        Me.Controls.Add(Me.Panel3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPDF読込み"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.Numeric行間, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Button読込み As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButton縦書き As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton横書き As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RadioOutputClipBoard As System.Windows.Forms.RadioButton
    Friend WithEvents RadioOutputWord As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LabelFilePath As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonEN As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonJA As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Numeric行間 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonHelp As TexTraWord.ButtonHelp
End Class
