' Wraps the standard folder browser dialog so that it opens centered over its owner window.
' ShowDialog records the owner handle and installs a CBT hook on the current thread before showing
' the wrapped dialog. When the hook sees the first activation, it centers that window on the owner
' without resizing it, then removes itself. The four properties pass straight through to the
' wrapped dialog, so set them before calling ShowDialog.
Imports System.Windows.Forms

Public Class FolderBrowserDialogEx

    ''' <summary>
    ''' Fields stay in the Win32 RECT order (left, top, right, bottom) because GetWindowRect fills
    ''' this structure by reference.
    ''' </summary>
    Private Structure RECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
        Public Function Width() As Integer
            Return right - left
        End Function
        Public Function Height() As Integer
            Return bottom - top
        End Function
    End Structure

    Private hOwner As IntPtr = IntPtr.Zero
    Private hHook As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Kept in a field so the delegate stays reachable while native code holds its callback
    ''' pointer.
    ''' </summary>
    Private mHookProc As HOOKPROC
    Private mFolderBrowserDialog As New System.Windows.Forms.FolderBrowserDialog

    Public Property Description As String
        Get
            Return mFolderBrowserDialog.Description
        End Get
        Set(ByVal value As String)
            mFolderBrowserDialog.Description = value
        End Set
    End Property

    Public Property RootFolder As System.Environment.SpecialFolder
        Get
            Return mFolderBrowserDialog.RootFolder
        End Get
        Set(ByVal value As System.Environment.SpecialFolder)
            mFolderBrowserDialog.RootFolder = value
        End Set
    End Property

    Public Property SelectedPath As String
        Get
            Return mFolderBrowserDialog.SelectedPath
        End Get
        Set(ByVal value As String)
            mFolderBrowserDialog.SelectedPath = value
        End Set
    End Property

    Public Property ShowNewFolderButton As Boolean
        Get
            Return mFolderBrowserDialog.ShowNewFolderButton
        End Get
        Set(ByVal value As Boolean)
            mFolderBrowserDialog.ShowNewFolderButton = value
        End Set
    End Property

    Private Function GetWindowHInstance(ByVal hWnd As IntPtr) As IntPtr
        ' Reads the owner window's instance handle, which is passed when the hook is installed.
        Return GetWindowLong(hWnd, GWL_HINSTANCE)
    End Function

    ''' <summary>
    ''' Fixes the hook type to CBT and limits it to the given thread, which is the thread that shows
    ''' the dialog.
    ''' </summary>
    Private Shared Function SetWindowsHookEx(ByVal lpfn As HOOKPROC,
                                             ByVal hInstance As IntPtr,
                                             ByVal threadId As IntPtr) As IntPtr
        Return SetWindowsHookEx(WH_CBT, lpfn, hInstance, threadId)
    End Function

    Private Function GetWindowRect(ByVal hWnd As IntPtr) As RECT
        Dim windowRect As RECT

        GetWindowRect(hWnd, windowRect)

        Return windowRect
    End Function

    Private Function SetWindowPos(ByVal hWnd As IntPtr, ByVal x As Integer, ByVal y As Integer) As Boolean
        ' These flags keep the window's size, Z-order and activation unchanged, so the zero size
        ' and insert-after arguments are ignored.
        Dim flags As UInteger = SWP_NOSIZE Or SWP_NOZORDER Or SWP_NOACTIVATE

        Return SetWindowPos(hWnd, 0, x, y, 0, 0, flags)
    End Function

    Private Function HookProcess(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        ' On activation, wParam is the window about to be activated; the first one seen after the
        ' hook is installed is treated as the dialog.
        If nCode = HCBT_ACTIVATE Then
            Dim rectOwner As RECT = GetWindowRect(hOwner)
            Dim rectDlg As RECT = GetWindowRect(wParam)

            ' Example: an owner with left 100 and width 800, and a dialog 400 wide, gives x = 100
            ' + (800 - 400) / 2 = 300; an odd difference leaves .5, which CInt rounds to even.
            Dim x As Double = rectOwner.left + (rectOwner.Width() - rectDlg.Width()) / 2
            Dim y As Double = rectOwner.top + (rectOwner.Height() - rectDlg.Height()) / 2

            SetWindowPos(wParam, CInt(x), CInt(y))

            ' Unhooks after the first activation, so later activations do not move the dialog
            ' again; the chained call below then passes the zeroed handle.
            UnhookWindowsHookEx(hHook)
            hHook = IntPtr.Zero
        End If

        Return CallNextHookEx(hHook, nCode, wParam, lParam)
    End Function

    Public Function ShowDialog(ByVal owner As IWin32Window) As DialogResult
        Dim hdlg As IntPtr = owner.Handle

        hOwner = hdlg

        '呼び出し元のインスタンスハンドルを取得する
        Dim hInst As IntPtr = GetWindowHInstance(hdlg)

        'CBTフックを掛ける
        Dim currentThreadId As IntPtr = GetCurrentThreadId()
        mHookProc = AddressOf HookProcess
        ' The hook must be installed before ShowDialog, because the dialog is created and
        ' activated inside that modal call.
        hHook = SetWindowsHookEx(mHookProc, hInst, currentThreadId)

        'フォルダ選択ダイアログを表示する
        Dim result As DialogResult = mFolderBrowserDialog.ShowDialog(owner)
        ' Keeps the delegate alive until the modal call returns, since the hook may still call it
        ' until then.
        GC.KeepAlive(mHookProc)
        Return result
    End Function

#Region "Win32 constants"
    Private Const GWL_HINSTANCE As Integer = (-6)
    Private Const WH_CBT As Integer = 5
    Public Const HCBT_ACTIVATE As Integer = 5
    Private Const SWP_NOSIZE As UInteger = &H1
    Private Const SWP_NOZORDER As UInteger = &H4
    Private Const SWP_NOACTIVATE As UInteger = &H10
#End Region

#Region "Win32 functions"
    Private Declare Auto Function GetWindowLong Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nIndex As Integer) As IntPtr
    Private Declare Auto Function GetCurrentThreadId Lib "kernel32.dll" () As IntPtr
    Private Declare Auto Function SetWindowsHookEx Lib "user32.dll" (ByVal idHook As Integer, ByVal lpfn As HOOKPROC, ByVal hInstance As IntPtr, ByVal threadId As IntPtr) As IntPtr
    Private Declare Auto Function UnhookWindowsHookEx Lib "user32.dll" (ByVal hHook As IntPtr) As Boolean
    Private Declare Auto Function CallNextHookEx Lib "user32.dll" (ByVal hHook As IntPtr, ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    Private Declare Auto Function GetWindowRect Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    Private Declare Auto Function SetWindowPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As UInteger) As Boolean

#End Region

#Region "Delegates"
    Private Delegate Function HOOKPROC(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
#End Region
End Class
