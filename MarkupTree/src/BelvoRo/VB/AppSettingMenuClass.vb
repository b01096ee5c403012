' Builds context menus for a settings tree: a list node offers adding a type, a type node offers
' copy, delete, rename and reordering, and a setting node offers copying itself into another type.
' Whether the node belongs to the markup or the CSS branch is decided by comparing an ancestor's
' text with "マークアップ設定"; any other text is treated as CSS. The target types are read from the
' settings DataClass at the matching path. The TreeNode must be set before any Add method runs,
' since every choice reads it.
Option Explicit On
Option Strict Off

Namespace BelvoRo.VB
  Public Class AppSettingMenuClass
    Inherits MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass
    ''' <summary>
    ''' The node the menu is built for; it can be replaced through the property so that one instance
    ''' can serve several nodes.
    ''' </summary>
    Private mTreeNode As TreeNode
    Private mSetting As MarkupTreeLib.BelvoRo.VB.DataClass

    Public Property TreeNode() As TreeNode
      Get
        Return mTreeNode
      End Get

      Set(ByVal Value As TreeNode)
        mTreeNode = Value
      End Set
    End Property

    Public Sub New(ByVal vForm As Form,
                   ByVal vTreeNode As TreeNode,
                   ByVal vSetting As MarkupTreeLib.BelvoRo.VB.DataClass)
      MyBase.New(vForm)
      mTreeNode = vTreeNode
      mSetting = vSetting
      Dim FontSetting As New AppFontSettingClass
      mContextMenuStrip.Font = FontSetting.GetContextMenuFont()
    End Sub

    Public Sub AddSettingTypeListNode(ByVal pClick As MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass.dClick)
      With mContextMenuStrip
        ' Picks Insert or CssInsert by the parent's text, so this menu assumes the node has a
        ' parent.
        If mTreeNode.Parent.Text = "マークアップ設定" Then
          AddMenu(pClick, .Items, "Insert", "タイプ別設定の追加", "Insert", "", Keys.None)
        Else
          AddMenu(pClick, .Items, "CssInsert", "タイプ別設定の追加", "CssInsert", "", Keys.None)
        End If
      End With
    End Sub

    Public Sub AddSettingTypeNode(ByVal pClick As MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass.dClick)
      With mContextMenuStrip
        AddMenu(pClick, .Items, "Copy", "コピー追加", "Copy", "", Keys.None)
        ' The "標準" type cannot be deleted, so its Delete item is left out entirely rather than
        ' disabled.
        If mTreeNode.Text <> "標準" Then
          AddMenu(pClick, .Items, "Delete", "削除", "Delete", "", Keys.None)
        End If
        AddMenu(pClick, .Items, "RenameWriteSetting", "名前を変更", "RenameWriteSetting", "", Keys.None)
        AddSeparator("")
        ' Up is disabled for the first sibling and Down for the last; among three siblings, the
        ' node at index 2 gets Down disabled.
        If mTreeNode.Index = 0 Then
          AddMenu(pClick, .Items, "Up", "上へ", "Up", "", Keys.None).Enabled = False
        Else
          AddMenu(pClick, .Items, "Up", "上へ", "Up", "", Keys.None)
        End If
        ' A root node gets no Down item at all, because there is no sibling count to compare
        ' against.
        If mTreeNode.Parent Is Nothing = False Then
          If mTreeNode.Index = mTreeNode.Parent.Nodes.Count - 1 Then
            AddMenu(pClick, .Items, "Down", "下へ", "Down", "", Keys.None).Enabled = False
          Else
            AddMenu(pClick, .Items, "Down", "下へ", "Down", "", Keys.None)
          End If
        End If
      End With
    End Sub

    Public Sub SettingNodeMenu(ByVal pClick As MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass.dClick)
      Dim NewMenu As ToolStripMenuItem

      Dim TypeCount As Integer = 0
      Dim ListPath As String
      Dim Prefix As String
      Dim TagSource As String
      ' The setting node is assumed to sit three levels below the branch root, so all three
      ' parents must exist.
      If mTreeNode.Parent.Parent.Parent.Text = "マークアップ設定" Then
        ListPath = "\Home\Markup\SettingTypeList\"
        Prefix = "CopySetting-"
        TagSource = "SettingTypeType"
      Else
        ListPath = "\Home\Css\SettingTypeList\"
        Prefix = "CssCopySetting-"
        TagSource = "CssSettingTypeType"
      End If

      ' Counts the child threads whose Tag equals TagSource; each of them is one type of the
      ' current branch.
      With mSetting.ThreadOfPath(ListPath)
        For Each Key As String In .Key
          If .DataType(Key) = MarkupTreeLib.BelvoRo.VB.DataClass.eDataType.Thread Then
            With .Thread(Key)
              If .Exists("Tag") = True Then
                If .DataValue("Tag") = TagSource Then
                  TypeCount = TypeCount + 1
                End If
              End If
            End With
          End If
        Next
      End With

      ' The node's own type is excluded below, so at least two types are needed to leave any
      ' target; with exactly two types, the submenu holds one item.
      If TypeCount >= 2 Then
        With mContextMenuStrip
          NewMenu = AddSubMenu(.Items, .Name, "この設定を別のタイプ別設定にコピー", "CopySetting")
          With mSetting.ThreadOfPath(ListPath)
            For Each Key As String In .Key
              If .DataType(Key) = MarkupTreeLib.BelvoRo.VB.DataClass.eDataType.Thread Then
                With .Thread(Key)
                  If .Exists("Tag") = True Then
                    If .DataValue("Tag") = TagSource Then
                      ' Skips the type the node already belongs to. The item name becomes, for
                      ' example, "CopySetting-" followed by the type's Text, so the click handler
                      ' can tell which type and which branch were chosen.
                      If mTreeNode.Parent.Text <> .DataValue("Text") Then
                        AddMenu(pClick,
                                        NewMenu.DropDownItems,
                                        Prefix & .DataValue("Text"),
                                        .DataValue("Text"),
                                        Prefix & .DataValue("Text"),
                                        "",
                                        Keys.None)
                      End If
                    End If
                  End If
                End With
              End If
            Next
          End With
        End With
      End If
    End Sub
  End Class
End Namespace
