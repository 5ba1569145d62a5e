Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        '''<summary>
        '''  このクラスで使用されている、キャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  システムはローカライズされた型の Icon を検索します。
        '''</summary>
        Friend ReadOnly Property Error16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Error16")
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  システムはローカライズされた型の Icon を検索します。
        '''</summary>
        Friend ReadOnly Property Info16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Info16")
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  システムはローカライズされた型の Icon を検索します。
        '''</summary>
        Friend ReadOnly Property Warning16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Warning16")
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
