<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAPI設定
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAPI設定))
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button読込設定 = New System.Windows.Forms.Button()
        Me.Button出力設定 = New System.Windows.Forms.Button()
        Me.buttonプロキシ手動設定 = New System.Windows.Forms.Button()
        Me.ButtonPossword = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxUserName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxKey = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxSecret = New System.Windows.Forms.TextBox()
        Me.TextBoxProxyPassword = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBoxProxyPort = New System.Windows.Forms.TextBox()
        Me.TextBoxProxyURL = New System.Windows.Forms.TextBox()
        Me.TextBoxProxyID = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PanelLogin = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBoxProtocol = New System.Windows.Forms.ComboBox()
        Me.Button初期化_サーバURL = New System.Windows.Forms.Button()
        Me.TextBoxServerURL = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ButtonHelp = New TexTraExcel.ButtonHelp()
        Me.PanelLogin.SuspendLayout()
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
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'Button読込設定
        '
        resources.ApplyResources(Me.Button読込設定, "Button読込設定")
        Me.Button読込設定.Name = "Button読込設定"
        Me.ToolTip.SetToolTip(Me.Button読込設定, resources.GetString("Button読込設定.ToolTip"))
        Me.Button読込設定.UseVisualStyleBackColor = True
        '
        'Button出力設定
        '
        resources.ApplyResources(Me.Button出力設定, "Button出力設定")
        Me.Button出力設定.Name = "Button出力設定"
        Me.ToolTip.SetToolTip(Me.Button出力設定, resources.GetString("Button出力設定.ToolTip"))
        Me.Button出力設定.UseVisualStyleBackColor = True
        '
        'buttonプロキシ手動設定
        '
        resources.ApplyResources(Me.buttonプロキシ手動設定, "buttonプロキシ手動設定")
        Me.buttonプロキシ手動設定.Name = "buttonプロキシ手動設定"
        Me.ToolTip.SetToolTip(Me.buttonプロキシ手動設定, resources.GetString("buttonプロキシ手動設定.ToolTip"))
        Me.buttonプロキシ手動設定.UseVisualStyleBackColor = True
        '
        'ButtonPossword
        '
        resources.ApplyResources(Me.ButtonPossword, "ButtonPossword")
        Me.ButtonPossword.Name = "ButtonPossword"
        Me.ToolTip.SetToolTip(Me.ButtonPossword, resources.GetString("ButtonPossword.ToolTip"))
        Me.ButtonPossword.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBoxUserName
        '
        resources.ApplyResources(Me.TextBoxUserName, "TextBoxUserName")
        Me.TextBoxUserName.Name = "TextBoxUserName"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextBoxKey
        '
        resources.ApplyResources(Me.TextBoxKey, "TextBoxKey")
        Me.TextBoxKey.Name = "TextBoxKey"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TextBoxSecret
        '
        resources.ApplyResources(Me.TextBoxSecret, "TextBoxSecret")
        Me.TextBoxSecret.Name = "TextBoxSecret"
        '
        'TextBoxProxyPassword
        '
        resources.ApplyResources(Me.TextBoxProxyPassword, "TextBoxProxyPassword")
        Me.TextBoxProxyPassword.Name = "TextBoxProxyPassword"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'TextBoxProxyPort
        '
        resources.ApplyResources(Me.TextBoxProxyPort, "TextBoxProxyPort")
        Me.TextBoxProxyPort.Name = "TextBoxProxyPort"
        '
        'TextBoxProxyURL
        '
        resources.ApplyResources(Me.TextBoxProxyURL, "TextBoxProxyURL")
        Me.TextBoxProxyURL.Name = "TextBoxProxyURL"
        '
        'TextBoxProxyID
        '
        resources.ApplyResources(Me.TextBoxProxyID, "TextBoxProxyID")
        Me.TextBoxProxyID.Name = "TextBoxProxyID"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'PanelLogin
        '
        resources.ApplyResources(Me.PanelLogin, "PanelLogin")
        Me.PanelLogin.Controls.Add(Me.buttonプロキシ手動設定)
        Me.PanelLogin.Controls.Add(Me.Label4)
        Me.PanelLogin.Controls.Add(Me.ComboBoxProtocol)
        Me.PanelLogin.Controls.Add(Me.Button初期化_サーバURL)
        Me.PanelLogin.Controls.Add(Me.TextBoxServerURL)
        Me.PanelLogin.Controls.Add(Me.Label5)
        Me.PanelLogin.Controls.Add(Me.TextBoxProxyPassword)
        Me.PanelLogin.Controls.Add(Me.Label10)
        Me.PanelLogin.Controls.Add(Me.TextBoxProxyPort)
        Me.PanelLogin.Controls.Add(Me.TextBoxProxyURL)
        Me.PanelLogin.Controls.Add(Me.TextBoxProxyID)
        Me.PanelLogin.Controls.Add(Me.Label7)
        Me.PanelLogin.Controls.Add(Me.Label6)
        Me.PanelLogin.Controls.Add(Me.Label11)
        Me.PanelLogin.Controls.Add(Me.TextBoxSecret)
        Me.PanelLogin.Controls.Add(Me.TextBoxKey)
        Me.PanelLogin.Controls.Add(Me.TextBoxUserName)
        Me.PanelLogin.Controls.Add(Me.Label3)
        Me.PanelLogin.Controls.Add(Me.Label2)
        Me.PanelLogin.Controls.Add(Me.Label1)
        Me.PanelLogin.Name = "PanelLogin"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'ComboBoxProtocol
        '
        Me.ComboBoxProtocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxProtocol.FormattingEnabled = True
        Me.ComboBoxProtocol.Items.AddRange(New Object() {resources.GetString("ComboBoxProtocol.Items"), resources.GetString("ComboBoxProtocol.Items1")})
        resources.ApplyResources(Me.ComboBoxProtocol, "ComboBoxProtocol")
        Me.ComboBoxProtocol.Name = "ComboBoxProtocol"
        '
        'Button初期化_サーバURL
        '
        resources.ApplyResources(Me.Button初期化_サーバURL, "Button初期化_サーバURL")
        Me.Button初期化_サーバURL.Name = "Button初期化_サーバURL"
        Me.Button初期化_サーバURL.UseVisualStyleBackColor = True
        '
        'TextBoxServerURL
        '
        resources.ApplyResources(Me.TextBoxServerURL, "TextBoxServerURL")
        Me.TextBoxServerURL.Name = "TextBoxServerURL"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'ButtonHelp
        '
        resources.ApplyResources(Me.ButtonHelp, "ButtonHelp")
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Tag = ""
        Me.ButtonHelp.URLKey = ""
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'FormAPI設定
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.ButtonPossword)
        Me.Controls.Add(Me.Button出力設定)
        Me.Controls.Add(Me.Button読込設定)
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.PanelLogin)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.ButtonSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "FormAPI設定"
        Me.PanelLogin.ResumeLayout(False)
        Me.PanelLogin.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxKey As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxSecret As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxProxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBoxProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxProxyURL As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxProxyID As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PanelLogin As System.Windows.Forms.Panel
    Friend WithEvents ButtonHelp As TexTraExcel.ButtonHelp
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button読込設定 As System.Windows.Forms.Button
    Friend WithEvents Button初期化_サーバURL As System.Windows.Forms.Button
    Friend WithEvents TextBoxServerURL As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxProtocol As System.Windows.Forms.ComboBox
    Friend WithEvents Button出力設定 As System.Windows.Forms.Button
    Friend WithEvents buttonプロキシ手動設定 As System.Windows.Forms.Button
    Friend WithEvents ButtonPossword As System.Windows.Forms.Button
End Class
