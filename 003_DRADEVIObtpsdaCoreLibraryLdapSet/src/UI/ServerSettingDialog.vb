' Implements a modal dialog that adds or edits one directory-server entry held in a Hashtable of
' string keys. On load, updateUI reads the table into the controls, or fills defaults when no
' table was supplied. On OK, chkData validates the fields before updateData writes them back, so
' invalid input keeps the dialog open. The SSL check box and the three authentication radio
' buttons change the port text and which credential fields are visible. Those visibility states
' then decide which fields chkData checks.
Imports DRADEVIO.bt.psda.Core.Library.LdapSettingV4.Utility

Namespace UI
Public Class ServerSettingDialog

    ''' <summary>ServerData</summary>
    Public Property ServerData() As Hashtable
        Get
            Return (m_ServerData)
        End Get
        Set(ByVal Value As Hashtable)
            ' The caller's table is kept by reference, so updateData later changes the caller's
            ' own Hashtable in place rather than a copy.
            m_ServerData = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing selects new-entry mode in updateUI, and updateData creates a fresh table on OK;
    ''' otherwise the table is edited.
    ''' </summary>
    Private m_ServerData As Hashtable

#Region "Form Control"
    ''' <summary>Initial Form</summary>
    Private Sub ServerSettingDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'Common initialize
        UIUtility.CCommonUI.InitFormCommonUi(Me, ToolTip1)

        'Init Control
        UIUtility.CCommonUI.InitLabel(New Control() {lblDirectoryName_Acs, lblServerName_Acs, _
                                            lblSearchRoot_Acs, lblPortNo_Acs, lblMaxHitNo_Acs, lblTimeout_Acs, _
                                            lblDomainName_Acs, lblUserName_Acs, lblPassword_Acs, lblConfirmPassword_Acs}, _
                            New Control() {lblDirectoryName_Acs, lblServerName_Acs, lblPortNo_Acs, _
                                            lblDomainName_Acs, lblMaxHitNo_Acs, lblTimeout_Acs})

        'Init form
        initUI()
        ' Runs after the common and label setup so that values and visibility set here are not
        ' reset by that setup.
        updateUI()

    End Sub

    'Initial Form
    Private Sub initUI()

    End Sub

    'Load Data
    Private Sub updateUI()

        ' New entry: fills the defaults 389 for the port, 100 for the hit limit and 30 seconds for
        ' the timeout, selects anonymous and hides every credential field.
        If (m_ServerData Is Nothing) Then
            txtPortNo.Text = "389"
            txtMaxHitNo.Text = "100"
            txtTimeout.Text = "30"

            optAuthenticationTypeAnonymous_Acs.Checked = True

            lblDomainName_Acs.Visible = False
            txtDomainName.Visible = False
            lblUserName_Acs.Visible = False
            txtUserName.Visible = False
            lblPassword_Acs.Visible = False
            txtPassword.Visible = False
            lblConfirmPassword_Acs.Visible = False
            txtConfirmPassword.Visible = False
        Else '* Edit mode
            'Directory name
            txtDirName.Text = getValueAsString("DirName")
            'Server name
            txtServerName.Text = getValueAsString("ServerAddress")
            'Search root
            txtSearchRoot.Text = getValueAsString("SerchRoot")
            'Max hit number
            txtMaxHitNo.Text = getValueAsString("MaxHitNumber")
            'Timeout
            txtTimeout.Text = getValueAsString("Timeout")
            'SSL
            If "1".Equals(getValueAsString("SSL")) Then
                ' Setting Checked raises chkSSL_CheckedChanged when the value changes, which
                ' overwrites the port text; the stored port is loaded below, after this, so it
                ' wins.
                chkSSL.Checked = True
            Else
                chkSSL.Checked = False
            End If
            'Port number
            txtPortNo.Text = getValueAsString("PortNumber")

            ' An Auth value other than the three names matches no Case, leaving the radio buttons
            ' and visibility as the designer set them.
            Dim strAuthentication As String
            strAuthentication = getValueAsString("Auth")
            'Check Type
            Select Case strAuthentication
                Case "Anonymous"
                    ' Changing Checked also raises the matching CheckedChanged handler, which sets
                    ' the same visibility again.
                    optAuthenticationTypeAnonymous_Acs.Checked = True

                    lblDomainName_Acs.Visible = False
                    txtDomainName.Visible = False
                    lblUserName_Acs.Visible = False
                    txtUserName.Visible = False
                    lblPassword_Acs.Visible = False
                    txtPassword.Visible = False
                    lblConfirmPassword_Acs.Visible = False
                    txtConfirmPassword.Visible = False

                Case "Simple"
                    optAuthenticationTypeSimple_Acs.Checked = True

                    lblDomainName_Acs.Visible = False
                    txtDomainName.Visible = False

                    ' The stored password fills both password boxes, so an unchanged entry passes
                    ' the match check in chkData.
                    txtUserName.Text = getValueAsString("UserName")
                    txtPassword.Text = getValueAsString("Password")
                    txtConfirmPassword.Text = getValueAsString("Password")

                Case "NTLM"
                    optAuthenticationTypeNTLM_Acs.Checked = True

                    txtDomainName.Text = getValueAsString("DomainName")
                    txtUserName.Text = getValueAsString("UserName")
                    txtPassword.Text = getValueAsString("Password")
                    txtConfirmPassword.Text = getValueAsString("Password")
            End Select
        End If

    End Sub

    'Update Data
    Private Sub updateData()

        ' Only reached after chkData returns True, so the Convert.ToInt32 calls below get digit
        ' strings already range-checked.
        If (m_ServerData Is Nothing) Then
            m_ServerData = New Hashtable
        End If
        'Directory name
        m_ServerData.Item("DirName") = txtDirName.Text
        'Server name
        m_ServerData.Item("ServerAddress") = txtServerName.Text
        'Search root
        m_ServerData.Item("SerchRoot") = txtSearchRoot.Text
        'Port number
        m_ServerData.Item("PortNumber") = txtPortNo.Text
        'Max hit number
        m_ServerData.Item("MaxHitNumber") = Convert.ToInt32(txtMaxHitNo.Text)
        'Timeout
        m_ServerData.Item("Timeout") = Convert.ToInt32(txtTimeout.Text)
        'SSL
        If chkSSL.Checked Then
            ' Stored as the integer 1, which Convert.ToString turns into "1", the form updateUI
            ' compares against.
            m_ServerData.Item("SSL") = 1
        Else
            m_ServerData.Item("SSL") = 0
        End If

        ' Fields that do not apply to the chosen type are stored as empty strings, so an earlier
        ' user name or password is cleared when switching to anonymous.
        If optAuthenticationTypeAnonymous_Acs.Checked Then
            m_ServerData.Item("Auth") = "Anonymous"
            m_ServerData.Item("DomainName") = ""
            m_ServerData.Item("UserName") = ""
            m_ServerData.Item("Password") = ""
        ElseIf optAuthenticationTypeSimple_Acs.Checked Then
            m_ServerData.Item("Auth") = "Simple"
            m_ServerData.Item("DomainName") = ""
            m_ServerData.Item("UserName") = txtUserName.Text
            m_ServerData.Item("Password") = txtPassword.Text
        Else
            m_ServerData.Item("Auth") = "NTLM"
            m_ServerData.Item("DomainName") = txtDomainName.Text
            m_ServerData.Item("UserName") = txtUserName.Text
            m_ServerData.Item("Password") = txtPassword.Text
        End If
    End Sub

    'Get Value
    Private Function getValueAsString(ByVal key As String) As String
        ' Hashtable returns Nothing for a missing key, and Convert.ToString of Nothing gives an
        ' empty string, so absent keys show as blank text. The table must not be Nothing, which
        ' holds because only the edit branch calls this.
        Return (Convert.ToString(m_ServerData.Item(key)))
    End Function

#End Region

#Region "[CheckBox CheckedChanged Event Handlers]"
    Private Sub chkSSL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSSL.CheckedChanged
        If chkSSL.Checked Then
            ' Switches between the port numbers LDAP uses over SSL (636) and without SSL (389),
            ' replacing whatever port was typed.
            txtPortNo.Text = "636"
        Else
            txtPortNo.Text = "389"
        End If
    End Sub
#End Region

#Region "[RadioButton CheckedChanged Event Handlers]"
    Private Sub optAuthenticationTypeAnonymous_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAuthenticationTypeAnonymous_Acs.CheckedChanged
        ' Anonymous binding needs no credentials, so every credential label and box is hidden;
        ' hidden boxes are then skipped by chkData.
        lblDomainName_Acs.Visible = False
        txtDomainName.Visible = False
        lblUserName_Acs.Visible = False
        txtUserName.Visible = False
        lblPassword_Acs.Visible = False
        txtPassword.Visible = False
        lblConfirmPassword_Acs.Visible = False
        txtConfirmPassword.Visible = False
    End Sub
    Private Sub optAuthenticationTypeSimple_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAuthenticationTypeSimple_Acs.CheckedChanged
        ' Simple binding shows the user name and password pair but keeps the domain hidden, so the
        ' domain check in chkData is skipped.
        lblDomainName_Acs.Visible = False
        txtDomainName.Visible = False
        lblUserName_Acs.Visible = True
        txtUserName.Visible = True
        lblPassword_Acs.Visible = True
        txtPassword.Visible = True
        lblConfirmPassword_Acs.Visible = True
        txtConfirmPassword.Visible = True
    End Sub
    Private Sub optAuthenticationTypeNTLM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAuthenticationTypeNTLM_Acs.CheckedChanged
        ' Only NTLM shows the domain field, which makes it required in chkData.
        lblDomainName_Acs.Visible = True
        txtDomainName.Visible = True
        lblUserName_Acs.Visible = True
        txtUserName.Visible = True
        lblPassword_Acs.Visible = True
        txtPassword.Visible = True
        lblConfirmPassword_Acs.Visible = True
        txtConfirmPassword.Visible = True
    End Sub
#End Region

#Region "Button"
    'OK button clciked
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' btnOK has no DialogResult of its own (under Mono a button's DialogResult closes the form
        ' before this runs), so the dialog stays open until the fields pass the checks.
        If chkData() = False Then
            ' Resetting to None cancels any close the click would otherwise cause, so the user can
            ' correct the focused field.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Return
        End If
        'Update Data
        updateData()
        'Ok Dialog Result
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
#End Region

#Region "Check Data"
    'Check Data
    Private Function chkData() As Boolean
        ' Filled by CheckUtl.chkNumeric to say which check failed; each Select Case below maps it
        ' to a warning text.
        Dim eChkError As CheckUtl.EChkErrorCode

        ' Checks run in field order and stop at the first failure, focusing that field so only one
        ' warning appears at a time.
        If txtDirName.Text = "" Then
            txtDirName.Focus()
            Warning(Me, My.Resources.ERROR_NOINPUT) '11004	入力されていません。
            Return (False)
        End If

        If txtServerName.Text = "" Then
            txtServerName.Focus()
            Warning(Me, My.Resources.ERROR_NOINPUT) '11004	入力されていません。
            Return (False)
        End If

        ' Required, at most 5 characters and numeric; passing this makes the CInt below safe for
        ' the range check.
        If CheckUtl.chkNumeric(txtPortNo.Text, True, 5, eChkError) = False Then
            txtPortNo.Focus()
            Select Case eChkError
                Case CheckUtl.EChkErrorCode.NECESSARY
                    Warning(Me, My.Resources.ERROR_NOINPUT) '11004	入力されていません。
                Case CheckUtl.EChkErrorCode.MAX_LENGTH
                    Warning(Me, My.Resources.ERROR_STRLEN) '11028	指定文字数を超えています。
                Case CheckUtl.EChkErrorCode.NUMERIC
                    Warning(Me, My.Resources.ERROR_INT) '11080	入力されているデータが整数ではありません。
            End Select
            Return (False)
        End If

        ' A 5-digit value can still fall outside the valid ports, for example "65536" or "0", so
        ' this range check is needed; it reuses the integer warning text.
        If CInt(txtPortNo.Text) < 1 Or CInt(txtPortNo.Text) > 65535 Then
            txtPortNo.Focus()
            Warning(Me, My.Resources.ERROR_INT) '11080	入力されているデータが整数ではありません。
            Return (False)
        End If

        ' The hit limit allows at most 4 digits, matching the upper bound 9999 checked next; "0"
        ' passes here but fails the range.
        If CheckUtl.chkNumeric(txtMaxHitNo.Text, True, 4, eChkError) = False Then
            txtMaxHitNo.Focus()
            Select Case eChkError
                Case CheckUtl.EChkErrorCode.NECESSARY
                    Warning(Me, My.Resources.ERROR_NOINPUT) '11004	入力されていません。
                Case CheckUtl.EChkErrorCode.MAX_LENGTH
                    Warning(Me, My.Resources.ERROR_STRLEN) '11028	指定文字数を超えています。
                Case CheckUtl.EChkErrorCode.NUMERIC
                    Warning(Me, My.Resources.ERROR_INT) '11080	入力されているデータが整数ではありません。
            End Select
            Return (False)
        End If

        If CInt(txtMaxHitNo.Text) < 1 Or CInt(txtMaxHitNo.Text) > 9999 Then
            txtMaxHitNo.Focus()
            Warning(Me, My.Resources.ERROR_INT) '11080	入力されているデータが整数ではありません。
            Return (False)
        End If

        ' The timeout allows 3 digits, but the range check below caps it at 120, so "121" or "999"
        ' is rejected there.
        If CheckUtl.chkNumeric(txtTimeout.Text, True, 3, eChkError) = False Then
            txtTimeout.Focus()
            Select Case eChkError
                Case CheckUtl.EChkErrorCode.NECESSARY
                    Warning(Me, My.Resources.ERROR_NOINPUT) '11004	入力されていません。
                Case CheckUtl.EChkErrorCode.MAX_LENGTH
                    Warning(Me, My.Resources.ERROR_STRLEN) '11028	指定文字数を超えています。
                Case CheckUtl.EChkErrorCode.NUMERIC
                    Warning(Me, My.Resources.ERROR_INT) '11080	入力されているデータが整数ではありません。
            End Select
            Return (False)
        End If

        If CInt(txtTimeout.Text) < 1 Or CInt(txtTimeout.Text) > 120 Then
            txtTimeout.Focus()
            Warning(Me, My.Resources.ERROR_INT) '11080	入力されているデータが整数ではありません。
            Return (False)
        End If
        ' Visibility stands in for the NTLM selection: the domain is required only while its box
        ' is shown.
        If txtDomainName.Visible = True AndAlso txtDomainName.Text = "" Then
            txtDomainName.Focus()
            Warning(Me, My.Resources.ERROR_NOINPUT) '11004	入力されていません。
            Return (False)
        End If
        ' User name is not checked for emptiness; only the two password boxes must match, and only
        ' when they are shown.
        If txtPassword.Visible = True Then
            If txtPassword.Text <> txtConfirmPassword.Text Then
                txtPassword.Focus()
                Warning(Me, My.Resources.ERROR_MATCHPASSWORD) '11048	パスワードが一致しません。
                Return (False)
            End If
        End If
        Return (True)
    End Function
#End Region

#Region "Show Dialog"
    'Show Question Dialog
    Friend Shared Function Question(ByVal objParentForm As System.Windows.Forms.Form, _
                        ByVal strMessage As String) As System.Windows.Forms.DialogResult
        ' Unlike Warning and Information, the owner is the parent form's Owner rather than the
        ' form passed in.
        Return MessageBox.Show(objParentForm.Owner, strMessage, _
                Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
    End Function

    'Show Warning Dialog
    Friend Shared Sub Warning(ByVal objParentForm As System.Windows.Forms.Form, _
                       ByVal strMessage As String)
        ' Shows the text with the application product name as caption and a single OK button;
        ' chkData calls this for each validation failure.
        MessageBox.Show(objParentForm, strMessage, _
                Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    'Show Infomation Dialog
    Friend Shared Sub Information(ByVal objParentForm As System.Windows.Forms.Form, _
                                  ByVal strMessage As String)
        ' Same layout as Warning but with the information icon.
        MessageBox.Show(objParentForm, strMessage, _
                Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
    End Sub
#End Region

End Class
End Namespace
