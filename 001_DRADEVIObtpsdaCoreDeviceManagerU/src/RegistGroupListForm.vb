''' <summary>
''' Lets the user list, add, rename, delete and choose the default among the registration groups in
''' m_GroupList, which is taken from MainModule.MyApp on load and handed back when OK is clicked.
''' Each grid row carries its CRegistGroup object in Tag, so every handler reaches the selected
''' groups through the rows rather than by index into the list. updateList rebuilds the grid from
''' the list. updateButtonEnableDisable runs after each change of rows or selection to reset the
''' buttons, the context menu items and the count label. The context menu items and double-click
''' forward to the buttons through PerformClick, so they pass through the same checks.
''' </summary>
Public Class RegistGroupListForm
    ''' <summary>
    ''' Set in the Load handler, so it is Nothing until the form has loaded.
    ''' </summary>
    Dim m_GroupList As Core.DeviceManager.AppOption.RegistGroup.CRegistGroupList
    Dim COUNT_LABEL As String = My.Resources.COMMON_COUNTLABEL
    ''' <summary>
    ''' Upper bound on rows; once the grid holds 100 rows, Append is disabled.
    ''' </summary>
    Const GROUP_MAX_COUNT As Integer = 100

    Private Sub initListHeader()
        GroupList.Columns.Add("Number", My.Resources.DEVICE_ITEMNAME_NUMBER2)
        GroupList.Columns.Add("GroupName", My.Resources.DEVICE_ITEMNAME_GROUPNAME)
        GroupList.Columns(0).Width = 50
        GroupList.Columns(1).Width = 300
    End Sub


    ''' <summary>
    ''' Rebuilds every row from m_GroupList in list order, numbering from 1. The default group's
    ''' name gets a " (*)" suffix, so a default "Sales" shows as "Sales (*)". The previous selection
    ''' is lost, so callers reselect afterwards.
    ''' </summary>
    Private Sub updateList()

        Dim vRow(1) As Object
        Dim vRowIndex As Integer
        vRowIndex = 0
        GroupList.SuspendLayout()
        GroupList.Rows.Clear()
        Dim vNumber As Integer
        For Each group As Core.DeviceManager.AppOption.RegistGroup.CRegistGroup In m_GroupList
            ' vNumber starts at the Integer default of 0, so the first row shows 1.
            vNumber += 1
            vRow(0) = vNumber
            If group.IsDefault Then
                vRow(1) = String.Format("{0} (*)", group.GroupName)
            Else
                vRow(1) = group.GroupName
            End If
            vRowIndex = GroupList.Rows.Add(vRow)
            ' This Tag link is how edit, delete and set-default find the group object behind a
            ' row.
            GroupList.Rows(vRowIndex).Tag = group
            ' Rows are left unselected here; each caller decides which row to select after the
            ' rebuild.
            GroupList.Rows(vRowIndex).Selected = False
        Next
        'グループ数表示欄の更新を行う
        lblCount.Text = String.Format(COUNT_LABEL, m_GroupList.Count)
        GroupList.ResumeLayout()
    End Sub

    Private Sub RegistGroupListForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        'フォームの初期処理
        Utility.UIUtility.CCommonUI.InitFormCommonUi(Me, ToolTip1)

        'ラベル初期化
        Utility.UIUtility.CCommonUI.InitLabel(New Control() {lblGroupListHeader}, New Control() {})

        '右クリックメニュー項目の設定
        AppendMenuItem.Text = btnAppend.Text
        EditMenuItem.Text = btnEdit.Text
        DeleteMenuItem.Text = btnDelete.Text

        'グループ一覧を取得、表示
        m_GroupList = MainModule.MyApp.RegistGroupList
        initListHeader()
        updateList()
        ' Selects the first row so that the button states computed next already allow Edit.
        If GroupList.Rows.Count > 0 Then
            GroupList.Rows(0).Selected = True
        End If
        'グループ追加できるかどうかの判定
        updateButtonEnableDisable()

    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        ' Hands the form's list back to the application; Append and Edit have already called Save
        ' on it.
        MainModule.MyApp.RegistGroupList = m_GroupList
    End Sub

    ''' <summary>
    ''' Opens FEditGroup on a new group that carries the default name. Only on OK is the result
    ''' added and saved, and the new last row selected and made current so it scrolls into view.
    ''' </summary>
    Private Sub btnAppend_Click(sender As System.Object, e As System.EventArgs) Handles btnAppend.Click
        Dim FEditGroup As New FEditGroup
        Dim Group As New Core.DeviceManager.AppOption.RegistGroup.CRegistGroup
        Group.GroupName = My.Resources.COMMON_LABEL_DEFAULT_GROUPNAME

        FEditGroup.RegistGroup = Group

        Dim vDialogResult As DialogResult
        vDialogResult = FEditGroup.ShowDialog(Me)
        If vDialogResult <> DialogResult.OK Then
            'OKを押さない場合、何もしない。
            'ボタンEnable/Disableの更新
            updateButtonEnableDisable()

            Return
        End If

        m_GroupList.Add(FEditGroup.RegistGroup)
        m_GroupList.Save()
        updateList()
        Dim vLastIndex As Integer
        vLastIndex = GroupList.Rows.Count - 1
        GroupList.Rows(vLastIndex).Selected = True
        GroupList.CurrentCell = GroupList.Rows(vLastIndex).Cells(0)

        'ボタンEnable/Disableの更新
        updateButtonEnableDisable()

    End Sub

    ''' <summary>
    ''' Works on the first selected row. The dialog edits a copy, so Cancel leaves the real group
    ''' untouched.
    ''' </summary>
    Private Sub btnEdit_Click(sender As System.Object, e As System.EventArgs) Handles btnEdit.Click
        If GroupList.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        Dim vRowIndex As Integer
        vRowIndex = GroupList.SelectedRows(0).Index
        If vRowIndex < 0 Then
            Exit Sub
        End If
        Dim FEditGroup As New FEditGroup
        Dim Group As Core.DeviceManager.AppOption.RegistGroup.CRegistGroup
        Group = GroupList.SelectedRows(0).Tag
        FEditGroup.RegistGroup = Group.Copy()
        Dim vDialogResult As DialogResult
        vDialogResult = FEditGroup.ShowDialog(Me)
        If vDialogResult <> DialogResult.OK Then
            'OKを押さない場合、何もしない。
            'ボタンEnable/Disableの更新
            updateButtonEnableDisable()
            Return
        End If
        ' Only the name is copied back onto the original object, which keeps its IsDefault flag
        ' and its place in the list. The row's cell is then updated directly instead of rebuilding
        ' the grid, so the selection stays as it was.
        Group.GroupName = FEditGroup.RegistGroup.GroupName
        m_GroupList.Save()
        If Group.IsDefault Then
            GroupList.SelectedRows(0).Cells(1).Value = String.Format("{0} (*)", FEditGroup.RegistGroup.GroupName)
        Else
            GroupList.SelectedRows(0).Cells(1).Value = FEditGroup.RegistGroup.GroupName
        End If

        'ボタンEnable/Disableの更新
        updateButtonEnableDisable()
    End Sub

    ''' <summary>
    ''' After a Yes confirmation, removes every selected row and its group. While a default group is
    ''' selected, the button and its menu item are disabled.
    ''' </summary>
    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        '選択列を削除する行数を求める。
        If GroupList.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        Dim vRowIndex As Integer
        vRowIndex = GroupList.SelectedRows(0).Index

        If vRowIndex < 0 Then
            Exit Sub
        End If

        '削除確認メッセージ出力
        If MessageBox.Show(My.Resources.MESSAGE_CONFIRM_DELETESELECTEDDATA, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            'cancelの場合、何もしない。
            Exit Sub
        End If
        'ユーザー選択されたグループを削除
        Dim vGroup As Core.DeviceManager.AppOption.RegistGroup.CRegistGroup
        For Each row As DataGridViewRow In GroupList.SelectedRows
            vGroup = row.Tag
            ' Removes both the grid row and the same Tag object from m_GroupList, keeping the grid
            ' and the list in step.
            GroupList.Rows.Remove(row)
            m_GroupList.Remove(vGroup)
        Next
        'ボタンEnable/Disableの更新
        updateButtonEnableDisable()
    End Sub

    ''' <summary>
    ''' Derives each button's state from the current selection and row count. Example: with 2 rows
    ''' selected, none of them default, out of 10 rows, Append and Delete are enabled and Edit and
    ''' Set Default are disabled.
    ''' </summary>
    Private Sub updateButtonEnableDisable()
        Dim bAppendEnabled As Boolean = True
        Dim bEditEnable As Boolean = True
        Dim bDeleteEnable As Boolean = True
        Dim bSetDefaultEnable As Boolean = True

        If GroupList.SelectedRows.Count = 0 Then
            'グループ選択していない場合
            bEditEnable = False
            bDeleteEnable = False
            bSetDefaultEnable = False
        Else
            ' Any default among the selected rows disables Delete for the whole selection.
            If isSelectedDefault() Then
                'デフォールトグループを選択している場合
                bDeleteEnable = False
                bSetDefaultEnable = False
            End If
        End If

        '複数を選択している場合は「編集」を出来ない様にする。
        If GroupList.SelectedRows.Count > 1 Then
            bEditEnable = False
            bSetDefaultEnable = False
        End If

        'グループ追加上限に達している場合は「追加」できない様にする。
        If GroupList.Rows.Count >= GROUP_MAX_COUNT Then
            bAppendEnabled = False
        End If

        btnAppend.Enabled = bAppendEnabled
        btnEdit.Enabled = bEditEnable
        btnDelete.Enabled = bDeleteEnable
        btnSetDefault.Enabled = bSetDefaultEnable

        'グループ数表示欄の更新を行う
        lblCount.Text = String.Format(COUNT_LABEL, m_GroupList.Count)

        '右クリックメニュー
        menuItemEnable()
    End Sub

    ''' <summary>
    ''' Scans the Tag objects of the selected rows and stops at the first default one; an empty
    ''' selection gives False.
    ''' </summary>
    Private Function isSelectedDefault() As Boolean
        For Each SelectedRow As DataGridViewRow In GroupList.SelectedRows
            Dim group As Core.DeviceManager.AppOption.RegistGroup.CRegistGroup

            group = SelectedRow.Tag
            If group.IsDefault Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub GroupList_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GroupList.CellDoubleClick
        ' Clicks on the header give a RowIndex of -1 and are ignored; other double-clicks act like
        ' the Edit button.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        btnEdit.PerformClick()
    End Sub

    ''' <summary>
    ''' Makes a right-click pick a row before the context menu is used. Right-clicking an already
    ''' selected row keeps a multi-row selection, so Delete from the menu still covers all of it.
    ''' Right-clicking an unselected row clears the selection and selects only the clicked cell.
    ''' </summary>
    Private Sub GroupList_CellMouseDown(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GroupList.CellMouseDown

        '右クリックで選択
        If e.Button <> Windows.Forms.MouseButtons.Right Then
            Exit Sub
        End If

        ' Header cells report an index of -1 and are skipped.
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Then
            Exit Sub
        End If

        Dim cell As DataGridViewCell = GroupList.Item(e.ColumnIndex, e.RowIndex)
        Dim row As DataGridViewRow = GroupList.Rows(e.RowIndex)
        GroupList.SuspendLayout()
        '未選択行を右クリックする場合、選択を外して選択します。選択行を右クリックする場合、何もしない。
        If GroupList.SelectedRows.Contains(row) Then
        Else
            GroupList.ClearSelection()
            cell.Selected = Not cell.Selected
        End If
        GroupList.ResumeLayout()

    End Sub

    Private Sub GroupList_DoubleClick(sender As Object, e As System.EventArgs) Handles GroupList.DoubleClick
    End Sub

    Private Sub GroupList_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles GroupList.KeyUp
        ' Keyboard and mouse changes of selection refresh the button states through this handler
        ' and the MouseUp one.
        updateButtonEnableDisable()
    End Sub

    Private Sub GroupList_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GroupList.MouseUp
        updateButtonEnableDisable()
    End Sub

    ''' <summary>
    ''' Needs exactly one selected row. It clears IsDefault on every group and sets it on the
    ''' selected one, so only one group stays default, then rebuilds the grid to move the "(*)"
    ''' marker.
    ''' </summary>
    Private Sub btnSetDefault_Click(sender As System.Object, e As System.EventArgs) Handles btnSetDefault.Click
        If GroupList.SelectedRows.Count <> 1 Then
            Exit Sub
        End If
        Dim vRowIndex As Integer
        ' The index is saved before updateList clears the rows. The rebuild keeps list order, so
        ' the same index points to the same group afterwards.
        vRowIndex = GroupList.SelectedRows(0).Index

        'default設定を解除する
        For Each Group As Core.DeviceManager.AppOption.RegistGroup.CRegistGroup In m_GroupList
            Group.IsDefault = False
        Next

        'ユーザー選択されたグループをデフォルトに設定
        Dim vGroup As Core.DeviceManager.AppOption.RegistGroup.CRegistGroup
        vGroup = GroupList.SelectedRows(0).Tag
        vGroup.IsDefault = True

        updateList()

        '選択を元に戻す
        GroupList.Rows(vRowIndex).Selected = True
        GroupList.CurrentCell = GroupList.Rows(vRowIndex).Cells(0)
        'ボタンEnable/Disableの更新
        updateButtonEnableDisable()
    End Sub

    Private Sub AppendMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AppendMenuItem.Click
        btnAppend.PerformClick()
    End Sub

    Private Sub EditMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EditMenuItem.Click
        btnEdit.PerformClick()
    End Sub

    Private Sub DeleteMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteMenuItem.Click
        btnDelete.PerformClick()
    End Sub

    ''' <summary>
    ''' Mirrors the Append, Edit and Delete button states onto the context menu items; called at the
    ''' end of updateButtonEnableDisable.
    ''' </summary>
    Private Sub menuItemEnable()
        AppendMenuItem.Enabled = btnAppend.Enabled
        EditMenuItem.Enabled = btnEdit.Enabled
        DeleteMenuItem.Enabled = btnDelete.Enabled
    End Sub

End Class
