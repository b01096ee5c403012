' Builds and updates the right-click menu for the CSS tree, whose items insert selectors,
' comments, @rules and parse-excluded text, and cut, copy, paste, delete, check, expand, move and
' bulk-edit nodes. The constructor stores the form, application, tree control and settings and
' attaches the image list, which must happen before AddCustomMenu because that method reads images
' from it by key. AddCustomMenu creates every item under a fixed name, and DisplayMenu later finds
' items by those same names and switches them for the clicked node, so renaming an item in one
' method needs the same change in the other. SetMainMenu casts the stored form to FormMarkupMain
' and disables its batch tag replace command, so the form given to the constructor must be of that
' type.
Imports MarkupTreeLib.BelvoRo.VB
Imports MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass
Imports System.Windows.Forms

Public Class AppCssMenuClass
    Inherits AppBaseMenuClass

    '機能：表示中のツリーノード
    Public Overrides Property TreeNode() As System.Windows.Forms.TreeNode
        Get
            ' Returns the node last passed to DisplayMenu, or whatever the setter stored; each
            ' DisplayMenu call overwrites it.
            Return mTreeNode
        End Get
        Set(value As System.Windows.Forms.TreeNode)
            mTreeNode = value
        End Set
    End Property

    '機能：コンストラクタ
    Public Sub New(vForm As Form,
                   vApplication As AppCssApplicationClass,
                   vTreeCtrl As TreeAndPanelContorlClass,
                   ByRef vSetting As DataClass,
                   ByRef vImageList As ImageList)
        MyBase.New(vForm)
        mApp = vApplication
        mTreeCtrl = vTreeCtrl
        mSetting = vSetting
        ' Must be set before AddCustomMenu runs, since the submenu entries there take their icons
        ' from this list by key, such as "Selector16".
        mContextMenuStrip.ImageList = vImageList
    End Sub

    '機能：メニューの追加
    '引数：pClick　クリックイベントのデリゲート
    '戻値：なし
    Public Overloads Overrides Sub AddCustomMenu(ByRef pClick As dClick)
        Dim vMenuItem As ToolStripMenuItem
        Dim vMenu As ContextMenuStrip

        vMenu = Me.mContextMenuStrip

        ' Clearing comes first so the items added below start a fresh list; DisplayMenu looks them
        ' up by name, so each name must stay unique within its own item collection.
        MenuItemClear()

        '-----ここから挿入関係のﾒﾆｭｰ-----
        vMenuItem = AddSubMenu(vMenu.Items, "Selector", "セレクタの挿入(&S)", "Selector16")
        '-----セレクタの挿入-----
        AddMenu(pClick, vMenuItem.DropDownItems, "PrevInsert", "ノードの直前に挿入(&P)", "PrevInsert", "", Keys.Control Or Keys.I).Image = Me.mContextMenuStrip.ImageList.Images("Selector16")

        ' Submenu entries are added without an image key, and the returned item then gets its icon
        ' straight from the image list, using the same key as the AddSubMenu call above.
        AddMenu(pClick, vMenuItem.DropDownItems, "NextInsert", "ノードの直後に挿入(&N)", "NextInsert", "", Keys.Alt Or Keys.Control Or Keys.I).Image = Me.mContextMenuStrip.ImageList.Images("Selector16")

        AddMenu(pClick, vMenuItem.DropDownItems, "Insert", "ノードの中に挿入(&I)", "Insert", "", Keys.Shift Or Keys.Control Or Keys.I).Image = Me.mContextMenuStrip.ImageList.Images("Selector16")

        'コメント
        vMenuItem = AddSubMenu(vMenu.Items, "Comment", "コメントの挿入(&O)", "Comment16")
        AddMenu(pClick, vMenuItem.DropDownItems, "PrevCommentInsert", "ノードの直前に挿入(&P)", "PrevCommentInsert", "", Keys.Control Or Keys.M).Image = Me.mContextMenuStrip.ImageList.Images("Comment16")

        AddMenu(pClick, vMenuItem.DropDownItems, "NextCommentInsert", "ノードの直後に挿入(&N)", "NextCommentInsert", "", Keys.Alt Or Keys.Control Or Keys.M).Image = Me.mContextMenuStrip.ImageList.Images("Comment16")

        AddMenu(pClick, vMenuItem.DropDownItems, "CommentInsert", "ノードの中に挿入(&I)", "CommentInsert", "", Keys.Shift Or Keys.Control Or Keys.M).Image = Me.mContextMenuStrip.ImageList.Images("Comment16")

        'AtRule
        vMenuItem = AddSubMenu(vMenu.Items, "AtRule", "@ruleの挿入(&T)", "AtRule16")
        AddMenu(pClick, vMenuItem.DropDownItems, "PrevAtRuleInsert", "ノードの直前に挿入(&P)", "PrevAtRuleInsert", "", Keys.Control Or Keys.O).Image = Me.mContextMenuStrip.ImageList.Images("AtRule16")

        AddMenu(pClick, vMenuItem.DropDownItems, "NextAtRuleInsert", "ノードの直後に挿入(&N)", "NextAtRuleInsert", "", Keys.Alt Or Keys.Control Or Keys.O).Image = Me.mContextMenuStrip.ImageList.Images("AtRule16")

        AddMenu(pClick, vMenuItem.DropDownItems, "AtRuleInsert", "ノードの中に挿入(&I)", "AtRuleInsert", "", Keys.Shift Or Keys.Control Or Keys.O).Image = Me.mContextMenuStrip.ImageList.Images("AtRule16")

        '解析除外文字列
        vMenuItem = AddSubMenu(vMenu.Items, "Exclusion", "解析除外文字列の挿入(&E)", "Exclusion16")
        AddMenu(pClick, vMenuItem.DropDownItems, "PrevExclusionInsert", "ノードの直前に挿入(&P)", "PrevExclusionInsert", "", Keys.Control Or Keys.N).Image = Me.mContextMenuStrip.ImageList.Images("Exclusion16")

        AddMenu(pClick, vMenuItem.DropDownItems, "NextExclusionInsert", "ノードの直後に挿入(&N)", "NextExclusionInsert", "", Keys.Alt Or Keys.Control Or Keys.N).Image = Me.mContextMenuStrip.ImageList.Images("Exclusion16")

        AddMenu(pClick, vMenuItem.DropDownItems, "ExclusionInsert", "ノードの中に挿入(&I)", "ExclusionInsert", "", Keys.Shift Or Keys.Control Or Keys.N).Image = Me.mContextMenuStrip.ImageList.Images("Exclusion16")

        '-----ここからコンボ-----
        AddSeparator("")
        '-----切り取り-----
        AddMenu(pClick, vMenu.Items, "Cut", "切り取り(&X)", "Cut", "Cut16", Keys.Control Or Keys.X)

        '-----チェックされているノードだけ切り取り-----
        vMenuItem = AddSubMenu(vMenu.Items, "CutOnlyChecked", "チェックされているノードだけ切り取り(&H)", "CutCheck16")

        ' The submenu and its first entry share the name CutOnlyChecked; this works because they
        ' sit in different collections, vMenu.Items and the submenu's DropDownItems, and
        ' DisplayMenu reaches the child entries only through the cast parent.
        AddMenu(pClick, vMenuItem.DropDownItems, "CutOnlyChecked", "選択中のノードから(&T)", "CutOnlyChecked", "", Keys.Shift Or Keys.Control Or Keys.X)

        '親ノードから
        AddMenu(pClick, vMenuItem.DropDownItems, "ParentCutOnlyChecked", "親ノードから(&P)", "ParentCutOnlyChecked", "", Keys.None)

        '-----コピー-----
        AddSeparator("")
        AddMenu(pClick, vMenu.Items, "Copy", "コピー(&C)", "Copy", "Copy16", Keys.Control Or Keys.C)

        'チェックされているノードだけコピー
        vMenuItem = AddSubMenu(vMenu.Items, "CopyOnlyChecked", "チェックされているノードだけコピー(&G)", "CopyCheck16")

        AddMenu(pClick, vMenuItem.DropDownItems, "CopyOnlyChecked", "選択中のノードから(&T)", "CopyOnlyChecked", "", Keys.Shift Or Keys.Control Or Keys.C)

        '親ノードから
        AddMenu(pClick, vMenuItem.DropDownItems, "ParentCopyOnlyChecked", "親ノードから(&P)", "ParentCopyOnlyChecked", "", Keys.None)

        '-----貼り付け-----
        AddSeparator("")
        ' The three paste entries mirror the insert positions: Ctrl+V before the node, Ctrl+Alt+V
        ' after it, Ctrl+Shift+V inside it.
        AddMenu(pClick, vMenu.Items, "PrevPaste", "直前に貼り付け(&P)", "PrevPaste", "Paste16", Keys.Control Or Keys.V)
        AddMenu(pClick, vMenu.Items, "NextPaste", "直後に貼り付け(&K)", "NextPaste", "Paste16", Keys.Alt Or Keys.Control Or Keys.V)
        AddMenu(pClick, vMenu.Items, "Paste", "ノードの中に貼り付け(&I)", "Paste", "", Keys.Control Or Keys.Shift Or Keys.V)

        '-----削除-----
        AddMenu(pClick, vMenu.Items, "Delete", "削除(&D)", "Delete", "Delete16", Keys.Delete)

        'チェックされているノードだけ
        AddMenu(pClick, vMenu.Items, "DeleteOnlyChecked", "チェックされているノードだけ削除(&U)", "DeleteOnlyChecked", "", Keys.Control Or Keys.Delete)

        '-----チェック関係-----
        AddSeparator("")
        '-----すべてチェック-----
        AddMenu(pClick, vMenu.Items, "AllCheck", "全てチェック(&A)", "AllCheck", "Check16", Keys.Control Or Keys.A)

        '-----次のチェックまで全てチェック-----
        AddMenu(pClick, vMenu.Items, "NextAllCheck", "次のチェックまで全てチェック(&N)", "NextAllCheck", "NextCheck16", Keys.Shift Or Keys.Control Or Keys.A)

        '-----すべてチェックはずし-----
        AddMenu(pClick, vMenu.Items, "AllUnCheck", "全てチェックを外す(&F)", "AllUnCheck", "CheckOff16", Keys.Control Or Keys.U)

        '-----チェック条件指定チェック
        AddMenu(pClick, vMenu.Items, "CheckCondition", "条件を指定してチェック(&J)...", "CheckCondition", "CheckDialog16", Keys.Control Or Keys.Shift Or Keys.W)

        '-----展開、折り畳み関係-----
        AddSeparator("")
        '-----すべて展開-----
        AddMenu(pClick, vMenu.Items, "Expand", "全て展開する(&B)", "Expand", "", Keys.Control Or Keys.E)

        '-----全て折りたたむ-----
        AddMenu(pClick, vMenu.Items, "Collapse", "全て折りたたむ(&M)", "Collapse", "", Keys.Control Or Keys.L)

        '-----上下関係-----
        AddSeparator("UpDownSeparator")

        '-----上へ-----
        AddMenu(pClick, vMenu.Items, "Up", "上へ(&Q)", "Up", "Up16", Keys.Control Or Keys.Up)

        '-----下へ-----
        AddMenu(pClick, vMenu.Items, "Down", "下へ(&R)", "Down", "Down16", Keys.Control Or Keys.Down)

        '-----一括編集-----
        AddSeparator("AttributeEditorSeparator")
        ' Only the two named separators, UpDownSeparator and AttributeEditorSeparator, are
        ' switched by DisplayMenu; the unnamed ones are not addressed there.
        AddMenu(pClick, vMenu.Items, "AttributeEditor", "一括編集(&Y)...", "AttributeEditor", "AttributeEeitor16", Keys.Control Or Keys.R)

        vMenu = Nothing

    End Sub

    '機能：メニューの表示
    '引数：vTreeNode　現在のツリーノード
    '戻値：なし
    Public Overloads Overrides Sub DisplayMenu(ByRef vTreeNode As System.Windows.Forms.TreeNode)
        ' Adapts the menu to the clicked node, which it stores in mTreeNode. A node without a
        ' parent is the top of the tree, so only inserting or pasting inside it is offered and
        ' every before/after, cut, delete, move and parent-based command is switched off. For any
        ' other node the before/after commands are switched on, and inside-insert and inside-paste
        ' depend on the node's type.
        Dim vMenu As ContextMenuStrip

        mTreeNode = vTreeNode

        vMenu = Me.mContextMenuStrip

        '親がいる場合
        If Me.mTreeNode.Parent IsNot Nothing Then
            'コメント、at、解析除外文字列なら
            If vTreeNode.Tag = "AtRuleType" Or _
               vTreeNode.Tag = "ExclusionType" Or _
               vTreeNode.Tag = "CommentType" Then

                ' Comment, @rule and excluded-text nodes get no inside insert and no inside paste;
                ' any other child node, such as a selector, gets them. The Tag is compared as a
                ' string, so a node whose Tag is none of these three falls to the Else branch.
                MenuItemSwitch(CType(vMenu.Items("Selector"), ToolStripMenuItem).DropDownItems("Insert"), False)
                MenuItemSwitch(CType(vMenu.Items("Comment"), ToolStripMenuItem).DropDownItems("CommentInsert"), False)
                MenuItemSwitch(CType(vMenu.Items("AtRule"), ToolStripMenuItem).DropDownItems("AtRuleInsert"), False)
                MenuItemSwitch(CType(vMenu.Items("Exclusion"), ToolStripMenuItem).DropDownItems("ExclusionInsert"), False)
                MenuItemSwitch(vMenu.Items("Paste"), False)
            Else
                MenuItemSwitch(CType(vMenu.Items("Selector"), ToolStripMenuItem).DropDownItems("Insert"), True)
                MenuItemSwitch(CType(vMenu.Items("Comment"), ToolStripMenuItem).DropDownItems("CommentInsert"), True)
                MenuItemSwitch(CType(vMenu.Items("AtRule"), ToolStripMenuItem).DropDownItems("AtRuleInsert"), True)
                MenuItemSwitch(CType(vMenu.Items("Exclusion"), ToolStripMenuItem).DropDownItems("ExclusionInsert"), True)
                MenuItemSwitch(vMenu.Items("Paste"), True)
            End If

            MenuItemSwitch(CType(vMenu.Items("Selector"), ToolStripMenuItem).DropDownItems("PrevInsert"), True)
            MenuItemSwitch(CType(vMenu.Items("Selector"), ToolStripMenuItem).DropDownItems("NextInsert"), True)
            MenuItemSwitch(CType(vMenu.Items("Comment"), ToolStripMenuItem).DropDownItems("PrevCommentInsert"), True)
            MenuItemSwitch(CType(vMenu.Items("Comment"), ToolStripMenuItem).DropDownItems("NextCommentInsert"), True)
            MenuItemSwitch(CType(vMenu.Items("AtRule"), ToolStripMenuItem).DropDownItems("PrevAtRuleInsert"), True)
            MenuItemSwitch(CType(vMenu.Items("AtRule"), ToolStripMenuItem).DropDownItems("NextAtRuleInsert"), True)
            MenuItemSwitch(CType(vMenu.Items("Exclusion"), ToolStripMenuItem).DropDownItems("PrevExclusionInsert"), True)
            MenuItemSwitch(CType(vMenu.Items("Exclusion"), ToolStripMenuItem).DropDownItems("NextExclusionInsert"), True)
            MenuItemSwitch(vMenu.Items("Cut"), True)
            MenuItemSwitch(CType(vMenu.Items("CutOnlyChecked"), ToolStripMenuItem).DropDownItems("ParentCutOnlyChecked"), True)
            MenuItemSwitch(CType(vMenu.Items("CopyOnlyChecked"), ToolStripMenuItem).DropDownItems("ParentCopyOnlyChecked"), True)
            MenuItemSwitch(vMenu.Items("PrevPaste"), True)
            MenuItemSwitch(vMenu.Items("NextPaste"), True)
            MenuItemSwitch(vMenu.Items("Delete"), True)
            MenuItemSwitch(vMenu.Items("NextAllCheck"), True)
            MenuItemSwitch(vMenu.Items("UpDownSeparator"), True)
            MenuItemSwitch(vMenu.Items("Up"), True)
            MenuItemSwitch(vMenu.Items("Down"), True)

            ' After the switch calls, the Enabled settings below still decide whether Up and Down
            ' can be clicked, so either entry can end up greyed out.
            MenuItemSwitch(vMenu.Items("Up"), True)
            MenuItemSwitch(vMenu.Items("Down"), True)

            '自分が先頭なら
            If mTreeNode.Index = 0 Then
                ' Up is disabled for the first child, Index 0, because there is no earlier sibling
                ' to move above.
                vMenu.Items("Up").Enabled = False
            Else
                vMenu.Items("Up").Enabled = True
            End If

            '自分につながっている後続が無ければ
            If mTreeNode.Parent IsNot Nothing Then
                ' Down is disabled for the last child: with three siblings the indexes run 0 to 2,
                ' Count - 1 is 2, so the node at index 2 cannot move further down.
                If mTreeNode.Index = mTreeNode.Parent.Nodes.Count - 1 Then
                    vMenu.Items("Down").Enabled = False
                Else
                    vMenu.Items("Down").Enabled = True
                End If
            Else
                vMenu.Items("Down").Enabled = False
            End If

            '一括編集
            If CStr(mTreeNode.Tag) = "SelectorType" Then
                ' Bulk edit and its separator are switched on only for nodes tagged SelectorType.
                MenuItemSwitch(vMenu.Items("AttributeEditorSeparator"), True)
                MenuItemSwitch(vMenu.Items("AttributeEditor"), True)
            Else
                MenuItemSwitch(vMenu.Items("AttributeEditorSeparator"), False)
                MenuItemSwitch(vMenu.Items("AttributeEditor"), False)
            End If
        Else
            '挿入関係
            MenuItemSwitch(CType(vMenu.Items("Selector"), ToolStripMenuItem).DropDownItems("Insert"), True)
            MenuItemSwitch(CType(vMenu.Items("Comment"), ToolStripMenuItem).DropDownItems("CommentInsert"), True)
            MenuItemSwitch(CType(vMenu.Items("AtRule"), ToolStripMenuItem).DropDownItems("AtRuleInsert"), True)
            MenuItemSwitch(CType(vMenu.Items("Exclusion"), ToolStripMenuItem).DropDownItems("ExclusionInsert"), True)
            MenuItemSwitch(vMenu.Items("Paste"), True)

            MenuItemSwitch(CType(vMenu.Items("Selector"), ToolStripMenuItem).DropDownItems("PrevInsert"), False)
            MenuItemSwitch(CType(vMenu.Items("Selector"), ToolStripMenuItem).DropDownItems("NextInsert"), False)
            MenuItemSwitch(CType(vMenu.Items("Comment"), ToolStripMenuItem).DropDownItems("PrevCommentInsert"), False)
            MenuItemSwitch(CType(vMenu.Items("Comment"), ToolStripMenuItem).DropDownItems("NextCommentInsert"), False)
            MenuItemSwitch(CType(vMenu.Items("AtRule"), ToolStripMenuItem).DropDownItems("PrevAtRuleInsert"), False)
            MenuItemSwitch(CType(vMenu.Items("AtRule"), ToolStripMenuItem).DropDownItems("NextAtRuleInsert"), False)
            MenuItemSwitch(CType(vMenu.Items("Exclusion"), ToolStripMenuItem).DropDownItems("PrevExclusionInsert"), False)
            MenuItemSwitch(CType(vMenu.Items("Exclusion"), ToolStripMenuItem).DropDownItems("NextExclusionInsert"), False)
            MenuItemSwitch(vMenu.Items("Cut"), False)
            MenuItemSwitch(CType(vMenu.Items("CutOnlyChecked"), ToolStripMenuItem).DropDownItems("ParentCutOnlyChecked"), False)
            MenuItemSwitch(CType(vMenu.Items("CopyOnlyChecked"), ToolStripMenuItem).DropDownItems("ParentCopyOnlyChecked"), False)
            MenuItemSwitch(vMenu.Items("PrevPaste"), False)
            MenuItemSwitch(vMenu.Items("NextPaste"), False)
            MenuItemSwitch(vMenu.Items("Delete"), False)
            MenuItemSwitch(vMenu.Items("NextAllCheck"), False)
            MenuItemSwitch(vMenu.Items("UpDownSeparator"), False)
            MenuItemSwitch(vMenu.Items("Up"), False)
            MenuItemSwitch(vMenu.Items("Down"), False)

            MenuItemSwitch(vMenu.Items("Up"), False)
            MenuItemSwitch(vMenu.Items("Down"), False)

            ' At the root, bulk edit is switched on regardless of the Tag, unlike child nodes
            ' where it depends on SelectorType.
            MenuItemSwitch(vMenu.Items("AttributeEditorSeparator"), True)
            MenuItemSwitch(vMenu.Items("AttributeEditor"), True)
        End If

        vMenu = Nothing

    End Sub

    '機能：メニューの表示
    '引数：vTreeNode　現在のツリーノード
    '　　　vEmptyElement　空要素タグ
    '戻値：なし
    Public Overloads Overrides Sub DisplayMenu(ByRef vTreeNode As System.Windows.Forms.TreeNode, ByRef vEmptyElement As Hashtable)

    End Sub

    '機能：メニューの設定
    '引数：なし
    '戻値：なし
    Public Overrides Sub SetMainMenu()
        'タグ一括置換を使用不可にする
        CType(mForm, FormMarkupMain).mnuVTagBatchReplace.Enabled = False

    End Sub
End Class
