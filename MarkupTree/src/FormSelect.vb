' Lets the user build up to five node-selection conditions, one per tab, and then check, uncheck
' or list the matching nodes of a data tree. A single PanelCondition panel is moved into whichever
' tab is selected. Before a switch, its control values are stored in mCondition under the old
' tab's key through CtrlSaveLoadClass. After the switch, they are restored or reset for the new
' key. The caller must set MainForm before the form loads, and App, TreeCtrl, Path and TopNode
' before OK or Preview is pressed. Both buttons save the current tab, build a markup or CSS
' selector and walk the data tree recursively from TopNode.
Imports MarkupTreeLib.BelvoRo.VB

Public Class FormSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>/// 画面項目のコントロール情報の保存、復元を行うクラス</summary>
    Private WithEvents mMsg As MessageControlClass

    ''' <summary>/// アプリケーションインターフェース</summary>
    Private mApp As AppApplicationInterface
    ''' <summary>
    ''' Used only by PreviewCheckAllTag, which passes each match's target string through
    ''' FilterNodeText before listing it.
    ''' </summary>
    Public WriteOnly Property App() As AppApplicationInterface
        Set(ByVal Value As AppApplicationInterface)
            mApp = Value
        End Set
    End Property

    ''' <summary>/// フォームインターフェース</summary>
    Private mMainForm As FormMarkupMain
    ''' <summary>
    ''' Load reads ToolStripSourceType from this form to choose between markup and CSS mode, so it
    ''' must be assigned before the dialog is shown.
    ''' </summary>
    Public WriteOnly Property MainForm() As FormMarkupMain
        Set(ByVal Value As FormMarkupMain)
            mMainForm = Value
        End Set
    End Property

    ''' <summary> /// ツリーコントロール </summary>
    Private mTreeCtrl As TreeAndPanelContorlClass
    ''' <summary>
    ''' Maps a data path to a tree node and changes check states, both for single nodes and for
    ''' whole subtrees.
    ''' </summary>
    Public WriteOnly Property TreeCtrl() As TreeAndPanelContorlClass
        Set(ByVal Value As TreeAndPanelContorlClass)
            mTreeCtrl = Value
        End Set
    End Property

    ''' <summary>/// パス</summary>
    Private mPath As String
    ''' <summary>
    ''' Handed unchanged to the node selector built in OK and Preview.
    ''' </summary>
    Public WriteOnly Property Path() As String
        Set(ByVal Value As String)
            mPath = Value
        End Set
    End Property

    ''' <summary>/// ノードデータ</summary>
    Private mTopNode As DataClass
    ''' <summary>
    ''' Root of the recursive walk in CheckAllTag and PreviewCheckAllTag, and its own path gives the
    ''' root tree node that is unchecked first when chkBeforeUnCheck is set.
    ''' </summary>
    Public WriteOnly Property TopNode() As DataClass
        Set(ByVal Value As DataClass)
            mTopNode = Value
        End Set
    End Property

    ''' <summary>/// コントロール保存クラス</summary>
    Private mCtrl As CtrlSaveLoadClass

    ''' <summary>/// 条件クラス</summary>
    Private mCondition As DataClass = New DataClass

    ''' <summary>/// 選択しているタブのキー</summary>
    Private mSelectTabKey As String

    ''' <summary>/// 条件を削除した後にTabが切り替わったか？</summary>
    Private mDeleteAfter As Boolean

    ''' <summary>/// タブキーの番号</summary>
    Private mTabKey As Integer = 0

    ''' <summary>/// モジュロールクラス</summary>
    Private mcNodeSelect As AppNodeSelectInterface

    ''' <summary>/// フォームロード処理</summary>
    Private Sub frmSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each combo box is bound to an ArrayList of KeyValuePair with ValueMember "Key", so
        ' SelectedValue returns the key string rather than the Japanese label shown.
        Try
            'フォント設定
            Dim ofontsetting As New AppFontSettingClass()
            ofontsetting.SetFont(Me)

            'コンボボックス設定(動作)
            '  string : Key = データバインドで設定する値 Value = データバインドで表示する値
            Dim aryAction As New ArrayList
            With aryAction
                ' These four keys are the exact strings matched by the Select Case in CheckAllTag.
                .Add(New KeyValuePair(Of String, String)("AllOn", "該当ノード以下すべてチェック"))
                .Add(New KeyValuePair(Of String, String)("On", "該当ノードのみチェック"))
                .Add(New KeyValuePair(Of String, String)("AllOff", "該当ノード以下すべてチェックを外す"))
                .Add(New KeyValuePair(Of String, String)("Off", "該当ノードのみチェックを外す"))
            End With
            With cboAction
                .DataSource = aryAction
                .DisplayMember = "Value"
                .ValueMember = "Key"
                ' Defaults the action to checking only the matched node.
                .SelectedValue = "On"
            End With

            ' コンボボックス設定(階層)
            Dim aryTargetNo As New ArrayList
            With aryTargetNo
                .Add(New KeyValuePair(Of String, String)("1", "1"))
                .Add(New KeyValuePair(Of String, String)("2", "2"))
                .Add(New KeyValuePair(Of String, String)("3", "3"))
                .Add(New KeyValuePair(Of String, String)("4", "4"))
                .Add(New KeyValuePair(Of String, String)("5", "5"))
            End With
            With cboTargetNo
                ' Offers levels 1 to 5, with level 1 preselected.
                .DataSource = aryTargetNo
                .DisplayMember = "Value"
                .ValueMember = "Key"
                .SelectedValue = "1"
            End With

            'コンボボックス設定(上|下)
            Dim aryTargetNode As New ArrayList
            With aryTargetNode
                .Add(New KeyValuePair(Of String, String)("Up", "上"))
                .Add(New KeyValuePair(Of String, String)("Down", "下"))
            End With
            ' The keys are Up and Down, but InitializeTab later resets this box through its
            ' displayed text, not its key.
            With cboTargetNode
                .DataSource = aryTargetNode
                .DisplayMember = "Value"
                .ValueMember = "Key"
                .SelectedValue = "Up"
            End With

            ''コントロール保存クラス生成
            mCtrl = New CtrlSaveLoadClass(Me)

            'GroupCssTypeをGroupMarkupTypeの位置にそろえておく
            GroupCssType.Location = GroupMarkupType.Location

            ' Any source type other than the exact text "Markup" is treated as CSS mode, and the
            ' same test picks the selector class in OK and Preview.
            If mMainForm.ToolStripSourceType.Text = "Markup" Then
                'タブ生成(マークアップモード)
                GroupMarkupType.Visible = True
                GroupCssType.Visible = False
            Else
                'タブ生成(CSSモード)
                GroupMarkupType.Visible = False
                GroupCssType.Visible = True
            End If

            'タブページのインスタンスを追加する
            Dim oTabPage1 As New TabPage()
            ' mTabKey starts at 0, so the first tab is named "Key1". Adding the page raises
            ' ControlAdded, which numbers the tab texts, selects the new page and records its key
            ' in mSelectTabKey.
            oTabPage1.Name = GetTabKeyNo()
            TabControl1.TabPages.Add(oTabPage1)

            'コンディション画面を1ページ目に貼り込む
            TabControl1.TabPages(0).Controls.Add(PanelCondition)

            'コンディション画面の位置とサイズを調整する
            With PanelCondition
                ' The panel is shared by all tabs, so it is parented to tab 0 here and later moved
                ' in the Selected handler, since a control has only one parent.
                .Location = New Point(0, 0)
                .Width = TabControl1.Width
            End With

            ''TabStopはデフォルトでTrueと思っていたが、明示的に設定する
            TabControl1.TabStop = True
            ' Makes the tab strip a keyboard stop right after the first control.
            TabControl1.TabIndex = 1

            '条件削除ボタンは1つのときグレー
            btnDeleteCondition.Enabled = False

            'ラジオボタンで「間接」は選択できないようにする
            rdoTargetNode2.Checked = False
            ' The first condition always starts from the checked node itself, so the indirect
            ' option is unavailable on tab 0.
            rdoTargetNode2.Enabled = False

            'ListBoxの表示プロパティは「Text」とする
            Me.lstIdent.DisplayMember = "Text"

        Catch ex As Exception
            ' Every event handler here routes exceptions to this shared ErrorMessage routine
            ' instead of letting them escape.
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>/// チェックしたノードからさらにノードを選択する場合(ノード１はチェックしたノード自身)</summary>
    Private Sub rdoTargetNode1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoTargetNode1.CheckedChanged
        Try
            ' Both node panels are placed at the same spot, so only the visible one shows.
            pnlNode1.Visible = True
            pnlNode2.Visible = False
            pnlNode1.Location = New Point(6, 37)
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>/// チェックしたノードから間接的なノードを選択する場合(ノード１はチェックしたノード自身ではない)</summary>
    Private Sub rdoTargetNode2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoTargetNode2.CheckedChanged
        Try
            pnlNode1.Visible = False
            pnlNode2.Visible = True
            pnlNode2.Location = New Point(6, 37)
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>/// 条件を追加する</summary>
    Private Sub btnAddCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCondition.Click
        Try

            'タブページのインスタンスを追加する
            Dim oTabPage1 As New TabPage()
            ' Keys keep counting up even after deletions. For example, adding after deleting Key2
            ' of Key1 to Key3 gives Key4, so a new tab never reuses a deleted tab's saved entry.
            oTabPage1.Name = GetTabKeyNo()
            TabControl1.TabPages.Add(oTabPage1)

            'ラジオボタン変更
            rdoTargetNode2.Checked = True
            rdoTargetNode2.Enabled = True
            rdoTargetNode1.Checked = False
            rdoTargetNode1.Enabled = False

            btnDeleteCondition.Enabled = True

            ' Caps the form at five conditions. The fifth add disables the button, and deleting
            ' down to four re-enables it.
            If TabControl1.TabPages.Count >= 5 Then
                btnAddCondition.Enabled = False
            End If

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>/// TabControlにTabPageが追加された時に発生するイベント</summary>
    Private Sub TabControl1_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles TabControl1.ControlAdded
        Try
            'TabPageのTextを再設定
            TabPageTextRename()

            'TabControlの表示が追加されたTabPage表示になるようにする
            With TabControl1
                ' SelectTab raises Selected, which saves the panel under the previous key before
                ' loading the new one, and the new key is then recorded here as well.
                .SelectTab(.TabPages.Count - 1)

                mSelectTabKey = .SelectedTab.Name
            End With

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>/// 条件を削除する</summary>
    Private Sub btnDeleteCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteCondition.Click
        Try

            'Tab
            With TabControl1

                'タブが一個の場合は処理を行わない
                If .TabPages.Count <= 1 Then
                    ' The last remaining condition can never be deleted.
                    Return
                End If

                'Tabに対応する条件クラスを破棄する
                mCondition.RemoveData(.SelectedTab.Name)

                ''条件を削除した後はタブの中身を読み込まないように
                mDeleteAfter = True

                'TabPageを削除
                .TabPages.Remove(.SelectedTab)

                'TabPageのTextを再設定
                TabPageTextRename()

                ' For example, deleting from two tabs leaves only tab 0, whose condition cannot be
                ' removed.
                If .TabPages.Count = 1 Then
                    'タブ数が１の場合は条件削除ボタンは使えないように
                    btnDeleteCondition.Enabled = False
                End If

                If TabControl1.TabPages.Count <= 4 Then
                    btnAddCondition.Enabled = True
                End If

            End With

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>/// TabPageのTextを設定し直す</summary>
    Private Sub TabPageTextRename()
        ' Texts follow position, not key. After deleting the second of three tabs, the tab named
        ' Key3 is relabelled 条件2 while its saved data stays under Key3.
        Dim iNo As Integer = 1

        'TabPageの数だけループ
        For Each oTab As TabPage In TabControl1.TabPages

            'TabのTextに条件番号を設定
            oTab.Text = "条件" & iNo

            iNo = iNo + 1

        Next

    End Sub

    ''' <summary>/// TabControlでタブを切り替えた時に発生するイベント</summary>
    Private Sub TabControl1_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControl1.Selected

        ' Three cases are handled: no previous tab, a normal switch that saves the outgoing tab,
        ' and a switch caused by deletion. In the deletion case the outgoing key was already
        ' removed from mCondition, and saving would store the panel under it again.
        Try

            ''条件削除によるTabの切り替えでなければ
            If mSelectTabKey Is Nothing Then
                ' Mono raises Selected when Load adds the first tab; no tab was shown before it.
            ElseIf Not mDeleteAfter Then
                '選択する前のタブをクラスに保存する
                SavePanel(mSelectTabKey)
            Else
                ' Resets the flag so the next ordinary tab switch saves again.
                mDeleteAfter = False
            End If

            'タブを追加する
            With TabControl1

                'データ追加処理
                .SelectedTab.Controls.Add(PanelCondition)

                'コンディション画面の位置とサイズを調整する
                With PanelCondition
                    ' Re-anchors the shared panel at the top left of its new parent page.
                    .Location = New Point(0, 0)
                End With

                '選択タブをクラスから画面に反映する
                LoadPanel(.SelectedTab.Name)

                'ラジオボタン処理
                '  1ページ目はチェックを外して使えなくする
                If e.TabPageIndex = 0 Then
                    ' Tab 0 is always in direct mode and cannot be deleted, and every later tab is
                    ' always in indirect mode and can be deleted.
                    rdoTargetNode1.Checked = True
                    rdoTargetNode1.Enabled = True
                    rdoTargetNode2.Checked = False
                    rdoTargetNode2.Enabled = False

                    btnDeleteCondition.Enabled = False
                Else
                    rdoTargetNode1.Checked = False
                    rdoTargetNode1.Enabled = False
                    rdoTargetNode2.Checked = True
                    rdoTargetNode2.Enabled = True

                    btnDeleteCondition.Enabled = True

                End If

                'TabControlのTabKeyを保存
                mSelectTabKey = .SelectedTab.Name

            End With

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>/// 表示中のパネルの状態をインスタンスに保存する</summary>
    Public Sub SavePanel(ByVal vTabKey As String)
        ' Stores the current values of every control in the shared panel into mCondition under the
        ' given tab key.
        mCtrl.Save(mCondition, vTabKey, PanelCondition.Controls)
    End Sub

    ''' <summary>/// インスタンスのTab情報を画面に反映する</summary>
    Public Sub LoadPanel(ByVal vTabKey As String)
        ' A tab that was never saved has no entry. Without this reset, the shared panel would
        ' still show the previous tab's values.
        If Not mCondition.Exists(vTabKey) Then
            'Conditonクラスにタブの情報が存在しない場合
            Call InitializeTab()
            Return
        End If
        mCtrl.Load(mCondition, vTabKey, PanelCondition.Controls)
    End Sub

    ''' <summary>/// タブの画面初期化</summary>
    Private Sub InitializeTab()
        '条件ターゲット変更
        rdoTargetNode1.Checked = True
        ' Resets the target choice to direct mode with level 1 and the upper node.
        rdoTargetNode2.Checked = False
        '階層
        cboTargetNo.Text = "1"
        'キーノード
        cboTargetNode.Text = "上"

        'マークアップモード初期化
        chkTag.Checked = False
        ' Clears all node-kind filters, so a fresh condition starts with none selected.
        chkText.Checked = False
        chkScript.Checked = False
        chkStyle.Checked = False
        chkComment.Checked = False
        chkInnerScript.Checked = False
        chkExclamation.Checked = False
        chkQuestion.Checked = False
        chkConditionalSection.Checked = False

        'テキスト初期化
        txtSearchString.Text = ""
        ' Clears the search options, while the enabled state of chkIgnoreCase is left as it was.
        chkRegExp.Checked = False
        chkIgnoreCase.Checked = False
    End Sub

    ''' <summary>/// TabPageに付与するキー設定</summary>
    ''' <return>返却値：キー</return>
    Private Function GetTabKeyNo() As String
        ' The counter increments before use and is never decremented, so keys are Key1, Key2 and
        ' so on.
        mTabKey += 1
        GetTabKeyNo = "Key" & mTabKey
    End Function

    ''' <summary>/// [OK] ボタン押下処理</summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Order matters: the optional full uncheck happens first, the visible tab is saved so its
        ' latest edits count, and then the tree is walked.
        Try
            'すべてチェック外す設定の場合、全てのノードのチェックを外す
            If chkBeforeUnCheck.Checked Then
                ' Starts from the tree node found for TopNode's own path and clears its whole
                ' subtree.
                mTreeCtrl.UnCheckAllNode(mTreeCtrl.GetNode(mTopNode.GetPathOfKey("")))
            End If

            'タブの設定をインスタンスに反映しておく
            SavePanel(TabControl1.SelectedTab.Name)

            'モジュロールクラス取得
            If mMainForm.ToolStripSourceType.Text = "Markup" Then
                ' The selector is rebuilt on each press, so it always sees the current mode and
                ' conditions.
                mcNodeSelect = New AppMarkupNodeSelectClass
            Else
                mcNodeSelect = New AppCssNodeSelectClass
            End If
            ' mCondition carries every tab's saved settings, so the selector receives all
            ' conditions at once.
            With mcNodeSelect
                .TopNode = mTopNode
                .Path = mPath
                .TreeCtrl = mTreeCtrl
                .Condition = mCondition
            End With

            'ノードをチェックする
            Call CheckAllTag(mTopNode)

            '画面終了
            ' Hide alone does not end ShowDialog under Mono; setting DialogResult does on both.
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            ' On an exception the dialog result is never set, so the form stays open.
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>/// 指定のタグのチェック状態を変更する(プレビュー)</summary>
    ''' <param name="vData">ノード</param>
    Private Sub PreviewCheckAllTag(ByRef vData As DataClass)

        'DataClassオブジェクトに見やすい名前でアクセス
        With vData

            ' Collects matches into lstIdent without touching any check marks. Each item pairs the
            ' filtered TargetString, read right after CheckCondition for the same node, with its
            ' tree node.
            Dim vItem As ListBoxItemClass

            '条件に一致するか?
            If mcNodeSelect.CheckCondition(vData) Then

                'チェックを変更する
                vItem = New ListBoxItemClass
                vItem.Add(mApp.FilterNodeText(mcNodeSelect.TargetString), mTreeCtrl.GetNode(vData.GetPathOfKey("")))

                'プレビュー一覧に追加
                Me.lstIdent.Items.Add(vItem)
            End If

            'スレッド数分再帰
            For Each vKey As String In .Key
                ' Recurses only into entries of type Thread whose key does not end in "Type". For
                ' example, "NodeType" is skipped and "Node1" is followed.
                If .DataType(vKey) = DataClass.eDataType.Thread AndAlso Strings.Right(vKey, 4) <> "Type" Then
                    PreviewCheckAllTag(.Thread(vKey))
                End If
            Next

        End With

    End Sub

    ''' <summary>/// 指定のタグのチェック状態を変更する</summary>
    ''' <param name="vData">ノード</param>
    Private Sub CheckAllTag(ByRef vData As DataClass)
        'DataClassオブジェクトに見やすい名前でアクセス
        With vData
            '条件に一致するか?
            If mcNodeSelect.CheckCondition(vData) Then

                'チェックを変更する
                Select Case cboAction.SelectedValue
                    ' SelectedValue holds the key string bound in Load, such as "AllOn".
                    Case "AllOn"
                        ' Checks the whole subtree, and the walk still visits the children
                        ' afterwards and tests them on their own.
                        Call mTreeCtrl.CheckAllNode(mTreeCtrl.GetNode(vData.GetPathOfKey("")))
                    Case "On"
                        ' Changes only the node that matched and leaves its children to their own
                        ' tests.
                        mTreeCtrl.GetNode(vData.GetPathOfKey("")).Checked = True
                    Case "AllOff"
                        Call mTreeCtrl.UnCheckAllNode(mTreeCtrl.GetNode(vData.GetPathOfKey("")))
                    Case "Off"
                        mTreeCtrl.GetNode(vData.GetPathOfKey("")).Checked = False
                End Select
            End If

            'スレッド数分再帰
            For Each vKey As String In .Key
                ' Uses the same child filter as the preview walk, so OK acts on exactly the nodes
                ' that Preview lists.
                If .DataType(vKey) = DataClass.eDataType.Thread AndAlso Strings.Right(vKey, 4) <> "Type" Then
                    CheckAllTag(.Thread(vKey))
                End If
            Next

        End With
    End Sub

    ''' <summary>/// 正規表現チェックボックスのクリック</summary>
    Private Sub chkRegExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRegExp.Click
        Try
            ' Ignore case applies only with regular expressions. The handler runs on Click, so the
            ' programmatic reset in InitializeTab does not trigger it.
            If chkRegExp.Checked Then
                chkIgnoreCase.Enabled = True
            Else
                chkIgnoreCase.Enabled = False
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>/// [プレビュー] ボタン押下処理</summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        ' Repeats OK's setup but only fills the preview list, leaving the checks unchanged and the
        ' dialog open.
        Try
            'タブの設定をインスタンスに反映しておく
            SavePanel(TabControl1.SelectedTab.Name)

            'モジュロールクラス取得
            If mMainForm.ToolStripSourceType.Text = "Markup" Then
                mcNodeSelect = New AppMarkupNodeSelectClass
            Else
                mcNodeSelect = New AppCssNodeSelectClass
            End If
            With mcNodeSelect
                .TopNode = mTopNode
                .Path = mPath
                .TreeCtrl = mTreeCtrl
                .Condition = mCondition
            End With

            ' Clears old results so the list shows only the current run.
            lstIdent.Items.Clear()

            'ノードをチェックする
            Call PreviewCheckAllTag(mTopNode)

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>/// リストボックスのダブルクリックイベント</summary>
    Private Sub lstIdent_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstIdent.DoubleClick
        ' Jumps the main tree to the chosen preview item while this dialog stays open.
        Try
            ' Nodeの選択 
            mMainForm.TreeView1.SelectedNode = CType(lstIdent.SelectedItem, ListBoxItemClass).Node

            '画面はそのままとする
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

End Class
