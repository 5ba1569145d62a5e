' Rebuilds the macro context menu for the tree's selected node, clearing any earlier menu first,
' then adding default text-box entries, a separator and node-specific custom entries.
Option Strict On

Imports eDocArrangement2.My.Resources
Imports BelvoRo.Control
Imports BelvoRo.Data
Imports BelvoRo.DocuWorks
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

#Region "帳票出力"
#Region "メンバー変数"

    ''' <summary>現在のツリーに対応するコンテキストメニュー</summary>
    Private mMacroContextMenu As AppMacroMenuClass


#End Region


    ' = = = = = = = = = = = = = = = = = = = =
    ' 目的：  マクロのコンテキストメニュー用
    ' 返り値：なし
    ' 機能：  ﾏｸﾛのｺﾝﾃｷｽﾄﾒﾆｭｰを作成
    ' = = = = = = = = = = = = = = = = = = = =
    Private Sub CreateContextMenuMacro()
        ' On the first call the field is Nothing, so clearing is skipped.
        If mMacroContextMenu IsNot Nothing Then
            mMacroContextMenu.MenuItemClear()
        End If
        ' The new menu gets the node selected at this moment.
        mMacroContextMenu = New AppMacroMenuClass(Me, mSetting, mTreeCtrl, TreeView1.SelectedNode)
        With mMacroContextMenu
            .AddDefaultMenuOfTextBox()
            .AddSeparator(Nothing, "")
            .AddCustomMenuOfTextBox(TreeView1.SelectedNode)
        End With
    End Sub

#End Region


End Class
