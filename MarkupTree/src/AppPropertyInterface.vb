' Declares the handlers a property view implements for its DataGridView: edit start, mouse, drag
' and key events. It also declares helpers that attach or detach those handlers, and builders for
' cell and row header menus.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Public Interface AppPropertyInterface
    Property GridProperty() As DataGridView
    Sub CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
    Sub MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
    Sub DragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
    Sub DragEnter(ByVal sender As Object, ByVal e As DragEventArgs)
    Sub KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
    ''' <summary>
    ''' Unlike KeyDown, this takes a bare Keys value and returns a Boolean, so it can be called
    ''' without event arguments.
    ''' </summary>
    Function CommonKeyDownProc(ByVal vKeys As Keys) As Boolean
    Sub GridPropertyAddHandler(ByVal vGridView As DataGridView)
    Sub GridPropertyRemoveHandler(ByVal vGridView As DataGridView)
    Sub CreateCellMenu(ByVal e As MouseEventArgs, ByVal vColumnIndex As Integer, ByVal vRowIndex As Integer)
    Sub CreateRowHeaderMenu(ByVal e As MouseEventArgs, ByVal vColumnIndex As Integer, ByVal vRowIndex As Integer)
End Interface
