Namespace UI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServerSettingDialog
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ServerSettingDialog))
        Me.grpProperties = New System.Windows.Forms.GroupBox
        Me.lblTimeout = New System.Windows.Forms.Label
        Me.lblMaxHitNo = New System.Windows.Forms.Label
        Me.lblPortNo = New System.Windows.Forms.Label
        Me.txtTimeout = New System.Windows.Forms.TextBox
        Me.txtMaxHitNo = New System.Windows.Forms.TextBox
        Me.lblTimeout_Acs = New System.Windows.Forms.Label
        Me.lblMaxHitNo_Acs = New System.Windows.Forms.Label
        Me.chkSSL = New System.Windows.Forms.CheckBox
        Me.txtPortNo = New System.Windows.Forms.TextBox
        Me.lblPortNo_Acs = New System.Windows.Forms.Label
        Me.txtSearchRoot = New System.Windows.Forms.TextBox
        Me.lblSearchRoot_Acs = New System.Windows.Forms.Label
        Me.txtServerName = New System.Windows.Forms.TextBox
        Me.lblServerName_Acs = New System.Windows.Forms.Label
        Me.txtDirName = New System.Windows.Forms.TextBox
        Me.lblDirectoryName_Acs = New System.Windows.Forms.Label
        Me.grpAuthenticationType = New System.Windows.Forms.GroupBox
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox
        Me.lblConfirmPassword_Acs = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblPassword_Acs = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.lblUserName_Acs = New System.Windows.Forms.Label
        Me.txtDomainName = New System.Windows.Forms.TextBox
        Me.lblDomainName_Acs = New System.Windows.Forms.Label
        Me.optAuthenticationTypeNTLM_Acs = New System.Windows.Forms.RadioButton
        Me.optAuthenticationTypeSimple_Acs = New System.Windows.Forms.RadioButton
        Me.optAuthenticationTypeAnonymous_Acs = New System.Windows.Forms.RadioButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lnkHelp = New System.Windows.Forms.LinkLabel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.grpProperties.SuspendLayout()
        Me.grpAuthenticationType.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpProperties
        '
        Me.grpProperties.Controls.Add(Me.lblTimeout)
        Me.grpProperties.Controls.Add(Me.lblMaxHitNo)
        Me.grpProperties.Controls.Add(Me.lblPortNo)
        Me.grpProperties.Controls.Add(Me.txtTimeout)
        Me.grpProperties.Controls.Add(Me.txtMaxHitNo)
        Me.grpProperties.Controls.Add(Me.lblTimeout_Acs)
        Me.grpProperties.Controls.Add(Me.lblMaxHitNo_Acs)
        Me.grpProperties.Controls.Add(Me.chkSSL)
        Me.grpProperties.Controls.Add(Me.txtPortNo)
        Me.grpProperties.Controls.Add(Me.lblPortNo_Acs)
        Me.grpProperties.Controls.Add(Me.txtSearchRoot)
        Me.grpProperties.Controls.Add(Me.lblSearchRoot_Acs)
        Me.grpProperties.Controls.Add(Me.txtServerName)
        Me.grpProperties.Controls.Add(Me.lblServerName_Acs)
        Me.grpProperties.Controls.Add(Me.txtDirName)
        Me.grpProperties.Controls.Add(Me.lblDirectoryName_Acs)
        resources.ApplyResources(Me.grpProperties, "grpProperties")
        Me.grpProperties.Name = "grpProperties"
        Me.grpProperties.TabStop = False
        Me.grpProperties.Tag = "02290"
        '
        'lblTimeout
        '
        resources.ApplyResources(Me.lblTimeout, "lblTimeout")
        Me.lblTimeout.Name = "lblTimeout"
        Me.lblTimeout.Tag = ""
        '
        'lblMaxHitNo
        '
        resources.ApplyResources(Me.lblMaxHitNo, "lblMaxHitNo")
        Me.lblMaxHitNo.Name = "lblMaxHitNo"
        Me.lblMaxHitNo.Tag = ""
        '
        'lblPortNo
        '
        resources.ApplyResources(Me.lblPortNo, "lblPortNo")
        Me.lblPortNo.Name = "lblPortNo"
        Me.lblPortNo.Tag = ""
        '
        'txtTimeout
        '
        resources.ApplyResources(Me.txtTimeout, "txtTimeout")
        Me.txtTimeout.Name = "txtTimeout"
        Me.ToolTip1.SetToolTip(Me.txtTimeout, resources.GetString("txtTimeout.ToolTip"))
        '
        'txtMaxHitNo
        '
        resources.ApplyResources(Me.txtMaxHitNo, "txtMaxHitNo")
        Me.txtMaxHitNo.Name = "txtMaxHitNo"
        Me.ToolTip1.SetToolTip(Me.txtMaxHitNo, resources.GetString("txtMaxHitNo.ToolTip"))
        '
        'lblTimeout_Acs
        '
        resources.ApplyResources(Me.lblTimeout_Acs, "lblTimeout_Acs")
        Me.lblTimeout_Acs.Name = "lblTimeout_Acs"
        Me.lblTimeout_Acs.Tag = ""
        '
        'lblMaxHitNo_Acs
        '
        resources.ApplyResources(Me.lblMaxHitNo_Acs, "lblMaxHitNo_Acs")
        Me.lblMaxHitNo_Acs.Name = "lblMaxHitNo_Acs"
        Me.lblMaxHitNo_Acs.Tag = ""
        '
        'chkSSL
        '
        resources.ApplyResources(Me.chkSSL, "chkSSL")
        Me.chkSSL.Name = "chkSSL"
        Me.chkSSL.Tag = ""
        Me.ToolTip1.SetToolTip(Me.chkSSL, resources.GetString("chkSSL.ToolTip"))
        '
        'txtPortNo
        '
        resources.ApplyResources(Me.txtPortNo, "txtPortNo")
        Me.txtPortNo.Name = "txtPortNo"
        Me.ToolTip1.SetToolTip(Me.txtPortNo, resources.GetString("txtPortNo.ToolTip"))
        '
        'lblPortNo_Acs
        '
        resources.ApplyResources(Me.lblPortNo_Acs, "lblPortNo_Acs")
        Me.lblPortNo_Acs.Name = "lblPortNo_Acs"
        Me.lblPortNo_Acs.Tag = ""
        '
        'txtSearchRoot
        '
        resources.ApplyResources(Me.txtSearchRoot, "txtSearchRoot")
        Me.txtSearchRoot.Name = "txtSearchRoot"
        Me.ToolTip1.SetToolTip(Me.txtSearchRoot, resources.GetString("txtSearchRoot.ToolTip"))
        '
        'lblSearchRoot_Acs
        '
        resources.ApplyResources(Me.lblSearchRoot_Acs, "lblSearchRoot_Acs")
        Me.lblSearchRoot_Acs.Name = "lblSearchRoot_Acs"
        Me.lblSearchRoot_Acs.Tag = ""
        '
        'txtServerName
        '
        resources.ApplyResources(Me.txtServerName, "txtServerName")
        Me.txtServerName.Name = "txtServerName"
        Me.ToolTip1.SetToolTip(Me.txtServerName, resources.GetString("txtServerName.ToolTip"))
        '
        'lblServerName_Acs
        '
        resources.ApplyResources(Me.lblServerName_Acs, "lblServerName_Acs")
        Me.lblServerName_Acs.Name = "lblServerName_Acs"
        Me.lblServerName_Acs.Tag = ""
        '
        'txtDirName
        '
        resources.ApplyResources(Me.txtDirName, "txtDirName")
        Me.txtDirName.Name = "txtDirName"
        Me.ToolTip1.SetToolTip(Me.txtDirName, resources.GetString("txtDirName.ToolTip"))
        '
        'lblDirectoryName_Acs
        '
        resources.ApplyResources(Me.lblDirectoryName_Acs, "lblDirectoryName_Acs")
        Me.lblDirectoryName_Acs.Name = "lblDirectoryName_Acs"
        Me.lblDirectoryName_Acs.Tag = ""
        '
        'grpAuthenticationType
        '
        Me.grpAuthenticationType.Controls.Add(Me.txtConfirmPassword)
        Me.grpAuthenticationType.Controls.Add(Me.lblConfirmPassword_Acs)
        Me.grpAuthenticationType.Controls.Add(Me.txtPassword)
        Me.grpAuthenticationType.Controls.Add(Me.lblPassword_Acs)
        Me.grpAuthenticationType.Controls.Add(Me.txtUserName)
        Me.grpAuthenticationType.Controls.Add(Me.lblUserName_Acs)
        Me.grpAuthenticationType.Controls.Add(Me.txtDomainName)
        Me.grpAuthenticationType.Controls.Add(Me.lblDomainName_Acs)
        Me.grpAuthenticationType.Controls.Add(Me.optAuthenticationTypeNTLM_Acs)
        Me.grpAuthenticationType.Controls.Add(Me.optAuthenticationTypeSimple_Acs)
        Me.grpAuthenticationType.Controls.Add(Me.optAuthenticationTypeAnonymous_Acs)
        resources.ApplyResources(Me.grpAuthenticationType, "grpAuthenticationType")
        Me.grpAuthenticationType.Name = "grpAuthenticationType"
        Me.grpAuthenticationType.TabStop = False
        Me.grpAuthenticationType.Tag = "02104"
        '
        'txtConfirmPassword
        '
        resources.ApplyResources(Me.txtConfirmPassword, "txtConfirmPassword")
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        Me.ToolTip1.SetToolTip(Me.txtConfirmPassword, resources.GetString("txtConfirmPassword.ToolTip"))
        '
        'lblConfirmPassword_Acs
        '
        resources.ApplyResources(Me.lblConfirmPassword_Acs, "lblConfirmPassword_Acs")
        Me.lblConfirmPassword_Acs.Name = "lblConfirmPassword_Acs"
        Me.lblConfirmPassword_Acs.Tag = ""
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        Me.ToolTip1.SetToolTip(Me.txtPassword, resources.GetString("txtPassword.ToolTip"))
        '
        'lblPassword_Acs
        '
        resources.ApplyResources(Me.lblPassword_Acs, "lblPassword_Acs")
        Me.lblPassword_Acs.Name = "lblPassword_Acs"
        Me.lblPassword_Acs.Tag = ""
        '
        'txtUserName
        '
        resources.ApplyResources(Me.txtUserName, "txtUserName")
        Me.txtUserName.Name = "txtUserName"
        Me.ToolTip1.SetToolTip(Me.txtUserName, resources.GetString("txtUserName.ToolTip"))
        '
        'lblUserName_Acs
        '
        resources.ApplyResources(Me.lblUserName_Acs, "lblUserName_Acs")
        Me.lblUserName_Acs.Name = "lblUserName_Acs"
        Me.lblUserName_Acs.Tag = ""
        '
        'txtDomainName
        '
        resources.ApplyResources(Me.txtDomainName, "txtDomainName")
        Me.txtDomainName.Name = "txtDomainName"
        Me.ToolTip1.SetToolTip(Me.txtDomainName, resources.GetString("txtDomainName.ToolTip"))
        '
        'lblDomainName_Acs
        '
        resources.ApplyResources(Me.lblDomainName_Acs, "lblDomainName_Acs")
        Me.lblDomainName_Acs.Name = "lblDomainName_Acs"
        Me.lblDomainName_Acs.Tag = ""
        '
        'optAuthenticationTypeNTLM_Acs
        '
        resources.ApplyResources(Me.optAuthenticationTypeNTLM_Acs, "optAuthenticationTypeNTLM_Acs")
        Me.optAuthenticationTypeNTLM_Acs.Name = "optAuthenticationTypeNTLM_Acs"
        Me.optAuthenticationTypeNTLM_Acs.Tag = ""
        '
        'optAuthenticationTypeSimple_Acs
        '
        resources.ApplyResources(Me.optAuthenticationTypeSimple_Acs, "optAuthenticationTypeSimple_Acs")
        Me.optAuthenticationTypeSimple_Acs.Name = "optAuthenticationTypeSimple_Acs"
        Me.optAuthenticationTypeSimple_Acs.Tag = ""
        '
        'optAuthenticationTypeAnonymous_Acs
        '
        resources.ApplyResources(Me.optAuthenticationTypeAnonymous_Acs, "optAuthenticationTypeAnonymous_Acs")
        Me.optAuthenticationTypeAnonymous_Acs.Name = "optAuthenticationTypeAnonymous_Acs"
        Me.optAuthenticationTypeAnonymous_Acs.Tag = ""
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.lnkHelp)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.ToolTip1.SetToolTip(Me.btnOK, resources.GetString("btnOK.ToolTip"))
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.ToolTip1.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        '
        'lnkHelp
        '
        Me.lnkHelp.BackColor = System.Drawing.Color.Transparent
        Me.lnkHelp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        resources.ApplyResources(Me.lnkHelp, "lnkHelp")
        Me.lnkHelp.Name = "lnkHelp"
        Me.lnkHelp.TabStop = True
        Me.lnkHelp.Tag = "02611"
        '
        'ServerSettingDialog
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.grpProperties)
        Me.Controls.Add(Me.grpAuthenticationType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, resources.GetString("$this.HelpKeyword"))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ServerSettingDialog"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.ShowInTaskbar = False
        Me.grpProperties.ResumeLayout(False)
        Me.grpProperties.PerformLayout()
        Me.grpAuthenticationType.ResumeLayout(False)
        Me.grpAuthenticationType.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpProperties As System.Windows.Forms.GroupBox
    Friend WithEvents lblTimeout As System.Windows.Forms.Label
    Friend WithEvents lblMaxHitNo As System.Windows.Forms.Label
    Friend WithEvents lblPortNo As System.Windows.Forms.Label
    Friend WithEvents txtTimeout As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxHitNo As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeout_Acs As System.Windows.Forms.Label
    Friend WithEvents lblMaxHitNo_Acs As System.Windows.Forms.Label
    Friend WithEvents chkSSL As System.Windows.Forms.CheckBox
    Friend WithEvents txtPortNo As System.Windows.Forms.TextBox
    Friend WithEvents lblPortNo_Acs As System.Windows.Forms.Label
    Friend WithEvents txtSearchRoot As System.Windows.Forms.TextBox
    Friend WithEvents lblSearchRoot_Acs As System.Windows.Forms.Label
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents lblServerName_Acs As System.Windows.Forms.Label
    Friend WithEvents txtDirName As System.Windows.Forms.TextBox
    Friend WithEvents lblDirectoryName_Acs As System.Windows.Forms.Label
    Friend WithEvents grpAuthenticationType As System.Windows.Forms.GroupBox
    Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblConfirmPassword_Acs As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword_Acs As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName_Acs As System.Windows.Forms.Label
    Friend WithEvents txtDomainName As System.Windows.Forms.TextBox
    Friend WithEvents lblDomainName_Acs As System.Windows.Forms.Label
    Friend WithEvents optAuthenticationTypeNTLM_Acs As System.Windows.Forms.RadioButton
    Friend WithEvents optAuthenticationTypeSimple_Acs As System.Windows.Forms.RadioButton
    Friend WithEvents optAuthenticationTypeAnonymous_Acs As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lnkHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
End Namespace
