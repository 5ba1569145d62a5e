Imports System.Windows.Forms

Namespace Global.BelvoRo.Control

    ''' <summary>
    ''' 非アクティブなフォーム上でも最初のクリックでメニュー項目が動くメニューストリップ
    ''' </summary>
    Public Class CustomMenuStripClass
        Inherits MenuStrip

        ''' <summary>True なら、フォームをアクティブにするクリックも項目のクリックとして扱う</summary>
        Public Property EnableClickThrough As Boolean

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            ClickThrough.Apply(m, EnableClickThrough)
        End Sub

    End Class

    ''' <summary>
    ''' 非アクティブなフォーム上でも最初のクリックでボタンが動くツールストリップ
    ''' </summary>
    Public Class CustomToolStripClass
        Inherits ToolStrip

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>True なら、フォームをアクティブにするクリックもボタンのクリックとして扱う</summary>
        Public Property EnableClickThrough As Boolean

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            ClickThrough.Apply(m, EnableClickThrough)
        End Sub

    End Class

    Friend Module ClickThrough
        Private Const WM_MOUSEACTIVATE As Integer = &H21
        Private Const MA_ACTIVATE As Integer = 1
        Private Const MA_ACTIVATEANDEAT As Integer = 2

        ''' <summary>
        ''' WM_MOUSEACTIVATE の答えが「アクティブにしてクリックを捨てる」なら「アクティブにする」に変える
        ''' </summary>
        Public Sub Apply(ByRef m As Message, enabled As Boolean)
            If enabled AndAlso m.Msg = WM_MOUSEACTIVATE AndAlso m.Result = New IntPtr(MA_ACTIVATEANDEAT) Then
                m.Result = New IntPtr(MA_ACTIVATE)
            End If
        End Sub
    End Module

    ''' <summary>
    ''' バッチ一覧などに使うツリービュー
    ''' </summary>
    Public Class CustomTreeViewClass
        Inherits TreeView
    End Class

End Namespace
