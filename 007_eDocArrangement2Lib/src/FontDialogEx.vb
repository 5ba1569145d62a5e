' Centers the standard font dialog over a chosen form. HookProc catches WM_INITDIALOG, reads the
' dialog's size with GetWindowRect, and works out a centered position from the form's bounds. It
' then pulls that position back inside the primary screen's working area and moves the dialog with
' MoveWindow. ParentForm must be set before the dialog is shown; when it is Nothing, every message
' goes to the base hook and the dialog keeps its default position.
Option Strict On
Imports System.Windows.Forms
Public Class FontDialogEx
    Inherits FontDialog


    Private Structure RECT
        Dim left As Integer
        Dim top As Integer
        Dim right As Integer
        Dim bottom As Integer
    End Structure

    Private Declare Auto Function GetWindowRect Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    Private Declare Auto Function MoveWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean


    Private mParentForm As Form

    Public WriteOnly Property ParentForm() As Form
        Set(ByVal value As Form)
            mParentForm = value
        End Set
    End Property

    Protected Overrides Function HookProc(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wparam As IntPtr, ByVal lparam As IntPtr) As IntPtr
        Const WM_INITDIALOG As Integer = &H110
        If msg = WM_INITDIALOG AndAlso Not mParentForm Is Nothing Then

            Dim rcDialog As New RECT
            ' ダイアログボックスのサイズを取得
            GetWindowRect(hWnd, rcDialog)  ' rcDialog にダイアログのサイズが入る
            Dim DlgWidth As Integer = rcDialog.right - rcDialog.left
            Dim DlgHeight As Integer = rcDialog.bottom - rcDialog.top

            ' 表示位置左上座標
            Dim dLeft As Integer = CInt((mParentForm.Width - DlgWidth) / 2)
            Dim dTop As Integer = CInt((mParentForm.Height - DlgHeight) / 2)
            Dim X As Integer = mParentForm.Left + dLeft
            Dim Y As Integer = mParentForm.Top + dTop

            ' 画面内に納める
            Dim sWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width
            Dim sHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
            ' Right and bottom edges are clamped before left and top, so a dialog larger than the
            ' working area ends at 0 rather than past the left or top edge.
            If sWidth < X + DlgWidth Then X = sWidth - DlgWidth
            If sHeight < Y + DlgHeight Then Y = sHeight - DlgHeight
            If 0 > X Then X = 0
            If 0 > Y Then Y = 0

            ' ダイアログボックスを移動
            MoveWindow(hWnd, X, Y, DlgWidth, DlgHeight, True)

            Return IntPtr.Zero
        Else
            Return MyBase.HookProc(hWnd, msg, wparam, lparam)
        End If
    End Function
End Class
