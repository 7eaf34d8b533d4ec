''' <summary>
''' The group jobs, driven through RegistGroupListForm as the program opens it. Modal dialogs
''' (the edit dialog and the message box) are answered by a timer.
''' </summary>
Public Class RegistGroupListFormTests
    Implements IDisposable

    ''' <summary>
    ''' Recreated for each test by the constructor, so every test starts from the same two groups.
    ''' </summary>
    Private m_Form As RegistGroupListForm

    ''' <summary>
    ''' The list is assigned through the CMyApp setter, which saves it. A second CMyApp then loads
    ''' it back, so the form shows the groups as the program would read them at start: Office, the
    ''' default, then Lab.
    ''' </summary>
    Public Sub New()
        MainModule.MyApp = New CMyApp
        MainModule.MyApp.RegistGroupList = New CRegistGroupList From {
            New CRegistGroup With {.GroupName = "Office", .IsDefault = True},
            New CRegistGroup With {.GroupName = "Lab"}}
        MainModule.MyApp = New CMyApp
        m_Form = New RegistGroupListForm
        m_Form.Show()
        ' Processes the pending messages so the grid is filled before a test reads it.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Close()
        m_Form.Dispose()
    End Sub

    ''' <summary>
    ''' Finds the control by name anywhere under the form and takes the first match. It throws if no
    ''' control has that name.
    ''' </summary>
    Private Function Ctl(Of T As Control)(name As String) As T
        Return DirectCast(m_Form.Controls.Find(name, True)(0), T)
    End Function

    Private ReadOnly Property Grid As DataGridView
        Get
            Return Ctl(Of DataGridView)("GroupList")
        End Get
    End Property

    ''' <summary>
    ''' Cell 1 holds the shown name, with " (*)" after the default group, as the list test expects.
    ''' </summary>
    Private Function Names() As String()
        Return Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
    End Function

    ''' <summary>Answers the next modal window with the given action.</summary>
    Private Shared Sub Answer(action As Action(Of Form))
        ' The timer ticks inside the message loop of whatever modal window is open. That is how
        ' the action reaches a dialog while PerformClick is still blocked in ShowDialog.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f.Modal Then
                                           ' Stopped before the action runs, so one call answers
                                           ' exactly one window.
                                           timer.Stop()
                                           action(f)
                                           Exit Sub
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Types the name and then presses OK or Cancel. Only FEditGroup's OK handler writes the name
    ''' into the group, so Cancel leaves the group unchanged.
    ''' </summary>
    Private Shared Sub EditDialog(name As String, result As DialogResult)
        Answer(Sub(f)
                   f.Controls.Find("txtGroupName", True)(0).Text = name
                   DirectCast(f.Controls.Find(If(result = DialogResult.OK, "btnOK", "btnCancel"), True)(0), Button).PerformClick()
               End Sub)
    End Sub

    ''' <summary>Selects rows as a user does, then lets the form refresh its buttons.</summary>
    Private Sub SelectRows(ParamArray indexes() As Integer)
        ' Called with no indexes, this leaves no row selected, which is the case the button test
        ' checks last.
        Grid.ClearSelection()
        For Each index As Integer In indexes
            Grid.Rows(index).Selected = True
        Next
        ' Calls the form's nonpublic refresh method directly, so the enabled states are recomputed
        ' before the asserts read them.
        m_Form.GetType().GetMethod("updateButtonEnableDisable", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(m_Form, Nothing)
    End Sub

    <Fact>
    Public Sub TheStartEndsOnOkAndTheNextStartShowsTheList()
        ' The window from the constructor is closed so the only visible list is the one Main
        ' opens.
        m_Form.Close()
        Dim pressed As Boolean = False
        Dim leftOpen As Boolean = False
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' Waits until Main's modal list is on screen. Ticks before that
                                   ' find nothing and return.
                                   Dim f = Application.OpenForms.OfType(Of RegistGroupListForm)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Exit Sub
                                   ' A second tick that still finds the list open means OK did not
                                   ' close it.
                                   If pressed Then
                                       ' OK left the list open: close it so that Main returns, and fail.
                                       timer.Stop()
                                       leftOpen = True
                                       f.Close()
                                       Exit Sub
                                   End If
                                   pressed = True
                                   ' Pointing m_Form at Main's window makes SelectRows and Ctl act
                                   ' on that form.
                                   m_Form = f
                                   SelectRows(1)
                                   Ctl(Of Button)("btnSetDefault").PerformClick()
                                   Ctl(Of Button)("btnOK").PerformClick()
                               End Sub
        timer.Start()
        ' Main blocks in ShowDialog until the list closes, either by OK or by the tick above.
        MainModule.Main()
        timer.Stop()
        Assert.True(pressed)
        Assert.False(leftOpen, "OK did not close the group list")
        ' A fresh CMyApp reloads from the registry, so this checks what OK saved: Lab, row 1, is
        ' now the default.
        MainModule.MyApp = New CMyApp
        Assert.Equal({False, True}, MainModule.MyApp.RegistGroupList.Select(Function(g) g.IsDefault).ToArray())
    End Sub

    <Fact>
    Public Sub ListShowsNumbersNamesDefaultMarkAndCount()
        Assert.Equal({"Office (*)", "Lab"}, Names())
        ' Row numbers are counted from 1, not from the list index.
        Assert.Equal({1, 2}, Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells(0).Value)).ToArray())
        Assert.Equal("Groups: 2", Ctl(Of Label)("lblCount").Text)
        Assert.Equal("Registration groups:", Ctl(Of Label)("lblGroupListHeader").Text)
    End Sub

    <Fact>
    Public Sub AddSavesOnOkAndAddsNothingOnCancel()
        ' The answer is set up before the click, because the click blocks until the edit dialog
        ' closes.
        EditDialog("Sales", DialogResult.Cancel)
        Ctl(Of Button)("btnAppend").PerformClick()
        Assert.Equal(2, Grid.Rows.Count)

        EditDialog("Sales", DialogResult.OK)
        Ctl(Of Button)("btnAppend").PerformClick()
        Assert.Equal({"Office (*)", "Lab", "Sales"}, Names())
        Assert.True(Grid.Rows(2).Selected)
        ' Load reads the registry, so an OK on the add dialog is saved at once, without the list's
        ' OK.
        Assert.Equal({"Office", "Lab", "Sales"}, CRegistGroupList.Load().Select(Function(g) g.GroupName).ToArray())
    End Sub

    <Fact>
    Public Sub EditRenamesOnOkAndKeepsTheGroupOnCancel()
        SelectRows(0)
        EditDialog("Head office", DialogResult.Cancel)
        Ctl(Of Button)("btnEdit").PerformClick()
        ' After Cancel the group in the shared list still has its old name.
        Assert.Equal("Office", MainModule.MyApp.RegistGroupList(0).GroupName)

        EditDialog("Head office", DialogResult.OK)
        Ctl(Of Button)("btnEdit").PerformClick()
        Assert.Equal({"Head office (*)", "Lab"}, Names())
        ' The default mark stays with the renamed group, and the new name is already saved.
        Assert.Equal("Head office", CRegistGroupList.Load()(0).GroupName)
    End Sub

    <Fact>
    Public Sub DeleteAsksAndOkHandsTheListBack()
        SelectRows(1)
        ' Setting DialogResult closes the modal message box with that answer. No keeps both rows.
        Answer(Sub(f) f.DialogResult = DialogResult.No)
        Ctl(Of Button)("btnDelete").PerformClick()
        Assert.Equal(2, Grid.Rows.Count)

        Answer(Sub(f) f.DialogResult = DialogResult.Yes)
        Ctl(Of Button)("btnDelete").PerformClick()
        Assert.Equal({"Office (*)"}, Names())
        ' Yes removes the row on screen, but the registry still holds both groups until the list's
        ' OK.
        Assert.Equal(2, CRegistGroupList.Load().Count)

        ' OK hands the list to the CMyApp setter, which saves it, so a fresh load sees only
        ' Office.
        Ctl(Of Button)("btnOK").PerformClick()
        MainModule.MyApp = New CMyApp
        Assert.Equal({"Office"}, MainModule.MyApp.RegistGroupList.Select(Function(g) g.GroupName).ToArray())
    End Sub

    <Fact>
    Public Sub SetDefaultLeavesExactlyOneDefaultAndKeepsItAfterOk()
        SelectRows(1)
        ' Lab becomes the default, Office loses its mark, and the selection stays on Lab.
        Ctl(Of Button)("btnSetDefault").PerformClick()
        Assert.Equal({"Office", "Lab (*)"}, Names())
        Assert.True(Grid.Rows(1).Selected)
        Ctl(Of Button)("btnOK").PerformClick()
        ' Set default is saved only by the list's OK. Load then reads Office as not default and
        ' Lab as default.
        Assert.Equal({False, True}, CRegistGroupList.Load().Select(Function(g) g.IsDefault).ToArray())
    End Sub

    <Fact>
    Public Sub ButtonsAndMenuFollowTheSelection()
        Dim b = Function(n As String) Ctl(Of Button)(n).Enabled
        ' With only row 0 selected, edit is on. Delete and set default are off because row 0 is
        ' the default group, and the menu's delete item follows the same rule.
        SelectRows(0)
        Assert.Equal({True, True, False, False}, {b("btnAppend"), b("btnEdit"), b("btnDelete"), b("btnSetDefault")})
        Assert.False(DirectCast(Grid.ContextMenuStrip.Items("DeleteMenuItem"), ToolStripMenuItem).Enabled)

        ' With two rows selected, or with none, only append stays enabled.
        SelectRows(0, 1)
        Assert.Equal({True, False, False, False}, {b("btnAppend"), b("btnEdit"), b("btnDelete"), b("btnSetDefault")})

        SelectRows()
        Assert.Equal({True, False, False, False}, {b("btnAppend"), b("btnEdit"), b("btnDelete"), b("btnSetDefault")})
    End Sub

    <Fact>
    Public Sub AddIsDisabledAtOneHundredGroups()
        m_Form.Close()
        Dim list As New CRegistGroupList
        For i As Integer = 1 To 100
            list.Add(New CRegistGroup With {.GroupName = "G" & i})
        Next
        ' The setter saves the hundred groups, and the new form reads them from MyApp.
        MainModule.MyApp.RegistGroupList = list
        Using form As New RegistGroupListForm
            form.Show()
            ' At 100 groups both the append button and the append menu item are disabled.
            Assert.False(DirectCast(form.Controls.Find("btnAppend", True)(0), Button).Enabled)
            Assert.False(DirectCast(form.Controls.Find("GroupList", True)(0), DataGridView).ContextMenuStrip.Items("AppendMenuItem").Enabled)
        End Using
    End Sub
End Class
