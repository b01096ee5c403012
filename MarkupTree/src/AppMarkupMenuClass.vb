' Builds and updates the right-click menu of the markup tree editor. AddCustomMenu creates every
' item once and gives each a fixed string name. DisplayMenu receives the clicked node and a table
' of empty elements, then looks those items up by name to switch them on or off. It applies the
' application's per-feature switches first, then narrows the choice by whether the node has a
' parent, whether its tag text starts with STYLE or SCRIPT, and whether it is an empty element,
' and last hides every insert group for StyleType and ScriptType nodes. The constructor has to run
' before AddCustomMenu, because all menu images come from the image list it attaches.
Imports System.Text.RegularExpressions
Imports MarkupTreeLib

''' <summary>
''' マークアップテキストエディターメニュークラス
''' </summary>
''' <remarks></remarks>
Public Class AppMarkupMenuClass
    Inherits AppBaseMenuClass

    ''' <summary>
    ''' Set only by DisplayMenu to the table it was given, so it always reflects the most recent
    ''' call.
    ''' </summary>
    Private mEmptyElement As System.Collections.Hashtable

    ''' <summary>
    ''' Returns the node stored by the last DisplayMenu call, so callers read the node the
    ''' visibility rules were worked out for; assigning it from outside changes the node without
    ''' recomputing the menu.
    ''' </summary>
    Public Overrides Property TreeNode As System.Windows.Forms.TreeNode
        Get
            Return mTreeNode
        End Get
        Set(value As System.Windows.Forms.TreeNode)
            mTreeNode = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the application, tree control and settings for later use and attaches the shared image
    ''' list to the context menu. vSetting and vImageList are passed ByRef but are only read here.
    ''' </summary>
    Public Sub New(ByVal vForm As System.Windows.Forms.Form, ByVal vApplication As AppMarkupApplicationClass, ByVal vTreeCtrl As MarkupTreeLib.BelvoRo.VB.TreeAndPanelContorlClass, ByRef vSetting As MarkupTreeLib.BelvoRo.VB.DataClass, ByRef vImageList As ImageList)
        MyBase.New(vForm)
        ' DisplayMenu casts this back with DirectCast to reach GetMarkupItemEnabled and
        ' isEmptyElementByNode.
        MyClass.mApp = vApplication
        MyClass.mTreeCtrl = vTreeCtrl
        MyClass.mSetting = vSetting
        ' Every image lookup in AddCustomMenu reads MyClass.mContextMenuStrip.ImageList, so the
        ' list must be attached before the menu is built, or those lookups hit Nothing.
        MyClass.mContextMenuStrip.ImageList = vImageList
    End Sub

    ''' <summary>
    ''' メニューの追加
    ''' </summary>
    ''' <param name="pClick"></param>
    ''' <remarks></remarks>
    Public Overrides Sub AddCustomMenu(ByRef pClick As MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass.dClick)
        ' Each item gets a string name as its third argument, and DisplayMenu finds items only
        ' through Items(name) and DropDownItems(name). Those return Nothing for an unknown key, so
        ' renaming an item here without changing DisplayMenu makes the chained
        ' CType(...).DropDownItems lookups there throw NullReferenceException. Only the separators
        ' given a name ("InsertSeparator", "UpDownSeparator", "AttributeEditorSeparator") can be
        ' found and toggled later.
        With MyClass.mContextMenuStrip
            ' Holds the current top-level group while its children are added; it is reassigned for
            ' each group.
            Dim mnuParent As System.Windows.Forms.ToolStripMenuItem
            ' Holds the second-level group under "OtherInsert" while its before, after and inside
            ' items are added.
            Dim mnuParent2 As System.Windows.Forms.ToolStripMenuItem

            '-----------------
            'メニュー作成
            '-----------------
            Call MenuItemClear()

            'script style
            AddMenu(pClick, .Items, "ScriptInsert", "スクリプトの挿入(&T)", "ScriptInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("Text16")
            ' Script and style items sit at the top level with no shortcut. Their empty sixth
            ' argument is paired with an image set directly from the list by key. DisplayMenu
            ' later shows them only on a matching SCRIPT or STYLE tag.
            AddMenu(pClick, .Items, "StyleInsert", "スタイルの挿入(&T)", "StyleInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("Text16")

            'タグの挿入(&T)
            mnuParent = AddSubMenu(.Items, "Tag", "タグの挿入(&T)", "Tag16")
            AddMenu(pClick, mnuParent.DropDownItems, "PrevInsert", "ノードの直前に挿入(&P)", "PrevInsert", "", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I).Image = MyClass.mContextMenuStrip.ImageList.Images("Tag16")
            AddMenu(pClick, mnuParent.DropDownItems, "NextInsert", "ノードの直後に挿入(&N)", "NextInsert", "", System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I).Image = MyClass.mContextMenuStrip.ImageList.Images("Tag16")
            AddMenu(pClick, mnuParent.DropDownItems, "Insert", "ノードの中に挿入(&I)", "Insert", "", System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I).Image = MyClass.mContextMenuStrip.ImageList.Images("Tag16")

            'コメントの挿入(&O)
            mnuParent = AddSubMenu(.Items, "Comment", "コメントの挿入(&O)", "Comment16")
            ' Comments use the same before, after and inside modifier scheme with the letter M.
            AddMenu(pClick, mnuParent.DropDownItems, "PrevCommentInsert", "ノードの直前に挿入(&P)", "PrevCommentInsert", "", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M).Image = MyClass.mContextMenuStrip.ImageList.Images("Comment16")
            AddMenu(pClick, mnuParent.DropDownItems, "NextCommentInsert", "ノードの直後に挿入(&N)", "NextCommentInsert", "", System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M).Image = MyClass.mContextMenuStrip.ImageList.Images("Comment16")
            AddMenu(pClick, mnuParent.DropDownItems, "CommentInsert", "ノードの中に挿入(&I)", "CommentInsert", "", System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M).Image = MyClass.mContextMenuStrip.ImageList.Images("Comment16")

            'テキストの挿入(&E)
            mnuParent = AddSubMenu(.Items, "Text", "テキストの挿入(&E)", "Text16")
            ' Text nodes use the same scheme with T, so Ctrl+T inserts before the node, Ctrl+Alt+T
            ' after it and Ctrl+Shift+T inside it.
            AddMenu(pClick, mnuParent.DropDownItems, "PrevTextInsert", "ノードの直前に挿入(&P)", "PrevTextInsert", "", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T).Image = MyClass.mContextMenuStrip.ImageList.Images("Text16")
            AddMenu(pClick, mnuParent.DropDownItems, "NextTextInsert", "ノードの直後に挿入(&N)", "NextTextInsert", "", System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T).Image = MyClass.mContextMenuStrip.ImageList.Images("Text16")
            AddMenu(pClick, mnuParent.DropDownItems, "TextInsert", "ノードの中に挿入(&I)", "TextInsert", "", System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T).Image = MyClass.mContextMenuStrip.ImageList.Images("Text16")

            'その他の挿入(&S)
            mnuParent = AddSubMenu(.Items, "OtherInsert", "その他の挿入(&S)", "")

            'ASPの挿入(&A)
            mnuParent2 = AddSubMenu(mnuParent.DropDownItems, "ASPInnerScript", "ASPの挿入(&A)", "InnerScript16")
            ' "OtherInsert" holds six nested groups: ASP, PHP, ! declaration, ? declaration,
            ' conditional section and virtual tag. Each holds the same before, after and inside
            ' trio, and its image is assigned here from the list.
            mnuParent2.Image = MyClass.mContextMenuStrip.ImageList.Images("InnerScript16")
            ' DisplayMenu reaches these items by a two-level path, OtherInsert → ASPInnerScript →
            ' PrevASPInsert, so both group and item names are part of the lookup key.
            AddMenu(pClick, mnuParent2.DropDownItems, "PrevASPInsert", "ノードの直前に挿入(&P)", "PrevASPInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("InnerScript16")
            AddMenu(pClick, mnuParent2.DropDownItems, "NextASPInsert", "ノードの直後に挿入(&N)", "NextASPInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("InnerScript16")
            AddMenu(pClick, mnuParent2.DropDownItems, "ASPInsert", "ノードの中に挿入(&I)", "ASPInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("InnerScript16")
            'PHPの挿入(&P)
            mnuParent2 = AddSubMenu(mnuParent.DropDownItems, "PHPInnerScript", "PHPの挿入(&P)", "InnerScript16")
            mnuParent2.Image = MyClass.mContextMenuStrip.ImageList.Images("InnerScript16")
            AddMenu(pClick, mnuParent2.DropDownItems, "PrevPHPInsert", "ノードの直前に挿入(&P)", "PrevPHPInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("InnerScript16")
            AddMenu(pClick, mnuParent2.DropDownItems, "NextPHPInsert", "ノードの直後に挿入(&N)", "NextPHPInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("InnerScript16")
            AddMenu(pClick, mnuParent2.DropDownItems, "PHPInsert", "ノードの中に挿入(&I)", "PHPInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("InnerScript16")
            '!宣言の挿入(&E)
            mnuParent2 = AddSubMenu(mnuParent.DropDownItems, "Exclamation", "!宣言の挿入(&E)", "Exclamation16")
            mnuParent2.Image = MyClass.mContextMenuStrip.ImageList.Images("Exclamation16")
            AddMenu(pClick, mnuParent2.DropDownItems, "PrevExclamationInsert", "ノードの直前に挿入(&P)", "PrevExclamationInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("Exclamation16")
            AddMenu(pClick, mnuParent2.DropDownItems, "NextExclamationInsert", "ノードの直後に挿入(&N)", "NextExclamationInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("Exclamation16")
            AddMenu(pClick, mnuParent2.DropDownItems, "ExclamationInsert", "ノードの中に挿入(&I)", "ExclamationInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("Exclamation16")
            '?宣言の挿入(&Q)
            mnuParent2 = AddSubMenu(mnuParent.DropDownItems, "Question", "?宣言の挿入(&Q)", "Question16")
            mnuParent2.Image = MyClass.mContextMenuStrip.ImageList.Images("Question16")
            AddMenu(pClick, mnuParent2.DropDownItems, "PrevQuestionInsert", "ノードの直前に挿入(&P)", "PrevQuestionInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("Question16")
            AddMenu(pClick, mnuParent2.DropDownItems, "NextQuestionInsert", "ノードの直後に挿入(&N)", "NextQuestionInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("Question16")
            AddMenu(pClick, mnuParent2.DropDownItems, "QuestionInsert", "ノードの中に挿入(&I)", "QuestionInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("Question16")
            '条件セクションの挿入(&C)
            mnuParent2 = AddSubMenu(mnuParent.DropDownItems, "ConditionalSection", "条件セクションの挿入(&C)", "ConditionalSection16")
            mnuParent2.Image = MyClass.mContextMenuStrip.ImageList.Images("ConditionalSection16")
            ' Item names here must match the strings DisplayMenu uses under "ConditionalSection",
            ' whose group flag is read with the key "chkMarkupConditionalSelction".
            AddMenu(pClick, mnuParent2.DropDownItems, "PrevConditionalSectionInsert", "ノードの直前に挿入(&P)", "PrevConditionalSectionInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("ConditionalSection16")
            AddMenu(pClick, mnuParent2.DropDownItems, "NextConditionalSectionInsert", "ノードの直後に挿入(&N)", "NextConditionalSectionInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("ConditionalSection16")
            AddMenu(pClick, mnuParent2.DropDownItems, "ConditionalSectionInsert", "ノードの中に挿入(&I)", "ConditionalSectionInsert", "", Nothing).Image = MyClass.mContextMenuStrip.ImageList.Images("ConditionalSection16")

            '仮想タグの挿入(&V)
            mnuParent2 = AddSubMenu(mnuParent.DropDownItems, "VirtualTag", "仮想タグの挿入(&V)", "VirtualTag16")
            mnuParent2.Image = MyClass.mContextMenuStrip.ImageList.Images("VirtualTag16")
            ' Virtual tags are the only "OtherInsert" group with keyboard shortcuts; they use R:
            ' Ctrl+R before, Ctrl+Alt+R after, Ctrl+Shift+R inside.
            AddMenu(pClick, mnuParent2.DropDownItems, "PrevVirtualTagInsert", "ノードの直前に挿入(&P)", "PrevVirtualTagInsert", "", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R).Image = MyClass.mContextMenuStrip.ImageList.Images("VirtualTag16")
            AddMenu(pClick, mnuParent2.DropDownItems, "NextVirtualTagInsert", "ノードの直後に挿入(&N)", "NextVirtualTagInsert", "", System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R).Image = MyClass.mContextMenuStrip.ImageList.Images("VirtualTag16")
            AddMenu(pClick, mnuParent2.DropDownItems, "VirtualTagInsert", "ノードの中に挿入(&I)", "VirtualTagInsert", "", System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R).Image = MyClass.mContextMenuStrip.ImageList.Images("VirtualTag16")

            '-------------
            Call AddSeparator("InsertSeparator")

            '切り取り(&X)
            Call AddMenu(pClick, .Items, "Cut", "切り取り(&X)", "Cut", "Cut16", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X)

            ' Reused for the cut submenu and then the copy submenu.
            Dim mnuSubParent As Windows.Forms.ToolStripMenuItem
            ' The submenu and its first child both carry the name "CutOnlyChecked". They live in
            ' different collections, so .Items("CutOnlyChecked") in DisplayMenu returns the
            ' submenu, and DropDownItems is needed to reach the child.
            mnuSubParent = AddSubMenu(.Items, "CutOnlyChecked", "チェックされているノードだけ切り取り(&H)", "CutCheck16")

            ' Ctrl+Shift+X is the checked-only cut from the selected node. The parent variant has
            ' no shortcut, and DisplayMenu switches it off for a node without a parent.
            Call AddMenu(pClick, mnuSubParent.DropDownItems, "CutOnlyChecked", "選択中のノードから(&T)", "CutOnlyChecked", "", Windows.Forms.Keys.Control Or Windows.Forms.Keys.Shift Or Windows.Forms.Keys.X)
            Call AddMenu(pClick, mnuSubParent.DropDownItems, "ParentCutOnlyChecked", "親ノードから(&P)", "ParentCutOnlyChecked", "", Nothing)
            '-------------
            Call AddSeparator("")

            'コピー(&C)
            Call AddMenu(pClick, .Items, "Copy", "コピー(&C)", "Copy", "Copy16", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C)

            ' Copy mirrors cut, with the submenu and first child both named "CopyOnlyChecked" and
            ' Ctrl+Shift+C on the first child.
            mnuSubParent = AddSubMenu(.Items, "CopyOnlyChecked", "チェックされているノードだけコピー(&G)", "CopyCheck16")

            Call AddMenu(pClick, mnuSubParent.DropDownItems, "CopyOnlyChecked", "選択中のノードから(&T)", "CopyOnlyChecked", "", Windows.Forms.Keys.Control Or Windows.Forms.Keys.Shift Or Windows.Forms.Keys.C)
            ' Like its cut counterpart, this parent-based item depends on the node having a
            ' parent.
            Call AddMenu(pClick, mnuSubParent.DropDownItems, "ParentCopyOnlyChecked", "親ノードから(&P)", "ParentCopyOnlyChecked", "", Nothing)

            '-------------
            Call AddSeparator("")

            '貼り付け
            Call AddMenu(pClick, .Items, "PrevPaste", "直前に貼り付け(&P)", "PrevPaste", "Paste16", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V)
            ' Paste uses V with the same modifier scheme. Before and after paste follow the parent
            ' rule, while inside paste ("Paste") follows the same rule as every "inside" insert
            ' item.
            Call AddMenu(pClick, .Items, "NextPaste", "直後に貼り付け(&K)", "NextPaste", "Paste16", System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V)
            ' Ctrl+Shift+V, the inside paste, is switched together with the "inside" insert items
            ' through mEnable in DisplayMenu.
            Call AddMenu(pClick, .Items, "Paste", "ノードの中に貼り付け(&I)", "Paste", "", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.V)

            '-------------
            Call AddSeparator("")

            '削除(&D)
            Call AddMenu(pClick, .Items, "Delete", "削除(&D)", "Delete", "Delete16", System.Windows.Forms.Keys.Delete)
            ' DisplayMenu never references DeleteOnlyChecked, AllCheck, AllUnCheck,
            ' CheckCondition, Expand or Collapse, so it leaves them as built here for every node.
            Call AddMenu(pClick, .Items, "DeleteOnlyChecked", "チェックされているノードだけ削除(&U)", "DeleteOnlyChecked", "", Windows.Forms.Keys.Delete Or Windows.Forms.Keys.Control)

            '-------------
            Call AddSeparator("")

            'チェック
            Call AddMenu(pClick, .Items, "AllCheck", "全てチェック(&A)", "AllCheck", "Check16", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A)
            ' Unlike the other check items, NextAllCheck is switched by DisplayMenu and needs a
            ' parent.
            Call AddMenu(pClick, .Items, "NextAllCheck", "次のチェックまで全てチェック(&N)", "NextAllCheck", "NextCheck16", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.A)
            Call AddMenu(pClick, .Items, "AllUnCheck", "全てチェックを外す(&F)", "AllUnCheck", "CheckOff16", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U)

            '条件を指定してチェック(&J)...
            Call AddMenu(pClick, .Items, "CheckCondition", "条件を指定してチェック(&J)...", "CheckCondition", "CheckDialog16", System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W)

            '-------------
            Call AddSeparator("")

            '全て展開する(&B)
            Call AddMenu(pClick, .Items, "Expand", "全て展開する(&B)", "Expand", "", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E)
            '全て折りたたむ(&M)
            Call AddMenu(pClick, .Items, "Collapse", "全て折りたたむ(&M)", "Collapse", "", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L)

            '-------------
            Call AddSeparator("UpDownSeparator")

            'マウス操作で入れ替えで対応
            '上へ(&Q)
            Call AddMenu(pClick, .Items, "Up", "上へ(&Q)", "Up", "Up16", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Up)
            '下へ(&R)
            Call AddMenu(pClick, .Items, "Down", "下へ(&R)", "Down", "Down16", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Down)

            '-------------
            Call AddSeparator("AttributeEditorSeparator")

            '一括編集(&Y)...
            Call AddMenu(pClick, .Items, "AttributeEditor", "一括編集(&Y)...", "AttributeEditor", "AttributeEeitor16", System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B)

        End With
    End Sub

    ''' <summary>
    ''' メニューの表示設定
    ''' </summary>
    ''' <param name="vTreeNode"></param>
    ''' <remarks></remarks>
    Public Overrides Sub DisplayMenu(ByRef vTreeNode As System.Windows.Forms.TreeNode, ByRef vEmptyElement As System.Collections.Hashtable)
        ' Each flag is read from the application on every call, so a changed setting takes effect
        ' the next time the menu is prepared. Keys are passed as they stand.
        Dim vScriptEnabled As Boolean = DirectCast(mApp, AppMarkupApplicationClass).GetMarkupItemEnabled("chkMarkupScript")
        Dim vStyleEnabled As Boolean = DirectCast(mApp, AppMarkupApplicationClass).GetMarkupItemEnabled("chkMarkupStyle")

        ' These six flags decide whether each "OtherInsert" subgroup is switched on, before the
        ' item-level rules below run on its children.
        Dim vAspEnabled As Boolean = DirectCast(mApp, AppMarkupApplicationClass).GetMarkupItemEnabled("chkMarkupAsp")
        Dim vPhpEnabled As Boolean = DirectCast(mApp, AppMarkupApplicationClass).GetMarkupItemEnabled("chkMarkupPhp")
        Dim vExclamationEnabled As Boolean = DirectCast(mApp, AppMarkupApplicationClass).GetMarkupItemEnabled("chkMarkupExclamation")
        Dim vQuestionEnabled As Boolean = DirectCast(mApp, AppMarkupApplicationClass).GetMarkupItemEnabled("chkMarkupQuestion")
        Dim vConditionalSectionEnabled As Boolean = DirectCast(mApp, AppMarkupApplicationClass).GetMarkupItemEnabled("chkMarkupConditionalSelction")
        Dim vVirtualTagEnabled As Boolean = DirectCast(mApp, AppMarkupApplicationClass).GetMarkupItemEnabled("chkVirtualTag")

        ' Starts False and becomes True only when the node may take content inside it. It then
        ' drives every "inside" item and the inside paste as one set.
        Dim mEnable As Boolean
        Dim mnuParent As System.Windows.Forms.ToolStripMenuItem
        Dim mnuParent2 As System.Windows.Forms.ToolStripMenuItem

        ' Stored before any rule runs, so the TreeNode property and later callers see the node
        ' this menu state was computed for.
        mEmptyElement = vEmptyElement
        mTreeNode = vTreeNode

        ' Order matters because each later step can switch off what an earlier one switched on:
        ' defaults, then parent-dependent items, then the STYLE or SCRIPT tag rule, then the
        ' inside rule, and last the StyleType or ScriptType override.
        With MyClass.mContextMenuStrip

            '-----------------------------------------------
            '全てのノード共通
            '-----------------------------------------------

            '-----------------
            '表示初期化
            '-----------------
            Call MenuItemSwitch(.Items("Tag"), True)
            ' The four insert groups and their separator are switched on at the start of every
            ' call, because the final block may have switched them off for a previous node.
            Call MenuItemSwitch(.Items("Comment"), True)
            Call MenuItemSwitch(.Items("Text"), True)
            Call MenuItemSwitch(.Items("OtherInsert"), True)
            Call MenuItemSwitch(.Items("InsertSeparator"), True)

            'script style
            Call MenuItemSwitch(.Items("ScriptInsert"), vScriptEnabled)
            ' Provisional values; the STYLE or SCRIPT tag check further down sets both items again
            ' once the node text is known.
            Call MenuItemSwitch(.Items("StyleInsert"), vStyleEnabled)

            'その他の挿入(&S)
            mnuParent = .Items("OtherInsert")
            'ASPの挿入(&A)
            mnuParent2 = mnuParent.DropDownItems("ASPInnerScript")
            ' Subgroups are fetched from the "OtherInsert" drop-down by name; each is switched by
            ' its own setting flag.
            Call MenuItemSwitch(mnuParent2, vAspEnabled)
            'PHPの挿入(&P)
            mnuParent2 = mnuParent.DropDownItems("PHPInnerScript")
            Call MenuItemSwitch(mnuParent2, vPhpEnabled)
            '!宣言の挿入(&E)
            mnuParent2 = mnuParent.DropDownItems("Exclamation")
            Call MenuItemSwitch(mnuParent2, vExclamationEnabled)
            '?宣言の挿入(&Q)
            mnuParent2 = mnuParent.DropDownItems("Question")
            Call MenuItemSwitch(mnuParent2, vQuestionEnabled)
            '条件セクションの挿入(&C)
            mnuParent2 = mnuParent.DropDownItems("ConditionalSection")
            Call MenuItemSwitch(mnuParent2, vConditionalSectionEnabled)

            '仮想タグの挿入(&V)
            mnuParent2 = mnuParent.DropDownItems("VirtualTag")
            Call MenuItemSwitch(mnuParent2, vVirtualTagEnabled)

            '-----------------
            'ノードの有無あり
            '-----------------
            If mTreeNode.Parent IsNot Nothing Then
                'タグ、コメントを挿入する
                Call MenuItemSwitch(CType(.Items("Tag"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevInsert"), True)
                ' Before and after insertion place a sibling, which needs a parent, so every
                ' "before" and "after" item in all groups is switched on here. The Else branch
                ' switches the same set off for a root node.
                Call MenuItemSwitch(CType(.Items("Tag"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextInsert"), True)

                Call MenuItemSwitch(CType(.Items("Comment"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevCommentInsert"), True)
                Call MenuItemSwitch(CType(.Items("Comment"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextCommentInsert"), True)

                'テキストを挿入する
                Call MenuItemSwitch(CType(.Items("Text"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevTextInsert"), True)
                Call MenuItemSwitch(CType(.Items("Text"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextTextInsert"), True)

                ' Each nested item is reached through OtherInsert, then its subgroup, then the
                ' item name, all built in AddCustomMenu.
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ASPInnerScript"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevASPInsert"),
                    True)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ASPInnerScript"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextASPInsert"),
                    True)

                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PHPInnerScript"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevPHPInsert"),
                    True)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PHPInnerScript"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextPHPInsert"),
                    True)

                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("Exclamation"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevExclamationInsert"),
                    True)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("Exclamation"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextExclamationInsert"),
                    True)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("Question"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevQuestionInsert"),
                    True)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("Question"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextQuestionInsert"),
                    True)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ConditionalSection"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevConditionalSectionInsert"),
                    True)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ConditionalSection"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextConditionalSectionInsert"),
                    True)

                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("VirtualTag"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevVirtualTagInsert"),
                    True)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("VirtualTag"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextVirtualTagInsert"),
                    True)

                '切り取り
                Call MenuItemSwitch(.Items("Cut"), True)
                ' Cut and the parent-based checked-only cut and copy need a parent. The "from the
                ' selected node" variants are not switched here.
                Call MenuItemSwitch(
                    CType(.Items("CutOnlyChecked"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ParentCutOnlyChecked"),
                    True)
                Call MenuItemSwitch(
                    CType(.Items("CopyOnlyChecked"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ParentCopyOnlyChecked"),
                    True)

                '貼り付け
                Call MenuItemSwitch(.Items("PrevPaste"), True)
                ' Before and after paste target sibling positions like the before and after
                ' inserts.
                Call MenuItemSwitch(.Items("NextPaste"), True)

                '削除
                Call MenuItemSwitch(.Items("Delete"), True)

                '次のチェックまで全てチェック
                Call MenuItemSwitch(.Items("NextAllCheck"), True)

                '-------------
                Call MenuItemSwitch(.Items("UpDownSeparator"), True)

                'マウス操作で入れ替えで対応
                '上へ
                Call MenuItemSwitch(.Items("Up"), True)
                '下へ
                Call MenuItemSwitch(.Items("Down"), True)

                '上へ
                Call MenuItemSwitch(.Items("Up"), True)
                '下へ
                Call MenuItemSwitch(.Items("Down"), True)

                '上へ、下へ表示範囲
                If mTreeNode.Index = 0 Then
                    ' Enabled is set directly, on top of MenuItemSwitch. Example with a parent of
                    ' three children: index 0 gets Up disabled and Down enabled, and index 2 gets
                    ' Up enabled and Down disabled. An only child, index 0 with Count 1, gets both
                    ' disabled, since 0 equals 1 - 1.
                    .Items("Up").Enabled = False
                Else
                    .Items("Up").Enabled = True
                End If
                If mTreeNode.Parent IsNot Nothing Then
                    ' Down is disabled for the last child, whose Index equals Parent.Nodes.Count -
                    ' 1.
                    If mTreeNode.Index = mTreeNode.Parent.Nodes.Count - 1 Then
                        .Items("Down").Enabled = False
                    Else
                        .Items("Down").Enabled = True
                    End If
                Else
                    .Items("Down").Enabled = False
                End If

                'タグの場合(テキスト、コメントは対象外)
                If CStr(mTreeNode.Tag) = "TagType" Then
                    Call MenuItemSwitch(.Items("AttributeEditorSeparator"), True)
                    Call MenuItemSwitch(.Items("AttributeEditor"), True)
                Else
                    Call MenuItemSwitch(.Items("AttributeEditorSeparator"), False)
                    Call MenuItemSwitch(.Items("AttributeEditor"), False)
                End If

                '-----------------
                'ノードの有無なし
                '-----------------
            Else
                'タグ、コメント、テキストを挿入する
                Call MenuItemSwitch(CType(.Items("Tag"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevInsert"), False)
                Call MenuItemSwitch(CType(.Items("Tag"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextInsert"), False)
                Call MenuItemSwitch(CType(.Items("Comment"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevCommentInsert"), False)
                Call MenuItemSwitch(CType(.Items("Comment"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextCommentInsert"), False)
                Call MenuItemSwitch(CType(.Items("Text"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevTextInsert"), False)
                Call MenuItemSwitch(CType(.Items("Text"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextTextInsert"), False)

                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ASPInnerScript"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevASPInsert"),
                    False)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ASPInnerScript"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextASPInsert"),
                    False)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PHPInnerScript"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevPHPInsert"),
                    False)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PHPInnerScript"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextPHPInsert"),
                    False)

                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("Exclamation"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevExclamationInsert"),
                    False)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("Exclamation"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextExclamationInsert"),
                    False)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("Question"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("PrevQuestionInsert"),
                    False)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("Question"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("NextQuestionInsert"),
                    False)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ConditionalSection"), System.Windows.Forms.ToolStripMenuItem).DropDownItems(
                    "PrevConditionalSectionInsert"), False)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ConditionalSection"), System.Windows.Forms.ToolStripMenuItem).DropDownItems(
                    "NextConditionalSectionInsert"), False)

                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("VirtualTag"), System.Windows.Forms.ToolStripMenuItem).DropDownItems(
                    "PrevVirtualTagInsert"), False)
                Call MenuItemSwitch(
                    CType(CType(.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("VirtualTag"), System.Windows.Forms.ToolStripMenuItem).DropDownItems(
                    "NextVirtualTagInsert"), False)

                '切り取り
                Call MenuItemSwitch(.Items("Cut"), False)
                ' The parent-based checked-only cut and copy are switched off along with Cut for a
                ' root node.
                Call MenuItemSwitch(
                    CType(.Items("CutOnlyChecked"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ParentCutOnlyChecked"),
                    False)
                Call MenuItemSwitch(
                    CType(.Items("CopyOnlyChecked"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("ParentCopyOnlyChecked"),
                    False)

                '貼り付け
                Call MenuItemSwitch(.Items("PrevPaste"), False)
                Call MenuItemSwitch(.Items("NextPaste"), False)

                '削除
                Call MenuItemSwitch(.Items("Delete"), False)

                '次のチェックまで全てチェック
                Call MenuItemSwitch(.Items("NextAllCheck"), False)

                '-------------
                Call MenuItemSwitch(.Items("UpDownSeparator"), False)

                'マウス操作で入れ替えで対応
                '上へ
                Call MenuItemSwitch(.Items("Up"), False)
                '下へ
                Call MenuItemSwitch(.Items("Down"), False)

                '上へ
                Call MenuItemSwitch(.Items("Up"), False)
                '下へ
                Call MenuItemSwitch(.Items("Down"), False)

                '一括編集
                Call MenuItemSwitch(.Items("AttributeEditorSeparator"), True)
                ' For a root node the batch editor and its separator are switched on whatever its
                ' Tag is, unlike the tag-only rule in the parent branch.
                Call MenuItemSwitch(.Items("AttributeEditor"), True)
            End If


            '-----------------------------------------------
            'その他の挿入メニュー(インテリジェンス)
            '-----------------------------------------------

            Dim mTextType As String = ""
            ' Tag is an Object compared to a String with late binding, so a node with any other
            ' Tag, or none, leaves mTextType at "".
            Dim matches As MatchCollection
            If vTreeNode.Tag = "TagType" Then
                ' The pattern matches the whole uppercased text being exactly STYLE, or STYLE
                ' followed by a space and anything. "style" and "style type=x" match, while
                ' "stylesheet" and " style" do not.
                matches = Regex.Matches(vTreeNode.Text.ToUpper(), "^STYLE(?:| .*)$")
                ' A nonzero Count converts to True; zero means no match.
                If matches.Count Then
                    mTextType = "STYLE"

                Else
                    ' SCRIPT is tested only when STYLE did not match, so mTextType ends as
                    ' "STYLE", "SCRIPT" or "".
                    matches = Regex.Matches(vTreeNode.Text.ToUpper(), "^SCRIPT(?:| .*)$")
                    If matches.Count Then
                        mTextType = "SCRIPT"
                    End If
                End If
            End If
            matches = Nothing

            'スクリプトタグの場合
            If vTreeNode.Tag = "TagType" AndAlso mTextType = "SCRIPT" Then
                ' When the script setting is off, nothing is done here: the defaults step already
                ' switched ScriptInsert with that same False flag.
                If vScriptEnabled = True Then
                    'スクリプト以外は表示しない
                    Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("ScriptInsert"), True)
                End If
                ' A SCRIPT tag never offers style insertion, whatever the style setting.
                Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("StyleInsert"), False)
            ElseIf vTreeNode.Tag = "TagType" AndAlso mTextType = "STYLE" Then
                ' Mirrors the SCRIPT case: StyleInsert keeps its setting-based default, and
                ' ScriptInsert is switched off.
                If vStyleEnabled = True Then
                    'スタイルシートの場合
                    'スタイル以外は表示しない
                    Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("StyleInsert"), True)
                End If
                Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("ScriptInsert"), False)
            Else
                'スクリプトタグではない場合
                Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("ScriptInsert"), False)
                Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("StyleInsert"), False)
            End If
            '-----------------------------------
            '選択対象が空要素かをチェック
            '-----------------------------------
            If mTreeNode.Parent Is Nothing Or _
                Not DirectCast(mApp, AppMarkupApplicationClass).isEmptyElementByNode(mTreeNode, vEmptyElement) Then
                ' Reached for a root node, or when isEmptyElementByNode reports the node is not an
                ' empty element. VB's Or evaluates both sides, so isEmptyElementByNode runs for
                ' the root too. The empty Case True arms leave mEnable False for STYLE and SCRIPT
                ' tags, so a non-empty DIV tag gets True, while a tag the table marks empty, or a
                ' SCRIPT tag, gets False.
                Select Case vTreeNode.Tag = "TagType" _
                            AndAlso mTextType = "STYLE"
                    Case True
                    Case Else
                        Select Case vTreeNode.Tag = "TagType" _
                                    AndAlso mTextType = "SCRIPT"
                            Case True
                            Case Else
                                '親ノードがない または 選択中のノードが空要素タグではない
                                mEnable = True
                        End Select
                End Select
            End If
            ' Every "inside" item in the Tag, Comment and Text groups and in all six "OtherInsert"
            ' subgroups, plus the inside Paste, follows this single flag.
            If mEnable Then
                Call MenuItemSwitch(CType(MyClass.mContextMenuStrip.Items("Tag"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("Insert"), True)

                Call MenuItemSwitch(CType(MyClass.mContextMenuStrip.Items("Comment"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("CommentInsert"), True)

                Call MenuItemSwitch(CType(MyClass.mContextMenuStrip.Items("Text"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("TextInsert"), True)

                'その他の挿入
                mnuParent = CType(MyClass.mContextMenuStrip.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem)

                ' mnuParent2 is reassigned for each subgroup and used only to reach that
                ' subgroup's inside item.
                mnuParent2 = CType(mnuParent.DropDownItems("ASPInnerScript"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("ASPInsert"), True)

                mnuParent2 = CType(mnuParent.DropDownItems("PHPInnerScript"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("PHPInsert"), True)

                mnuParent2 = CType(mnuParent.DropDownItems("Exclamation"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("ExclamationInsert"), True)

                mnuParent2 = CType(mnuParent.DropDownItems("Question"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("QuestionInsert"), True)

                mnuParent2 = CType(mnuParent.DropDownItems("ConditionalSection"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("ConditionalSectionInsert"), True)

                mnuParent2 = CType(mnuParent.DropDownItems("VirtualTag"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("VirtualTagInsert"), True)

                ' Only the local references are cleared; the items stay in the menu.
                mnuParent = Nothing
                mnuParent2 = Nothing
                Call MenuItemSwitch(.Items("Paste"), True)
            Else
                ' An empty element, or a STYLE or SCRIPT tag, gets no child content, so every
                ' inside item and the inside paste are switched off.
                Call MenuItemSwitch(CType(MyClass.mContextMenuStrip.Items("Tag"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("Insert"), False)

                Call MenuItemSwitch(CType(MyClass.mContextMenuStrip.Items("Comment"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("CommentInsert"), False)

                Call MenuItemSwitch(CType(MyClass.mContextMenuStrip.Items("Text"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("TextInsert"), False)

                'その他の挿入
                mnuParent = CType(MyClass.mContextMenuStrip.Items("OtherInsert"), System.Windows.Forms.ToolStripMenuItem)

                mnuParent2 = CType(mnuParent.DropDownItems("ASPInnerScript"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("ASPInsert"), False)

                mnuParent2 = CType(mnuParent.DropDownItems("PHPInnerScript"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("PHPInsert"), False)

                mnuParent2 = CType(mnuParent.DropDownItems("Exclamation"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("ExclamationInsert"), False)

                mnuParent2 = CType(mnuParent.DropDownItems("Question"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("QuestionInsert"), False)

                mnuParent2 = CType(mnuParent.DropDownItems("ConditionalSection"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("ConditionalSectionInsert"), False)

                mnuParent2 = CType(mnuParent.DropDownItems("VirtualTag"), System.Windows.Forms.ToolStripMenuItem)
                Call MenuItemSwitch(mnuParent2.DropDownItems("VirtualTagInsert"), False)

                mnuParent = Nothing
                mnuParent2 = Nothing
                Call MenuItemSwitch(.Items("Paste"), False)
            End If

            'スタイルシートまたスクリプトを選択している場合は、全て非表示
            If vTreeNode.Tag = "StyleType" OrElse vTreeNode.Tag = "ScriptType" Then

                ' Runs last, so for nodes tagged StyleType or ScriptType it switches off all four
                ' insert groups and their separator, whatever earlier steps decided. The next call
                ' switches them back on at its start.
                Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("Tag"), False)
                Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("Comment"), False)
                Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("Text"), False)
                Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("OtherInsert"), False)
                Call MenuItemSwitch(MyClass.mContextMenuStrip.Items("InsertSeparator"), False)
            End If
        End With

        mnuParent = Nothing
        mnuParent2 = Nothing

    End Sub

    ''' <summary>
    ''' Does nothing; all menu state is set by the overload that also receives the empty-element
    ''' table.
    ''' </summary>
    Public Overrides Sub DisplayMenu(ByRef vTreeNode As System.Windows.Forms.TreeNode)
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless the form is a FormMarkupMain. This class only
    ''' ever sets the batch replace menu to enabled.
    ''' </summary>
    Public Overrides Sub SetMainMenu()
        DirectCast(mForm, FormMarkupMain).mnuVTagBatchReplace.Enabled = True
    End Sub


End Class
