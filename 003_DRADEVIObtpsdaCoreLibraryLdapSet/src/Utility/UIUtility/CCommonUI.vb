' Applies common setup to Windows Forms screens. InitFormCommonUi runs four passes in order: it
' attaches the form's help file, fills texts and tooltips from resources when the container is a
' Form, walks all nested controls for per-type setup, and replaces every control's font with the
' system default while keeping its style. Controls are chosen by comparing their runtime type's
' short Name with lists filled in the shared constructor, so a class derived from Label or Button
' has a different name and is skipped. Resource keys come from the form's full type name plus each
' control's name path. InitLabel is a separate entry point for colon and required marks.
Option Strict On
Option Explicit On

Imports DRADEVIO.bt.psda.Core.Library.LdapSettingV4.Utility

Namespace Utility.UIUtility
    Public Class CCommonUI


        Private Const OUTPUT_FORMAT As String = "{0}={1}"

        ''' <summary>
        ''' Short type names whose Text is replaced from resources; the shared constructor fills
        ''' this list once.
        ''' </summary>
        Private Shared resourceTagetNames As New System.Collections.Specialized.StringCollection
        ''' <summary>
        ''' Short type names that get a tooltip from the resource key ending in ToolTip.
        ''' </summary>
        Private Shared tooltipTargetnames As New System.Collections.Specialized.StringCollection
        ''' <summary>
        ''' This stays Nothing if reading the system font throws, and in that case InitFont does
        ''' nothing.
        ''' </summary>
        Public Shared defaultFont As Drawing.Font

        Shared Sub New()
            Try
                defaultFont = System.Windows.Forms.Control.DefaultFont
            Catch ex As Exception

            End Try
            '文言を変更できるコントロール追加時は必ずここにコントロール名称を追加してください
            resourceTagetNames.Clear()
            resourceTagetNames.Add(GetType(System.Windows.Forms.Label).Name)
            resourceTagetNames.Add(GetType(System.Windows.Forms.Button).Name)
            resourceTagetNames.Add(GetType(System.Windows.Forms.LinkLabel).Name)
            resourceTagetNames.Add(GetType(System.Windows.Forms.GroupBox).Name)
            resourceTagetNames.Add(GetType(System.Windows.Forms.RadioButton).Name)
            resourceTagetNames.Add(GetType(System.Windows.Forms.CheckBox).Name)

            'ToolTipを表示する場合に追加が必要となるコントロール名称を追加してください
            '追加が必要となるコントロールのプロパティ
            'ToolTip = (コントロール間で共通の文字列)
            'ToolTip文字列定型
            '"{0}.ToolTip" ->強制的に定型文字列として扱われる
            'PARENT_COMPLE.CHILD_COMPLE.ToolTip
            tooltipTargetnames.Clear()
            ' TextBox gets a tooltip but no resource text, while Label, LinkLabel and GroupBox get
            ' resource text but no tooltip.
            tooltipTargetnames.Add(GetType(System.Windows.Forms.Button).Name)
            tooltipTargetnames.Add(GetType(System.Windows.Forms.RadioButton).Name)
            tooltipTargetnames.Add(GetType(System.Windows.Forms.CheckBox).Name)
            tooltipTargetnames.Add(GetType(System.Windows.Forms.TextBox).Name)


        End Sub

        ''' <summary>
        ''' フォームを初期化する
        ''' </summary>
        ''' <param name="oContainerControl">対象メニューアイテム</param>
        ''' <param name="oToolTip">ツールチップの値</param>
        ''' <remarks></remarks>
        Public Shared Sub InitFormCommonUi(ByVal oContainerControl As ContainerControl, ByVal oToolTip As ToolTip)
            'HELPプロバイダー初期化
            initHelpProverder(oContainerControl)

            'フォームに対する言語リソースの適用を実施
            If TypeOf oContainerControl Is Form Then
                ' Only a Form gets resource texts. A UserControl or other container skips this
                ' pass but still gets the help, control and font setup.
                initResourceForm(DirectCast(oContainerControl, Form), oToolTip)
            End If

            'コントロールに対する共通の初期化をダイナミックに設定
            initControlsCommonUi(oContainerControl.Controls)

            '文字フォントをOS指定のものに設定する
            InitFont(oContainerControl.Controls)
        End Sub

#Region "  フォームコントロールの共通初期化  "
        ''' <summary>
        ''' 対象コントロールの共通初期化処理を行います。
        ''' </summary>
        ''' <param name="ctrls">コントロール経感コレクション</param>
        Private Shared Sub initControlsCommonUi(ByVal ctrls As Control.ControlCollection)
            If ctrls Is Nothing Then Exit Sub

            ' The walk is depth-first: each control is set up before its children, at every
            ' nesting level.
            For Each ctrl As Control In ctrls
                initControlCommonUi(ctrl)
                'コントロールのサブコントロールの初期化
                initControlsCommonUi(ctrl.Controls)
            Next
        End Sub
#End Region

#Region "  ヘルププロバイダー初期化  "
        ''' <summary>
        ''' ヘルププロバイダーの初期設定を行います。
        ''' </summary>
        ''' <param name="target">対象コントロール</param>
        Private Shared Sub initHelpProverder(ByVal target As ContainerControl)
            Dim oTargetType As Type = target.GetType

            'プロパティー情報の取得
            'ヘルププロバイダーを設定しているプロパティーは必ず下記の名称にすべき
            Dim propInfo As System.Reflection.PropertyInfo = oTargetType.GetProperty("HelpProvider1")
            ' GetProperty without binding flags finds only a public property with exactly this
            ' name. A container without one gets no help setup.
            If propInfo Is Nothing Then
                Exit Sub
            End If

            'プロパティー値の取得
            Dim oHelpProverder As HelpProvider = CType(propInfo.GetValue(target, Nothing), HelpProvider)

            'ヘルプファイルの設定
            oHelpProverder.HelpNamespace = Application.StartupPath & "\Help\DeviceManager.chm"

            'ヘルプナビゲーターの設定
            oHelpProverder.SetHelpNavigator(target, System.Windows.Forms.HelpNavigator.Topic)
        End Sub
#End Region

#Region "  コントロールの共通初期化処理  "
        ''' <summary>
        ''' 初期設定を行います
        ''' </summary>
        ''' <param name="ctrl">初期設定するコントロール</param>
        Private Shared Sub initControlCommonUi(ByVal ctrl As Control)
            If ctrl Is Nothing Then Exit Sub

            Dim oTargetType As Type = ctrl.GetType

#Region "  コントロールに対する初期化  "
            ' Matching is by short type name, so only exact DataGridView and LinkLabel instances
            ' are handled; all other controls pass through unchanged.
            Select Case oTargetType.Name
                Case GetType(DataGridView).Name
                    initDataGridViewCoomonUi(DirectCast(ctrl, DataGridView))
                Case GetType(LinkLabel).Name
                    initLinkLabel(DirectCast(ctrl, LinkLabel))
            End Select
#End Region
        End Sub
#End Region

#Region "  LinkLabel  "
        ''' <summary>
        ''' 初期化処理を行う
        ''' </summary>
        ''' <param name="target"></param>
        ''' <remarks></remarks>
        Private Shared Sub initLinkLabel(ByVal target As LinkLabel)
            'ヘルプのイベントを設定する
            setHelpLinkLabelEvent(target)
        End Sub
#End Region

#Region "  初期化処理  "
        ''' <summary>
        ''' グリッド部分の初期設定を行います
        ''' </summary>
        ''' <param name="target">対象のデータグリッド</param>
        Private Shared Sub initDataGridViewCoomonUi(ByVal target As DataGridView)
            ' Stops users from dragging grid columns into a new order.
            target.AllowUserToOrderColumns = False
        End Sub
#End Region

#Region "  ユーザシステムコントロール用初期処理　"
        ''' <summary>
        ''' ラベルに対する初期化を実施する
        ''' </summary>
        ''' <param name="addColon">コロンを追加するコントロール配列</param>
        ''' <param name="addRequire">必須マークを追加するコントロール配列</param>
        ''' <remarks></remarks>
        Public Shared Sub InitLabel(ByVal addColon() As Control, ByVal addRequire() As Control)
            'もともとの文字列の最後にコロンを強制的に追加する
            initLabelColon(addColon)

            '必須ラベルを追加する
            initLabelRequire(addRequire)
        End Sub

#Region "  コロン追加処理  "
        Private Shared Sub initLabelColon(ByVal addColon() As Control)
            ' Passing Nothing for either array skips that step, so callers can pass Nothing when
            ' no labels need that mark.
            If addColon Is Nothing Then
                Exit Sub
            End If

            For Each ctrl As Control In addColon
                addLabelColon(ctrl)
            Next

        End Sub

        Private Shared Sub addLabelColon(ByVal ctrl As Control)
            ' For example, "Name" becomes "Name:", while "Name:" is left as it is.
            Dim srcText As String = ctrl.Text
            'すでにコロンがついている場合、追加しない
            If srcText.EndsWith(":") Then
                Exit Sub
            End If
            ctrl.Text = srcText & ":"

        End Sub

#End Region

#Region "必須マーク"
        Private Shared Sub initLabelRequire(ByVal addRequire() As Control)
            If addRequire Is Nothing Then
                Exit Sub
            End If

            For Each ctrl As Control In addRequire
                addRequireMark(ctrl)
            Next
        End Sub

        ''' <summary>
        ''' The mark goes before any trailing colon: "Name:" becomes "Name*:", "Name" becomes
        ''' "Name*", and "Name*:" is unchanged. Because InitLabel adds colons first, a control in
        ''' both arrays ends up as "Name*:".
        ''' </summary>
        Private Shared Sub addRequireMark(ByVal ctrl As Control)
            'コロンがついているならいったん外す
            Dim isReAddComp As Boolean = False
            Dim oText As String = ctrl.Text

            If oText.EndsWith(":") Then
                isReAddComp = True
                oText = oText.Substring(0, oText.Length - 1)
            End If
            'すでに必須マークが付与されている場合追加しない
            If oText.EndsWith("*") = False Then
                oText = oText & "*"
            End If

            'コロンがついていたなら戻す
            If isReAddComp Then
                oText = oText & ":"
            End If
            ctrl.Text = oText
        End Sub

#End Region
#End Region

#Region "Helpリンクのイベント設定"
        ''' <summary>
        ''' ヘルプリンククリック時にヘルプを表示する
        ''' </summary>
        ''' <param name="sender">クリックされたリンクラベル</param>
        ''' <param name="e">イベント引数</param>
        ''' <remarks></remarks>
        Private Shared Sub HelpLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            '親をたどりなんとかフォームのインスタンスにたどりつく
            Dim ctrlHelp As Control = DirectCast(sender, Control)
            ' Looks at most three levels up for the Form. A LinkLabel in a Panel inside a GroupBox
            ' on a Form is found on the third check. One nested any deeper leaves targetForm as
            ' Nothing, and no help is shown.
            Dim targetForm As Form = Nothing
            If TypeOf ctrlHelp.Parent Is Form Then
                targetForm = DirectCast(ctrlHelp.Parent, Form)
            ElseIf TypeOf ctrlHelp.Parent Is Control Then
                ctrlHelp = ctrlHelp.Parent
                If TypeOf ctrlHelp.Parent Is Form Then
                    targetForm = DirectCast(ctrlHelp.Parent, Form)
                ElseIf TypeOf ctrlHelp.Parent Is Control Then
                    ctrlHelp = ctrlHelp.Parent
                    If TypeOf ctrlHelp.Parent Is Form Then
                        targetForm = DirectCast(ctrlHelp.Parent, Form)
                    ElseIf TypeOf ctrlHelp.Parent Is Control Then
                        ctrlHelp = ctrlHelp.Parent
                    End If
                End If
            End If

            If targetForm Is Nothing Then
                Exit Sub
            End If

            '取得したフォームのプロパティーを参照してヘルププロバイダーにアクセスする
            Dim propInfo As System.Reflection.PropertyInfo = targetForm.GetType.GetProperty("HelpProvider1")
            If propInfo Is Nothing Then
                Exit Sub
            End If

            Dim helpProvider As HelpProvider = CType(propInfo.GetValue(targetForm, Nothing), HelpProvider)

            'ヘルプを表示する
            If Not helpProvider Is Nothing Then
                DoShowHelp(targetForm, helpProvider)
            End If
        End Sub

        Public Shared Sub DoShowHelp(ByVal objFrm As Windows.Forms.Form, ByVal objHelpProvider As Windows.Forms.HelpProvider)
            Try
                ' Help is shown only when a help keyword has been set for the form itself. It is
                ' shown with the provider's file and the form's navigator, and any error while
                ' showing it is swallowed.
                Dim strKeyword As String = objHelpProvider.GetHelpKeyword(objFrm)
                If Not strKeyword = "" Then
                    Dim myNamespace As String = objHelpProvider.HelpNamespace
                    Dim myNavigator As HelpNavigator = objHelpProvider.GetHelpNavigator(objFrm)
                    Help.ShowHelp(objFrm, myNamespace, myNavigator, objHelpProvider.GetHelpKeyword(objFrm))
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' ヘルプリンク用のイベントを追加する
        ''' </summary>
        ''' <param name="o">イベントを追加する対象</param>
        ''' <remarks></remarks>
        Private Shared Sub setHelpLinkLabelEvent(ByVal o As LinkLabel)
            'Addでハンドルを追加すると二度に渡って追加されて関数呼び出しが重複してしまう.
            '既に存在するハンドルを削除してから新しく追加するようにする。

            RemoveHandler o.LinkClicked, AddressOf HelpLinkClicked
            ' RemoveHandler does nothing when the handler is not attached, so any number of
            ' InitFormCommonUi calls leaves exactly one handler per LinkLabel.
            AddHandler o.LinkClicked, AddressOf HelpLinkClicked
        End Sub
#End Region

#Region "  追加時に言語設定反映させるフォーム  "
        ''' <summary>
        ''' フォームの中にある文言をリソースから設定する
        ''' </summary>
        ''' <param name="target">対象のフォーム</param>
        Private Shared Sub initResourceForm(ByVal target As Form, ByVal oToolTip As ToolTip)
            Dim oTargtType As Type = target.GetType
            Dim parentName As String = oTargtType.FullName
            ' The title comes from the resource whose key is the normalized full type name.
            ' ResourceManager.GetString returns Nothing for a missing key, which clears the text.
            target.Text = My.Resources.Resources.ResourceManager.GetString(normalizeNamespace(parentName))

            'コントロールの文言を初期化
            initResourceControls(parentName, target.Controls, oToolTip)
        End Sub

        ''' <summary>
        ''' コントロールの文言をリソースに設定する
        ''' </summary>
        ''' <param name="parentName">親コントロールの名称</param>
        ''' <param name="targets">対象のコントロールコレクション</param>
        ''' <remarks></remarks>
        Private Shared Sub initResourceControls(ByVal parentName As String, ByVal targets As Control.ControlCollection, ByVal oToolTip As ToolTip)
            'ターゲットがない場合終了する
            If targets Is Nothing Then
                Exit Sub
            End If

            For Each oTarget As Control In targets
                Dim oTargetType As Type = oTarget.GetType
                Dim resourceName As String = Nothing
                ' Every control's name is added to the path, even for controls that are not
                ' targets, and the recursion below passes this path on. So a Button named btnOk
                ' inside panel1 on a form gets a key ending in _panel1_btnOk.
                Dim fullName As String = parentName & System.Type.Delimiter & oTarget.Name

                '該当の型に対して言語設定を実施
                If isResourceTarget(oTargetType) Then
                    oTarget.Text = My.Resources.Resources.ResourceManager.GetString(normalizeNamespace(fullName))
                End If
                If isTooltipTarget(oTargetType) Then
                    ' The tooltip key is the control's key plus "_ToolTip" after normalization.
                    ' oToolTip must not be Nothing when any tooltip target exists, and a missing
                    ' resource passes Nothing to SetToolTip.
                    resourceName = My.Resources.Resources.ResourceManager.GetString(normalizeNamespace(fullName & ".ToolTip"))
                    oToolTip.SetToolTip(oTarget, resourceName)
                End If

                initResourceControls(fullName, oTarget.Controls, oToolTip)
            Next
        End Sub


#Region "  言語切り替え用"
        ''' <summary>
        ''' 言語切り替え実施対象を判断する
        ''' </summary>
        ''' <param name="oTargetType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function isResourceTarget(ByVal oTargetType As Type) As Boolean
            If resourceTagetNames.Contains(oTargetType.Name) Then
                Return True
            End If
            Return False
        End Function

        Private Shared Function isTooltipTarget(ByVal oTargetType As Type) As Boolean
            If tooltipTargetnames.Contains(oTargetType.Name) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' リソース設定用にネームスペースの正規化を実施する
        ''' </summary>
        ''' <param name="target">正規化する文字列</param>
        ''' <returns>正規化された文字列</returns>
        ''' <remarks>リソースネームスペース用に大部分がない文字列に修正する</remarks>
        Private Overloads Shared Function normalizeNamespace(ByVal target As String) As String
            Dim resultName As String = target
            ' With the library's root namespace prefix, a form type under it such as Forms.FrmMain
            ' becomes "Forms_FrmMain". A name outside that namespace keeps its full path, with
            ' every dot changed to an underscore.
            If target.StartsWith("DRADEVIO.bt.psda.Core.Library.LdapSettingV4.") Then
                resultName = resultName.Substring("DRADEVIO.bt.psda.Core.Library.LdapSettingV4.".Length)
            End If

            Return resultName.Replace("."c, "_"c)

        End Function
#End Region

#End Region

#Region "  フォント設定  "

        ''' <summary>
        ''' The new font takes the family and size of defaultFont and the control's current style,
        ''' so a bold label stays bold. The recursion covers every nested control, and the method
        ''' can also be called on its own.
        ''' </summary>
        Public Shared Sub InitFont(ByVal targetList As Control.ControlCollection)
            If targetList Is Nothing Then
                Exit Sub
            End If
            If defaultFont Is Nothing Then
                Exit Sub
            End If
            Dim oldStyle As Drawing.FontStyle
            For Each o As Control In targetList
                oldStyle = o.Font.Style
                o.Font = New Drawing.Font(defaultFont, oldStyle)
                InitFont(o.Controls)
            Next
        End Sub

#End Region
    End Class
End Namespace
