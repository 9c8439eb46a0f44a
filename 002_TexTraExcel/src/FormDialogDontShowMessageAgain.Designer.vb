<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDialogDontShowMessageAgain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDialogDontShowMessageAgain))
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonNo = New System.Windows.Forms.Button()
        Me.CheckBoxDontShowAgain = New System.Windows.Forms.CheckBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.FlowLayoutPanelButton = New System.Windows.Forms.FlowLayoutPanel()
        Me.ButtonYes = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.LabelSpacer = New System.Windows.Forms.Label()
        Me.RichTextBoxMessage = New System.Windows.Forms.RichTextBox()
        Me.PictureBoxIcon = New System.Windows.Forms.PictureBox()
        Me.FlowLayoutPanelButton.SuspendLayout()
        CType(Me.PictureBoxIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonNo
        '
        resources.ApplyResources(Me.ButtonNo, "ButtonNo")
        Me.ButtonNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonNo.Name = "ButtonNo"
        Me.ToolTip.SetToolTip(Me.ButtonNo, resources.GetString("ButtonNo.ToolTip"))
        Me.ButtonNo.UseVisualStyleBackColor = True
        '
        'CheckBoxDontShowAgain
        '
        resources.ApplyResources(Me.CheckBoxDontShowAgain, "CheckBoxDontShowAgain")
        Me.CheckBoxDontShowAgain.Name = "CheckBoxDontShowAgain"
        Me.ToolTip.SetToolTip(Me.CheckBoxDontShowAgain, resources.GetString("CheckBoxDontShowAgain.ToolTip"))
        Me.CheckBoxDontShowAgain.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonOK.Name = "ButtonOK"
        Me.ToolTip.SetToolTip(Me.ButtonOK, resources.GetString("ButtonOK.ToolTip"))
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanelButton
        '
        resources.ApplyResources(Me.FlowLayoutPanelButton, "FlowLayoutPanelButton")
        Me.FlowLayoutPanelButton.Controls.Add(Me.ButtonYes)
        Me.FlowLayoutPanelButton.Controls.Add(Me.ButtonNo)
        Me.FlowLayoutPanelButton.Controls.Add(Me.ButtonOK)
        Me.FlowLayoutPanelButton.Controls.Add(Me.ButtonCancel)
        Me.FlowLayoutPanelButton.Controls.Add(Me.LabelSpacer)
        Me.FlowLayoutPanelButton.Name = "FlowLayoutPanelButton"
        Me.ToolTip.SetToolTip(Me.FlowLayoutPanelButton, resources.GetString("FlowLayoutPanelButton.ToolTip"))
        '
        'ButtonYes
        '
        resources.ApplyResources(Me.ButtonYes, "ButtonYes")
        Me.ButtonYes.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonYes.Name = "ButtonYes"
        Me.ToolTip.SetToolTip(Me.ButtonYes, resources.GetString("ButtonYes.ToolTip"))
        Me.ButtonYes.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ToolTip.SetToolTip(Me.ButtonCancel, resources.GetString("ButtonCancel.ToolTip"))
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'LabelSpacer
        '
        resources.ApplyResources(Me.LabelSpacer, "LabelSpacer")
        Me.LabelSpacer.Name = "LabelSpacer"
        Me.ToolTip.SetToolTip(Me.LabelSpacer, resources.GetString("LabelSpacer.ToolTip"))
        '
        'RichTextBoxMessage
        '
        resources.ApplyResources(Me.RichTextBoxMessage, "RichTextBoxMessage")
        Me.RichTextBoxMessage.BackColor = System.Drawing.SystemColors.Control
        Me.RichTextBoxMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBoxMessage.Name = "RichTextBoxMessage"
        Me.RichTextBoxMessage.ReadOnly = True
        Me.ToolTip.SetToolTip(Me.RichTextBoxMessage, resources.GetString("RichTextBoxMessage.ToolTip"))
        '
        'PictureBoxIcon
        '
        resources.ApplyResources(Me.PictureBoxIcon, "PictureBoxIcon")
        Me.PictureBoxIcon.Name = "PictureBoxIcon"
        Me.PictureBoxIcon.TabStop = False
        Me.ToolTip.SetToolTip(Me.PictureBoxIcon, resources.GetString("PictureBoxIcon.ToolTip"))
        '
        'FormDialogDontShowMessageAgain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.PictureBoxIcon)
        Me.Controls.Add(Me.RichTextBoxMessage)
        Me.Controls.Add(Me.FlowLayoutPanelButton)
        Me.Controls.Add(Me.CheckBoxDontShowAgain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDialogDontShowMessageAgain"
        Me.ShowInTaskbar = False
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.FlowLayoutPanelButton.ResumeLayout(False)
        CType(Me.PictureBoxIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonNo As Button
    Friend WithEvents CheckBoxDontShowAgain As CheckBox
    Friend WithEvents ButtonOK As Button
    Friend WithEvents FlowLayoutPanelButton As FlowLayoutPanel
    Friend WithEvents RichTextBoxMessage As RichTextBox
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents LabelSpacer As Label
    Friend WithEvents PictureBoxIcon As PictureBox
    Friend WithEvents ButtonYes As Button
End Class
