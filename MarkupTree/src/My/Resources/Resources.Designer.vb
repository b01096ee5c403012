Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MarkupTree.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  厳密に型指定されたこのリソース クラスを使用して、すべての検索リソースに対し、
        '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  AttributeEeitor16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property AttributeEeitor16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AttributeEeitor16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Check16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Check16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Check16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CheckDialog16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CheckDialog16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckDialog16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CheckOff16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CheckOff16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckOff16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  ClosedFolde16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property ClosedFolde16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ClosedFolde16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Comment16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Comment16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Comment16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  ConditionalSection16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property ConditionalSection16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ConditionalSection16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Copy16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Copy16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Copy16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CopyCheck16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CopyCheck16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CopyCheck16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CssAtRule16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CssAtRule16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CssAtRule16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CssBlock16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CssBlock16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CssBlock16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CssComment16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CssComment16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CssComment16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CssExclusion16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CssExclusion16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CssExclusion16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CssForm16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CssForm16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CssForm16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CssOpenFile16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CssOpenFile16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CssOpenFile16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CssSelector16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CssSelector16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CssSelector16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Cut16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Cut16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Cut16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  CutCheck16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property CutCheck16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CutCheck16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Delete16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Delete16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Delete16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Down16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Down16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Down16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Exclamation16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Exclamation16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Exclamation16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Help16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Help16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Help16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Home16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Home16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Home16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Html16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Html16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Html16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  InnerScript16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property InnerScript16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InnerScript16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Library16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Library16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Library16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  MarkupForm16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property MarkupForm16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MarkupForm16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  MarkupTree16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property MarkupTree16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MarkupTree16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  MarkupTreeFull に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property MarkupTreeFull() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MarkupTreeFull", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  System.Drawing.Bitmap 型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property MarkupTreeLogo400() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MarkupTreeLogo400", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  NextCheck16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property NextCheck16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("NextCheck16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Note16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Note16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Note16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  OpenFile16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property OpenFile16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("OpenFile16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  OpenFolder16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property OpenFolder16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("OpenFolder16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  OpenFolder2_16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property OpenFolder2_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("OpenFolder2_16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Paste16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Paste16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Paste16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Question16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Question16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Question16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  RefreshArrow16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property RefreshArrow16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("RefreshArrow16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Save16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Save16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Save16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Tag16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Tag16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Tag16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Text16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Text16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Text16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  TreeCssText16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property TreeCssText16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TreeCssText16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  TreeText16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property TreeText16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TreeText16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Undo16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Undo16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Undo16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Up16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Up16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Up16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  VirtualTag16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property VirtualTag16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VirtualTag16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Word16 に類似したアイコン を検索します。
        '''</summary>
        Friend ReadOnly Property Word16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Word16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
