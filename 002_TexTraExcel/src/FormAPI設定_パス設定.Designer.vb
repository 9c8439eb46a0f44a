<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAPI設定_パス設定
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAPI設定_パス設定))
        Me.Button設定 = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TextBoxPassword = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonReset = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonHelp = New TexTraExcel.ButtonHelp()
        Me.SuspendLayout()
        '
        'Button設定
        '
        resources.ApplyResources(Me.Button設定, "Button設定")
        Me.Button設定.Name = "Button設定"
        Me.ToolTip.SetToolTip(Me.Button設定, resources.GetString("Button設定.ToolTip"))
        Me.Button設定.UseVisualStyleBackColor = True
        '
        'TextBoxPassword
        '
        resources.ApplyResources(Me.TextBoxPassword, "TextBoxPassword")
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.ToolTip.SetToolTip(Me.TextBoxPassword, resources.GetString("TextBoxPassword.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'ButtonReset
        '
        resources.ApplyResources(Me.ButtonReset, "ButtonReset")
        Me.ButtonReset.Name = "ButtonReset"
        Me.ToolTip.SetToolTip(Me.ButtonReset, resources.GetString("ButtonReset.ToolTip"))
        Me.ButtonReset.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ToolTip.SetToolTip(Me.ButtonCancel, resources.GetString("ButtonCancel.ToolTip"))
        Me.ButtonCancel.UseVisualStyleBackColor = True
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
        'FormAPI設定_パス設定
        '
        Me.AcceptButton = Me.Button設定
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxPassword)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.Button設定)
        Me.Controls.Add(Me.ButtonReset)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "FormAPI設定_パス設定"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button設定 As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonReset As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonHelp As TexTraExcel.ButtonHelp
End Class
