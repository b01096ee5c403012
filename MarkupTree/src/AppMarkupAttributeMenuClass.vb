Imports MarkupTreeLib.BelvoRo.VB
Imports MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass
Imports System.Windows.Forms

''' <summary>
''' Context menu for the attribute grid (grdMarkupProperty); mRowIndex is the row it was opened
''' for. The item tags are the ones AppMarkupPropertyClass.TagAttributeContextMenuClick handles.
''' </summary>
Public Class AppMarkupAttributeMenuClass
    Inherits BaseContextMenuClass

    Private mRowIndex As Integer            '行のインデックス

    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vForm       親フォーム
    '                   vRowIndex   行のインデックス
    '-----------------------------------------------------------------------
    Public Sub New(vForm As Form, vRowIndex As Integer)
        MyBase.New(vForm)

        mRowIndex = vRowIndex

        Dim vFontSetting As New AppFontSettingClass

        ' The font is set on the strip before any item is added, so items that do not set their
        ' own font take the strip's font.
        mContextMenuStrip.Font = vFontSetting.GetContextMenuFont
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] AddCustomMenu     行全体のメニュー
    '-----------------------------------------------------------------------
    Public Sub AddCustomMenu(ByRef pClick As dClick)
        Dim vMenu As ContextMenuStrip

        vMenu = Me.mContextMenuStrip

        ' One pClick delegate serves all six row items, so the handler can only tell them apart by
        ' the item strings given here.
        AddMenu(pClick, vMenu.Items, "Cut", "切り取り", "Cut", "", Keys.Control Or Keys.X)
        AddMenu(pClick, vMenu.Items, "Copy", "コピー", "Copy", "", Keys.Control Or Keys.C)
        AddMenu(pClick, vMenu.Items, "Paste", "貼り付け", "Paste", "", Keys.Control Or Keys.V)
        AddMenu(pClick, vMenu.Items, "Insert", "挿入", "Insert", "", Keys.Control Or Keys.I)
        ' Insert Space Line differs from Insert only by the added Shift key.
        AddMenu(pClick, vMenu.Items, "InsertSpace", "空行の挿入", "InsertSpace", "", Keys.Shift Or Keys.Control Or Keys.I)
        AddMenu(pClick, vMenu.Items, "Delete", "削除", "Delete", "", Keys.Delete)

        ' Clearing the local reference leaves the built items in mContextMenuStrip.
        vMenu = Nothing

    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] AddCustomMenuOfCell   セルのメニュー
    '       Parameters  vValue  属性値のセル（複数行編集とカラーピッカーを追加）
    '-----------------------------------------------------------------------
    Public Sub AddCustomMenuOfCell(ByRef pClick As dClick, vValue As Boolean)
        Dim vMenu As ContextMenuStrip

        vMenu = Me.mContextMenuStrip

        ' The cell items reuse the row menu's shortcuts, so Ctrl+X means CellCut in this menu and
        ' Cut in the row menu.
        AddMenu(pClick, vMenu.Items, "CellCut", "切り取り", "CellCut", "", Keys.Control Or Keys.X)
        AddMenu(pClick, vMenu.Items, "CellCopy", "コピー", "CellCopy", "", Keys.Control Or Keys.C)
        AddMenu(pClick, vMenu.Items, "CellPaste", "貼り付け", "CellPaste", "", Keys.Control Or Keys.V)
        AddMenu(pClick, vMenu.Items, "CellDelete", "削除", "CellDelete", "", Keys.Delete)

        ' With vValue True a separator, MultiLine and ColorPicker follow the four edit items; with
        ' False only the four edit items appear.
        If vValue Then
            AddSeparator("")
            ' Keys.None gives MultiLine no shortcut, unlike every other item in both menus.
            AddMenu(pClick, vMenu.Items, "MultiLine", "複数行で編集", "MultiLine", "", Keys.None)
            AddMenu(pClick, vMenu.Items, "ColorPicker", "カラーピッカー", "ColorPicker", "", Keys.Control Or Keys.P)
        End If

        vMenu = Nothing

    End Sub

End Class
