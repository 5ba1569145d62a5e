' Shows a color dialog centered over a parent form instead of at its default position. When the
' dialog window initializes, the hook measures the dialog and moves it into the middle of the
' parent. It then pulls the dialog back inside the working area of the parent's screen. Every
' other message goes to the base hook, and nothing is repositioned unless ParentForm was set
' before the dialog is shown.
Imports System.Windows.Forms

Public Class ColorDialogEx
    Inherits ColorDialog

    Private mParentForm As Form = Nothing

    Public WriteOnly Property ParentForm() As Form
        Set(ByVal value As Form)
            mParentForm = value
        End Set
    End Property

    Protected Overrides Function HookProc(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wparam As IntPtr, ByVal lparam As IntPtr) As IntPtr
        ' &H110 is WM_INITDIALOG, which arrives before the dialog becomes visible, so the move
        ' happens without a visible jump.
        If msg = &H110 AndAlso mParentForm IsNot Nothing Then
            Dim rct As New RECT()
            GetWindowRect(hWnd, rct)
            Dim cdWidth As Integer = rct.right - rct.left
            Dim cdHeight As Integer = rct.bottom - rct.top
            ' The offset is half the size difference, e.g. a parent 800 wide and a dialog 400 wide
            ' gives x = 200 from the parent's left edge; a dialog wider than its parent gives a
            ' negative offset.
            Dim x As Integer = CInt((mParentForm.Width - cdWidth) / 2)
            Dim y As Integer = CInt((mParentForm.Height - cdHeight) / 2)
            Dim X0 As Integer = mParentForm.Left + x
            Dim Y0 As Integer = mParentForm.Top + y
            Dim wa As System.Drawing.Rectangle = Screen.FromControl(mParentForm).WorkingArea
            Dim wk As Integer = wa.Right
            Dim hk As Integer = wa.Bottom
            ' The right and bottom edges are clamped before the left and top, so a dialog larger
            ' than the working area ends up aligned to its top-left corner.
            If wk < X0 + cdWidth Then
                X0 = wk - cdWidth
            End If
            If hk < Y0 + cdHeight Then
                Y0 = hk - cdHeight
            End If

            If X0 < wa.Left Then
                X0 = wa.Left
            End If
            If Y0 < wa.Top Then
                Y0 = wa.Top
            End If
            MoveWindow(hWnd, X0, Y0, cdWidth, cdHeight, True)
            ' The base hook is skipped for this message, so its own init handling cannot
            ' reposition the dialog after the move.
            Return IntPtr.Zero

        End If
        Return MyBase.HookProc(hWnd, msg, wparam, lparam)

    End Function

    Private Structure RECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    Private Declare Auto Function GetWindowRect Lib "user32.dll" Alias "GetWindowRect" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    Private Declare Auto Function MoveWindow Lib "user32.dll" Alias "MoveWindow" (ByVal hWnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean

End Class
