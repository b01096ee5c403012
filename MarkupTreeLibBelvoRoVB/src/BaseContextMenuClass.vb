''' <summary>
''' Base of the program's context menus. Subclasses build items into mContextMenuStrip with
''' AddMenu / AddSubMenu / AddSeparator; image keys are looked up in mContextMenuStrip.ImageList,
''' which the subclass assigns before building ("" or no list = no image).
''' </summary>
Public Class BaseContextMenuClass
    Public Delegate Sub dClick(sender As Object, e As EventArgs)

    Protected mContextMenuStrip As ContextMenuStrip
    Protected mForm As Object

    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public ReadOnly Property ContextMenuStrip As ContextMenuStrip
        Get
            Return mContextMenuStrip
        End Get
    End Property

    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vForm   メニューを使うフォーム
    '-----------------------------------------------------------------------
    Public Sub New(vForm As Object)
        mForm = vForm
        mContextMenuStrip = New ContextMenuStrip
    End Sub

    '-----------------------------------------------------------------------
    '   [Function] AddMenu      メニュー項目の追加
    '       Parameters  pClick          クリック時の処理
    '                   vItems          追加先
    '                   vName           名前
    '                   vText           表示文字列
    '                   vTag            Tag
    '                   vImageKey       画像のキー
    '                   vShortcutKeys   ショートカットキー
    '-----------------------------------------------------------------------
    Protected Function AddMenu(pClick As dClick, vItems As ToolStripItemCollection, vName As String, vText As String, vTag As String, vImageKey As String, vShortcutKeys As Keys) As ToolStripMenuItem
        Dim xItem As New ShortcutMenuItem(mContextMenuStrip)
        xItem.Name = vName
        xItem.Text = vText
        xItem.Tag = vTag
        SetImage(xItem, vImageKey)
        xItem.ShortcutKeys = vShortcutKeys
        AddHandler xItem.Click, New EventHandler(AddressOf pClick.Invoke)
        vItems.Add(xItem)
        Return xItem
    End Function

    '-----------------------------------------------------------------------
    '   [Function] AddSubMenu   サブメニューを持つ項目の追加
    '-----------------------------------------------------------------------
    Protected Function AddSubMenu(vItems As ToolStripItemCollection, vName As String, vText As String, Optional vImageKey As String = "") As ToolStripMenuItem
        Dim xItem As New ToolStripMenuItem
        xItem.Name = vName
        xItem.Text = vText
        SetImage(xItem, vImageKey)
        vItems.Add(xItem)
        Return xItem
    End Function

    '-----------------------------------------------------------------------
    '   [Sub] AddSeparator      区切り線の追加
    '-----------------------------------------------------------------------
    Protected Sub AddSeparator(vName As String)
        Dim xSeparator As New ToolStripSeparator
        xSeparator.Name = vName
        mContextMenuStrip.Items.Add(xSeparator)
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] MenuItemClear     項目を全て削除
    '-----------------------------------------------------------------------
    Protected Sub MenuItemClear()
        Dim xItems(mContextMenuStrip.Items.Count - 1) As ToolStripItem
        mContextMenuStrip.Items.CopyTo(xItems, 0)
        mContextMenuStrip.Items.Clear()
        For Each xItem As ToolStripItem In xItems
            xItem.Dispose()
        Next
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] AllClear          メニューの破棄
    '-----------------------------------------------------------------------
    Public Sub AllClear()
        MenuItemClear()
        mContextMenuStrip.ImageList = Nothing
        mContextMenuStrip.Dispose()
    End Sub

    '-----------------------------------------------------------------------
    '   [Class] ShortcutMenuItem    ショートカットキーを持つ項目
    '       As on Windows, its shortcut keys act only while the focused control is one that this
    '       menu belongs to (Mono offers them to every menu of the window).
    '-----------------------------------------------------------------------
    Private Class ShortcutMenuItem
        Inherits ToolStripMenuItem
        Private mMenu As ContextMenuStrip

        Public Sub New(vMenu As ContextMenuStrip)
            mMenu = vMenu
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef m As Message, keyData As Keys) As Boolean
            Dim xControl As Control = Control.FromHandle(m.HWnd)
            If xControl Is Nothing OrElse xControl.ContextMenuStrip IsNot mMenu Then Return False
            Return MyBase.ProcessCmdKey(m, keyData)
        End Function
    End Class

    Private Sub SetImage(vItem As ToolStripMenuItem, vImageKey As String)
        If vImageKey <> "" AndAlso mContextMenuStrip.ImageList IsNot Nothing Then
            vItem.Image = mContextMenuStrip.ImageList.Images(vImageKey)
        End If
    End Sub

End Class
