' Base class for the application's context menus: it builds on BaseContextMenuClass, applies the
' configured menu font in the constructor and leaves menu contents to subclasses. It also enables
' or disables the whole main menu bar of FormMarkupMain by walking every menu item recursively.
Imports MarkupTreeLib.BelvoRo.VB
Imports System.Windows.Forms

Public MustInherit Class AppBaseMenuClass
    Inherits BaseContextMenuClass
    Implements AppMenuInterface


    Protected mTreeNode As TreeNode
    Protected mSetting As DataClass
    Protected mTreeCtrl As TreeAndPanelContorlClass

    Protected mApp As AppApplicationInterface

    Public MustOverride Property TreeNode As TreeNode Implements AppMenuInterface.TreeNode

    Public Sub New(vForm As Object)
        MyBase.New(vForm)
        Dim aSetting As New AppFontSettingClass
        ' Applied once at creation, so menu items added later by subclasses use this font too.
        MyBase.mContextMenuStrip.Font = aSetting.GetContextMenuFont
    End Sub

    Public MustOverride Sub AddCustomMenu(ByRef pClick As BaseContextMenuClass.dClick) Implements AppMenuInterface.AddCustomMenu
    Public MustOverride Sub DisplayMenu(ByRef vTreeNode As TreeNode, ByRef vEmptyElement As Hashtable) Implements AppMenuInterface.DisplayMenu
    Public MustOverride Sub DisplayMenu(ByRef vTreeNode As TreeNode) Implements AppMenuInterface.DisplayMenu
    Public MustOverride Sub SetMainMenu() Implements AppMenuInterface.SetMainMenu
    ''' <summary>
    ''' Private, so the strip is reachable only through the interface.
    ''' </summary>
    Private ReadOnly Property MenuContextMenuStrip As ContextMenuStrip Implements AppMenuInterface.ContextMenuStrip
        Get
            Return MyBase.ContextMenuStrip
        End Get
    End Property

    ''' <summary>
    ''' Hides an item whenever it is disabled, so an unavailable command is not shown greyed out.
    ''' </summary>
    Protected Sub MenuItemSwitch(vItem As ToolStripItem, vValue As Boolean)
        vItem.Enabled = vValue
        vItem.Visible = vValue
    End Sub

    Public Sub MainMenuEnabled(vEnabled As Boolean) Implements AppMenuInterface.MainMenuEnabled
        ' The form passed to the constructor must be a FormMarkupMain, or this cast throws.
        Dim aMenuStrip As MenuStrip = CType(mForm, FormMarkupMain).MenuStrip1
        For Each aToolStripMenuItem As ToolStripMenuItem In aMenuStrip.Items
            MainMenuEnabledSub(aToolStripMenuItem, vEnabled)
        Next
    End Sub
    ''' <summary>
    ''' Sets Enabled on any item through late binding, but only a ToolStripMenuItem is descended
    ''' into, so separators and other item types are changed without recursion.
    ''' </summary>
    Private Sub MainMenuEnabledSub(vDropDownItem As Object, vEnabled As Boolean)
        With vDropDownItem
            .Enabled = vEnabled
        End With
        If TypeOf vDropDownItem Is ToolStripMenuItem Then
            For Each aDropDownItem In vDropDownItem.DropDownItems
                MainMenuEnabledSub(aDropDownItem, vEnabled)
            Next
        End If
    End Sub
End Class
