' Declares what an attribute editor must offer: write-only inputs for path, top node, property
' handler, application and main form, a readable work data object, and operations that list idents
' and update, clear or delete attributes.
Option Strict On
Option Explicit On

Imports MarkupTreeLib.BelvoRo
Imports MarkupTreeLib.BelvoRo.VB

''' <summary>
''' AttributeEditorで使用されるインターフェイス
''' </summary>
Public Interface AppAttributeEditorInterface
    ''' <summary>
    ''' These inputs are write-only, so callers cannot read them back through this interface.
    ''' </summary>
    WriteOnly Property Path() As String
    WriteOnly Property TopNode() As DataClass
    WriteOnly Property AppProperty() As AppPropertyInterface
    WriteOnly Property AppApplicationInterface() As AppApplicationInterface
    WriteOnly Property FormMain() As FormMarkupMain
    Property Ctrl() As CtrlSaveLoadClass
    ReadOnly Property WorkData() As DataClass
    Sub DispIdentList(ByRef vData As DataClass, ByVal vTopLevelNo As Integer)
    Sub UpdateIdentList()
    Sub ClearAttribute()
    Sub DeleteAttribute()
    Sub UpdateAttribute()
    Sub UpdateAttributeAddValue()
    Sub UpdateAttributePartialDelete()
    Sub UpdateIdent()
    Sub CreateContextMenuTagList(ByVal vIndex As Integer)
End Interface
