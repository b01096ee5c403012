' Declares the menu contract: adding a custom click handler, showing a node's menu with or without
' an empty element table, and enabling the main menu.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports MarkupTreeLib.BelvoRo.VB

Public Interface AppMenuInterface
    Sub AddCustomMenu(ByRef pClick As BaseContextMenuClass.dClick)
    Overloads Sub DisplayMenu(ByRef vTreeNode As TreeNode, ByRef vEmptyElement As Hashtable)
    Overloads Sub DisplayMenu(ByRef vTreeNode As TreeNode)
    Property TreeNode() As TreeNode
    Sub SetMainMenu()
    Sub MainMenuEnabled(ByVal vEnabled As Boolean)
    ReadOnly Property ContextMenuStrip() As ContextMenuStrip
End Interface
