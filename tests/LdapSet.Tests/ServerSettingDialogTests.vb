''' <summary>
''' ServerSettingDialog shown modally as a caller shows it: a new entry, an edit, the checks, the
''' options and the common texts. Its controls and handlers are Friend/Private, so they are reached
''' by reflection.
''' </summary>
Public Class ServerSettingDialogTests

    ''' <summary>
    ''' The dialog's controls and handlers are nonpublic instance members, so every reflection
    ''' lookup uses these flags.
    ''' </summary>
    Private Shared ReadOnly Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
    ''' <summary>
    ''' Expected warnings are read from the library's own resources, so the tests do not depend on
    ''' their wording.
    ''' </summary>
    Private Shared ReadOnly Texts As New Resources.ResourceManager("DRADEVIO.bt.psda.Core.Library.LdapSettingV4.Resources", GetType(ServerSettingDialog).Assembly)

    ''' <summary>
    ''' Builds a new, complete table for each call, in the shape ServerData uses. PortNumber is a
    ''' string, while MaxHitNumber, Timeout and SSL are integers. Because each call is fresh, a test
    ''' can compare an edited table against an untouched copy.
    ''' </summary>
    Private Shared Function Entry(ByVal auth As String) As Hashtable
        Return New Hashtable From {{"DirName", "Main"}, {"ServerAddress", "ldap.example.local"}, {"SerchRoot", "dc=example"},
                                   {"PortNumber", "1636"}, {"MaxHitNumber", 50}, {"Timeout", 20}, {"SSL", 1}, {"Auth", auth},
                                   {"DomainName", "EXAMPLE"}, {"UserName", "admin"}, {"Password", "pw"}}
    End Function

    ''' <summary>
    ''' Each control is read through a nonpublic instance property of the same name, then cast to
    ''' the type the caller asks for.
    ''' </summary>
    Private Shared Function Ctl(Of T)(ByVal dlg As ServerSettingDialog, ByVal name As String) As T
        Return DirectCast(GetType(ServerSettingDialog).GetProperty(name, Flags).GetValue(dlg, Nothing), T)
    End Function

    'Shows the dialog modally; act runs once it is on screen, then the dialog is closed if still open
    Private Shared Function Run(ByVal dlg As ServerSettingDialog, ByVal act As Action) As DialogResult
        ' An assert that fails inside the Shown handler would be thrown from within ShowDialog's
        ' message loop. It is kept here and thrown again after the dialog returns.
        Dim failure As Exception = Nothing
        AddHandler dlg.Shown, Sub()
                                  Try
                                      act()
                                  Catch ex As Exception
                                      failure = ex
                                  End Try
                                  ' If act left the dialog open, Close ends ShowDialog, and the
                                  ' result is Cancel. The check test relies on this when it
                                  ' expects Cancel.
                                  If dlg.Visible Then dlg.Close()
                              End Sub
        ' Blocks until the dialog closes. The Shown handler runs act while it is on screen.
        Dim result As DialogResult = dlg.ShowDialog()
        If failure IsNot Nothing Then Throw failure
        Return result
    End Function

    'Clicks OK; returns the text of the warning it showed (closed at once), or Nothing
    Private Shared Function ClickOK(ByVal dlg As ServerSettingDialog) As String
        ' A warning box opened by OK blocks PerformClick. The timer ticks inside that box's loop,
        ' finds a form other than the dialog, reads its text and closes it. When OK shows no
        ' warning the click returns, the timer is disposed and Nothing comes back.
        Dim warning As String = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f IsNot dlg Then
                                           timer.Stop()
                                           warning = CStr(f.GetType().GetField("msgbox_text", Flags).GetValue(f)) 'Mono's MessageBoxForm
                                           f.Close()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        ' Blocks until any warning box has been closed by the timer.
        Ctl(Of Button)(dlg, "btnOK").PerformClick()
        timer.Dispose()
        Return warning
    End Function

    Private Shared Sub AssertShown(ByVal dlg As ServerSettingDialog, ByVal expected As Boolean, ByVal ParamArray names() As String)
        For Each name As String In names
            ' The control name is the failure message, so a failing assert names the box.
            Assert.True(Ctl(Of Control)(dlg, name).Visible = expected, name)
        Next
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Flattens the control tree depth first: each control, then all of its descendants.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    <Fact>
    Public Sub NewEntry_ShowsDefaultsAndTexts_OKReturnsTheTable()
        Dim dlg As New ServerSettingDialog
        Dim result As DialogResult = Run(dlg, Sub()
            ' A new entry shows port 389, 100 maximum hits and a 30 timeout. Anonymous is
            ' selected, so all credential fields are hidden.
            Assert.Equal({"389", "100", "30"}, {"txtPortNo", "txtMaxHitNo", "txtTimeout"}.Select(Function(n) Ctl(Of TextBox)(dlg, n).Text))
            Assert.True(Ctl(Of RadioButton)(dlg, "optAuthenticationTypeAnonymous_Acs").Checked)
            AssertShown(dlg, False, "txtDomainName", "txtUserName", "txtPassword", "txtConfirmPassword", "lblPassword_Acs")
            'CCommonUI: title, texts with colon and required mark, a tooltip on every box, button and option
            Assert.Equal("LDAP Server Settings", dlg.Text)
            Assert.Equal("Directory name*:", Ctl(Of Label)(dlg, "lblDirectoryName_Acs").Text)
            Assert.Equal("Search root:", Ctl(Of Label)(dlg, "lblSearchRoot_Acs").Text)
            Dim tips As ToolTip = Ctl(Of ToolTip)(dlg, "ToolTip1")
            ' Every control except panels and text boxes has a text. Every text box, button, check
            ' box and option has a tooltip.
            For Each c As Control In AllControls(dlg)
                If Not TypeOf c Is Panel AndAlso Not TypeOf c Is TextBox Then Assert.False(String.IsNullOrEmpty(c.Text), c.Name)
                If TypeOf c Is TextBox OrElse TypeOf c Is ButtonBase Then Assert.False(String.IsNullOrEmpty(tips.GetToolTip(c)), c.Name)
            Next
            ' Only the two required names are filled. With the defaults, OK shows no warning.
            Ctl(Of TextBox)(dlg, "txtDirName").Text = "Main"
            Ctl(Of TextBox)(dlg, "txtServerName").Text = "ldap.example.local"
            Assert.Null(ClickOK(dlg))
        End Sub)

        Assert.Equal(DialogResult.OK, result)
        Dim table As Hashtable = dlg.ServerData
        ' Empty fields come back as empty strings, and anonymous stores no credentials.
        Assert.Equal({"Main", "ldap.example.local", "", "389", "Anonymous", "", "", ""},
                     {"DirName", "ServerAddress", "SerchRoot", "PortNumber", "Auth", "DomainName", "UserName", "Password"}.Select(Function(k) CStr(table(k))))
        ' The numbers are stored as integers. SSL is 0 because the box was left unchecked.
        Assert.Equal({100, 30, 0}, {"MaxHitNumber", "Timeout", "SSL"}.Select(Function(k) CInt(table(k))))
    End Sub

    <Theory>
    <InlineData("Anonymous")>
    <InlineData("Simple")>
    <InlineData("NTLM")>
    Public Sub Edit_LoadsEachAuthenticationType(ByVal auth As String)
        ' The same entry is loaded under each authentication type.
        Dim dlg As New ServerSettingDialog With {.ServerData = Entry(auth)}
        Run(dlg, Sub()
            Assert.Equal({"Main", "ldap.example.local", "dc=example", "1636", "50", "20"},
                         {"txtDirName", "txtServerName", "txtSearchRoot", "txtPortNo", "txtMaxHitNo", "txtTimeout"}.Select(Function(n) Ctl(Of TextBox)(dlg, n).Text))
            Assert.True(Ctl(Of CheckBox)(dlg, "chkSSL").Checked)
            Assert.True(Ctl(Of RadioButton)(dlg, "optAuthenticationType" & auth & "_Acs").Checked)
            ' The domain is shown only for NTLM. User and password fields are shown for Simple and
            ' NTLM.
            AssertShown(dlg, auth = "NTLM", "lblDomainName_Acs", "txtDomainName")
            AssertShown(dlg, auth <> "Anonymous", "lblUserName_Acs", "txtUserName", "txtPassword", "txtConfirmPassword")
            If auth <> "Anonymous" Then
                ' The confirm box is filled with the stored password, so an unchanged edit passes
                ' the match check.
                Assert.Equal({If(auth = "NTLM", "EXAMPLE", ""), "admin", "pw", "pw"},
                             {"txtDomainName", "txtUserName", "txtPassword", "txtConfirmPassword"}.Select(Function(n) Ctl(Of TextBox)(dlg, n).Text))
            End If
        End Sub)
    End Sub

    ''' <summary>
    ''' The limits can be read from the cases. A port of 6 characters fails on length and 65536
    ''' fails on value, while 65535 is accepted. Maximum hits fail at 5 characters, at 0 and at -1,
    ''' while 9999 is accepted. Timeout fails at 4 characters and at 121, while 120 is accepted. The
    ''' domain is required only under NTLM.
    ''' </summary>
    <Theory>
    <InlineData("Simple", "txtDirName", "", "ERROR_NOINPUT")>
    <InlineData("Simple", "txtServerName", "", "ERROR_NOINPUT")>
    <InlineData("Simple", "txtPortNo", "", "ERROR_NOINPUT")>
    <InlineData("Simple", "txtPortNo", "123456", "ERROR_STRLEN")>
    <InlineData("Simple", "txtPortNo", "38a", "ERROR_INT")>
    <InlineData("Simple", "txtPortNo", "65536", "ERROR_INT")>
    <InlineData("Simple", "txtMaxHitNo", "", "ERROR_NOINPUT")>
    <InlineData("Simple", "txtMaxHitNo", "10000", "ERROR_STRLEN")>
    <InlineData("Simple", "txtMaxHitNo", "-1", "ERROR_INT")>
    <InlineData("Simple", "txtMaxHitNo", "0", "ERROR_INT")>
    <InlineData("Simple", "txtTimeout", "", "ERROR_NOINPUT")>
    <InlineData("Simple", "txtTimeout", "1000", "ERROR_STRLEN")>
    <InlineData("Simple", "txtTimeout", "1x", "ERROR_INT")>
    <InlineData("Simple", "txtTimeout", "121", "ERROR_INT")>
    <InlineData("NTLM", "txtDomainName", "", "ERROR_NOINPUT")>
    <InlineData("Simple", "txtConfirmPassword", "other", "ERROR_MATCHPASSWORD")>
    Public Sub OK_EachCheckWarnsAndKeepsTheDialogOpen(ByVal auth As String, ByVal box As String, ByVal value As String, ByVal message As String)
        Dim table As Hashtable = Entry(auth)
        Dim dlg As New ServerSettingDialog With {.ServerData = table}
        Dim result As DialogResult = Run(dlg, Sub()
            Dim closing As Boolean = False
            ' A failed check must not start closing the dialog.
            AddHandler dlg.FormClosing, Sub() closing = True
            Ctl(Of TextBox)(dlg, box).Text = value
            ' Each case checks that the warning shown is exactly the resource text for that check.
            Assert.Equal(Texts.GetString(message), ClickOK(dlg))
            Assert.False(closing)
            ' DialogResult stays None, which keeps the modal dialog open after the warning.
            Assert.Equal(DialogResult.None, dlg.DialogResult)
        End Sub)
        Assert.Equal(DialogResult.Cancel, result)
        ' A rejected OK leaves the caller's table untouched. Both tables are sorted by key,
        ' because a Hashtable's order is not fixed.
        Assert.Equal(Entry(auth).Cast(Of DictionaryEntry).OrderBy(Function(e) e.Key), table.Cast(Of DictionaryEntry).OrderBy(Function(e) e.Key))
    End Sub

    <Fact>
    Public Sub SSLSetsThePort_OptionsShowTheirFields()
        Dim dlg As New ServerSettingDialog
        Run(dlg, Sub()
            Dim ssl As CheckBox = Ctl(Of CheckBox)(dlg, "chkSSL")
            ssl.Checked = True
            ' Checking SSL sets the port to 636, and unchecking it sets 389 again.
            Assert.Equal("636", Ctl(Of TextBox)(dlg, "txtPortNo").Text)
            ssl.Checked = False
            Assert.Equal("389", Ctl(Of TextBox)(dlg, "txtPortNo").Text)
            ' NTLM shows every credential field. Simple hides only the domain. Anonymous hides
            ' them all.
            Ctl(Of RadioButton)(dlg, "optAuthenticationTypeNTLM_Acs").Checked = True
            AssertShown(dlg, True, "txtDomainName", "txtUserName", "txtPassword", "txtConfirmPassword")
            Ctl(Of RadioButton)(dlg, "optAuthenticationTypeSimple_Acs").Checked = True
            AssertShown(dlg, False, "lblDomainName_Acs", "txtDomainName")
            AssertShown(dlg, True, "txtUserName", "txtPassword", "txtConfirmPassword")
            Ctl(Of RadioButton)(dlg, "optAuthenticationTypeAnonymous_Acs").Checked = True
            AssertShown(dlg, False, "txtDomainName", "txtUserName", "txtPassword", "txtConfirmPassword")
        End Sub)
    End Sub

    <Fact>
    Public Sub OK_WritesTheEditedTableInPlace()
        Dim table As Hashtable = Entry("NTLM")
        Dim dlg As New ServerSettingDialog With {.ServerData = table}
        Dim result As DialogResult = Run(dlg, Sub()
            ' Switching from NTLM to Simple clears DomainName in the saved table. The user name is
            ' kept.
            Ctl(Of RadioButton)(dlg, "optAuthenticationTypeSimple_Acs").Checked = True
            Ctl(Of TextBox)(dlg, "txtPortNo").Text = "65535"
            Ctl(Of TextBox)(dlg, "txtMaxHitNo").Text = "9999"
            Ctl(Of TextBox)(dlg, "txtTimeout").Text = "120"
            Ctl(Of TextBox)(dlg, "txtPassword").Text = "new"
            Ctl(Of TextBox)(dlg, "txtConfirmPassword").Text = "new"
            ' These values sit exactly on the upper limits that the check test rejects one step
            ' above.
            Assert.Null(ClickOK(dlg))
        End Sub)
        Assert.Equal(DialogResult.OK, result)
        ' OK writes into the Hashtable the caller passed in rather than into a new one.
        Assert.Same(table, dlg.ServerData)
        Assert.Equal({"65535", "Simple", "", "admin", "new"}, {"PortNumber", "Auth", "DomainName", "UserName", "Password"}.Select(Function(k) CStr(table(k))))
        ' MaxHitNumber and Timeout are stored as integers, not as the text typed. SSL stays 1 from
        ' the entry.
        Assert.Equal(New Object() {9999, 120, 1}, {table("MaxHitNumber"), table("Timeout"), table("SSL")})
    End Sub

End Class
