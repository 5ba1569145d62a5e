' Entry point of the plugin process: it allows one running instance, loads the plugin database and
' the two plugin INI files, and checks the product. It then reads the option section of the
' parameter INI to choose the setting mode, which shows FormConfig, or the exec mode, which shows
' FormMain and/or FormMessage. When the parameters carry a process ID, the window helpers find
' that process's window, so dialogs are owned by it and centred on it through parentWindowHandle
' and parentRect. Main returns -1 when another instance runs, -3 on a failed product check, -2
' without a plugin ID, 0 on success and 1 on cancel or error.
Option Explicit On

Imports System.Threading
Imports eDocArrangement2Lib
Imports Library.IO
Imports BelvoRo

Namespace eDocArrangement2DwPlugin
Module ModuleMain
    Public Const SMTP_PASS As String = "YOUR_SMTP_PASSWORD"
    ''' <summary>
    ''' Both INI setters below overwrite its IniFileName, so after startup it names the setting INI
    ''' file.
    ''' </summary>
    Public gIniDll As New AppIniFileClass
    Public gFormMain As FormMain
    Public gFormConfig As FormConfig
    Public gFormMessage As FormMessage
    Public gPluginID As String
    Public gConfigPlugin As TreeDBClass
    Public gConfigPluginDllParameter As Library.IO.IniFile
    Public gConfigPluginDllSetting As Library.IO.IniFile
    Public gDbFilePath As String
    Public gExecuteSettings As New List(Of String)

    Private mCommand As CommandLineClass

    'Parent Process ID: OLE連携で使用
    Public parentProcessId As Integer = 0
    ''' <summary>
    ''' Zero means no owner window was found, so ShowDialog runs forms with Application.Run instead
    ''' of as owned dialogs.
    ''' </summary>
    Public parentWindowHandle As Integer = 0
    ''' <summary>
    ''' GetWindowRect in Main fills this; it stays all zero without a process ID, and
    ''' SetFormLocationCenterParent then leaves forms where they are.
    ''' </summary>
    Public parentRect As New RECT
    Public startupForm As Form = Nothing
    Public execOk As Boolean = False

    Public Declare Function GetWindowRect Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' GetWindow command that steps to the next window lower in the Z-order; the walks below use it
    ''' to visit every top-level window.
    ''' </summary>
    Public Const GW_HWNDNEXT = 2
    Public Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function GetWindow Lib "user32.dll" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpClassName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
    Public Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwprocessid As Integer) As Integer
    Public Declare Function IsWindowVisible Lib "user32.dll" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' Walks top-level windows in Z-order from the first one FindWindow returns for a null class
    ''' and title. Returns the first visible, parentless window of pid, or 0 once the walk runs out.
    ''' </summary>
    Public Function GetHwndFromPid(pid As Integer) As Integer
        Dim hwnd As Integer
        Dim wc As String = Nothing
        Dim nwcHwnd As String = Nothing
        hwnd = FindWindow(wc, nwcHwnd)
        Do While hwnd <> 0
            Dim wdhprt As Integer = GetParent(hwnd)
            Dim vis As Integer = IsWindowVisible(hwnd)
            If wdhprt = 0 AndAlso vis <> 0 AndAlso pid = GetPidFromHwnd(hwnd) Then
                Return hwnd
            End If

            hwnd = GetWindow(hwnd, GW_HWNDNEXT)
        Loop

        Return hwnd
    End Function

    ''' <summary>
    ''' Collects each visible window of pid with its GetParent result and prefers the first one that
    ''' has a parent and is not itself the parent of another collected window; otherwise it falls
    ''' back to the first parentless one. Example: main window A with parent 0 and dialog B with
    ''' parent A give [A, B] and [0, A]; A is skipped for its zero parent, and B is returned because
    ''' no entry names B.
    ''' </summary>
    Public Function GetEndHwndFromPid(pid As Integer) As Integer
        Dim hwnd As Integer
        Dim wc As String = Nothing
        Dim nwcHwnd As String = Nothing
        hwnd = FindWindow(wc, nwcHwnd)

        Dim hwndList As New List(Of Integer)
        Dim wdhprtList As New List(Of Integer)

        Dim defaultHwnd = 0

        Do While hwnd <> 0
            Dim vis As Integer = IsWindowVisible(hwnd)
            If vis <> 0 AndAlso pid = GetPidFromHwnd(hwnd) Then
                Dim wdhprt As Integer = GetParent(hwnd)
                hwndList.Add(hwnd)
                wdhprtList.Add(wdhprt)

                If wdhprt = 0 Then
                    If defaultHwnd = 0 Then defaultHwnd = hwnd
                End If
            End If

            hwnd = GetWindow(hwnd, GW_HWNDNEXT)
        Loop

        If hwndList.Count = 0 Then Return hwnd

        For i As Integer = 0 To hwndList.Count - 1
            If wdhprtList(i) <> 0 AndAlso wdhprtList.Contains(hwndList(i)) = False Then
                Return hwndList(i)
            End If
        Next
        Return defaultHwnd
    End Function

    Public Function GetPidFromHwnd(hwnd As Integer) As Integer
        Dim pid As Integer
        GetWindowThreadProcessId(hwnd, pid)

        Return pid
    End Function

    ''' <summary>
    ''' Centres the form on the calling window: with parent Left 100, Right 900 and a form 400 wide,
    ''' Left becomes 100 + (800 - 400) / 2 = 300.
    ''' </summary>
    Public Sub SetFormLocationCenterParent(form As Form)
        If parentRect.Left = 0 AndAlso parentRect.Top = 0 AndAlso parentRect.Right = 0 AndAlso parentRect.Bottom = 0 Then
            Return
        End If

        form.Left = parentRect.Left + CInt((parentRect.Right - parentRect.Left - form.Width) / 2)
        form.Top = parentRect.Top + CInt((parentRect.Bottom - parentRect.Top - form.Height) / 2)
    End Sub

    ''' <summary>
    ''' Wraps a raw window handle as an IWin32Window so Form.ShowDialog can take another process's
    ''' window as its owner.
    ''' </summary>
    Public Class FormDummy
        Implements IWin32Window

        Public Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
    End Class

    ''' <summary>
    ''' Without an owner, Application.Run runs the message loop and returns when the form closes, so
    ''' callers can still read DialogResult afterwards.
    ''' </summary>
    Private Sub ShowDialog(form As Form)
        If parentWindowHandle = 0 Then
            System.Windows.Forms.Application.Run(form)
            Return
        End If
        form.ShowDialog(New FormDummy() With {
            .Handle = New IntPtr(parentWindowHandle)
        })
    End Sub

    Function Main(cmdArgs() As String) As Integer
        Try
            CommonLibClass.SetGregorianCalendar()

            ' 同時実行を制限するwhileなどより前に下記を初期化せずに
            ' プロセスを実行するとエラーメッセージを表示できない
            Using mutex As Library.Tasks.Mutex = New Library.Tasks.Mutex("eDocArrangement2Plugin")

                ' 多重起動を認めないアプリケーションの場合
                If Not mutex.WaitOne(0) Then

                    ' 既に別のアプリケーションが起動している場合はプログラムを終了する
                    Return -1

                End If

                ' SetCompatibleTextRenderingDefault throws once any window exists, so these calls
                ' must stay before every form.
                Application.EnableVisualStyles()
                Application.SetCompatibleTextRenderingDefault(False)
                AppCommonClass.SetIniFile(False, True)
                ' Each setter puts its new store into the module field passed ByRef; the parameter
                ' INI decides every choice Main makes below.
                SetIniFileOfPlugin(gIni, gConfigPlugin)
                SetIniFileOfPluginDllParameter(gIniDll, gConfigPluginDllParameter)
                SetIniFileOfPluginDllSetting(gIniDll, gConfigPluginDllSetting)

                Dim product As String = AppCommonClass.CheckProductID()
                ' A message starting with the trial-period notice lets startup go on; any other
                ' non-empty message is shown and ends the run with -3.
                If product <> "" And product.IndexOf("試用期間中です。") <> 0 Then
                    MsgBox(product)
                    Return -3
                End If

                ' パラメータを読み込む
                Dim commandMode As String = "setting"
                ' ContainsKey is tested before indexing because reading an absent section through
                ' Item would add it; any mode other than exec keeps the setting mode.
                If (gConfigPluginDllParameter.ContainsKey("option") AndAlso
                    gConfigPluginDllParameter("option").ContainsKey("mode")) AndAlso
                        gConfigPluginDllParameter("option")("mode") = "exec" Then
                    commandMode = "exec"
                End If
                ' A failed TryParse leaves parentProcessId at 0 and skips the window lookup, so
                ' dialogs then run unowned and uncentred.
                If gConfigPluginDllParameter.ContainsKey("option") AndAlso
                gConfigPluginDllParameter("option").ContainsKey("processId") AndAlso
                    Integer.TryParse(gConfigPluginDllParameter("option")("processId"), parentProcessId) Then
                    ' The innermost visible window of the calling process becomes the owner of
                    ' every dialog shown here.
                    If parentWindowHandle = 0 Then parentWindowHandle = GetEndHwndFromPid(parentProcessId)
                    GetWindowRect(parentWindowHandle, parentRect)
                End If
                If commandMode = "setting" Then
                    If gConfigPluginDllParameter.ContainsKey("option") AndAlso gConfigPluginDllParameter("option").ContainsKey("commandName") Then
                        gPluginID = gConfigPluginDllParameter("option")("commandName")
                    End If
                Else
                    If gConfigPluginDllParameter.ContainsKey("pluggedin") AndAlso gConfigPluginDllParameter("pluggedin").ContainsKey("ps_pszFunction") Then
                        gPluginID = gConfigPluginDllParameter("pluggedin")("ps_pszFunction")
                    End If
                End If
                ' A missing ID leaves gPluginID as Nothing, which VB compares equal to an empty
                ' string, so both cases end the run with -2.
                If gPluginID = "" Then
                    Return -2
                End If

                ' Stays 1 unless the user confirms a dialog, so a cancel returns the same code as
                ' an error.
                Dim retCode As Integer = 1
                Try
                    If commandMode = "setting" Then
                        gFormConfig = New FormConfig()
                        ShowDialog(gFormConfig)
                        If gFormConfig.DialogResult = DialogResult.OK Then
                            retCode = 0
                        End If
                    Else
                        ' Temp Path の設定
                        gDbFilePath = IO.Path.Combine(AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.FileList), IO.Path.GetFileNameWithoutExtension(gIni.IniFileName) & "_FileList.db")


                        With gConfigPlugin
                            Try
                                ' The resident threads start before any DocuWorks call on this
                                ' thread, and the Finally below stops them in reverse order of
                                ' creation.
                                DocuWorks.WorkFolder = AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.DocuWorksWorkFolder)

                                ' メインプロセススレッドとは別の STA スレッドを生成する
                                ' 生成を行うと正しい動作を保証するための特別な処理が開始されます
                                '            下記内容を確実に実施してください。
                                DocuWorks.InitializeResidentStaThread()

                                ' メインプロセススレッド上で DocuWorks への API コールが発生する前に
                                ' 注釈消去時のエラーを出さないための設定となります
                                '            下記内容を確実に実施してください。
                                DocuWorks.CountermeasuresForAnnotationDeletionError()

                                ' メインプロセススレッドとは別の直列化を掌るスレッドを生成する
                                ' 生成を行うと正しい動作を保証するための特別な処理が開始されます
                                '            下記内容を確実に実施してください。
                                AppCommonClass.ManagingCancel.InitializeResidentThread(AppCommonClass.ManagingCancel.ApplicationType.Command)

                                ' 処理選択画面の表示
                                If .Exists("PluginConfigForm_" & gPluginID) Then
                                    ' The saved choices for this plugin decide the flow:
                                    ' rdoExecType1 shows FormMain first, and rdoExecType2 queues
                                    ' the setting chosen in cboSettingList and goes straight to
                                    ' FormMessage. With neither checked, retCode stays 1.
                                    With .Thread("PluginConfigForm_" & gPluginID)
                                        If .Thread("rdoExecType1").DataValue("Checked") = "True" Then
                                            ' メイン画面の表示
                                            gFormMain = New FormMain()
                                            ShowDialog(gFormMain)
                                            If gFormMain.DialogResult = DialogResult.OK Then
                                                ShowFormMessage()
                                                retCode = 0
                                            End If
                                        ElseIf .Thread("rdoExecType2").DataValue("Checked") = "True" Then
                                            gExecuteSettings.Add(.Thread("cboSettingList").DataValue("SelectedValue"))
                                            ShowFormMessage()
                                            retCode = 0
                                        End If
                                    End With
                                Else
                                    ' メイン画面の表示
                                    gFormMain = New FormMain()
                                    ShowDialog(gFormMain)
                                    If gFormMain.DialogResult = DialogResult.OK Then
                                        ShowFormMessage()
                                        retCode = 0
                                    End If
                                End If

                            Finally
                                ' メインプロセススレッドとは別の直列化を掌るスレッドを終了する
                                ' 生成を行っていない状態で呼び出しても以後の動作に影響しません
                                '            下記内容を確実に実施してください。
                                AppCommonClass.ManagingCancel.FinalizeResidentThread()

                                ' メインプロセススレッドとは別の STA スレッドを終了する
                                ' 生成を行っていない状態で呼び出しても以後の動作に影響しません
                                '            下記内容を確実に実施してください。
                                DocuWorks.FinalizeResidentStaThread()
                            End Try
                        End With
                    End If
                Finally
                    ' Runs in both modes; in setting mode gDbFilePath is Nothing, so EndProc's
                    ' existence checks find nothing to delete.
                    EndProc()
                End Try
                Return retCode

            End Using
        Catch ex As Exception
            ' Any exception from setup or the dialogs lands here after the Using block has
            ' disposed the mutex, and is shown with its stack trace.
            ErrorMessage(ex)
            Return 1
        End Try
    End Function 'Main
    ''' <summary>
    ''' Fills the file-list database from the section pluggedin.ps_pszFiles, one entry per value
    ''' split into folder and file name, and only then shows FormMessage. Keys are ignored, and an
    ''' absent section is created empty, so no files are added.
    ''' </summary>
    Public Sub ShowFormMessage()
        gFormMessage = New FormMessage()

        Try
            gFormMessage.CreateFileList(gDbFilePath)
            For Each fileElem In gConfigPluginDllParameter("pluggedin.ps_pszFiles")
                Dim source = fileElem.Value
                gFormMessage.FileList.AddFileList("InputFileList", IO.Path.GetDirectoryName(source), IO.Path.GetFileName(source), Nothing)
            Next

        Catch ex As Exception
            Throw ex
        Finally
            ' Commit and DisConnect run even when adding fails, releasing the database before the
            ' exception reaches Main, which then skips the dialog.
            If gFormMessage.FileList IsNot Nothing Then
                With (gFormMessage.FileList)
                    .Commit()
                    .DisConnect()
                End With
            End If
        End Try

        ShowDialog(gFormMessage)
    End Sub
    ''' <summary>
    ''' ByRef lets the new TreeDBClass replace the module field the caller passes; only this store
    ''' also gets an all-users path.
    ''' </summary>
    Private Sub SetIniFileOfPlugin(ByVal aIni As AppIniFileClass, ByRef aConfigPlugin As TreeDBClass)
        Dim pathObj As New IniFilePathClass
        pathObj.CompanyName = "BelvoRo"
        pathObj.ApplicationName = "eDocArrangement2"
        pathObj.IniFileName = "eDocArrangement2Plugin.db"
        aIni.IniFileName = pathObj.GetIniFilePath(False)
        aIni.IniFileNameInAllUsers = pathObj.GetAllUsersAppDataIniFilePath()
        pathObj = Nothing
        aConfigPlugin = New TreeDBClass(aIni.IniFileName, 64 * 1024)
    End Sub

    ''' <summary>
    ''' A Nothing encoding keeps IniFile's UTF-8 default; a missing file gives an empty store, which
    ''' leads Main to return -2.
    ''' </summary>
    Private Sub SetIniFileOfPluginDllParameter(ByVal aIni As AppIniFileClass, ByRef aConfigPluginDllParameter As Library.IO.IniFile)
        Dim pathObj As New IniFilePathClass
        pathObj.CompanyName = "BelvoRo"
        pathObj.ApplicationName = "eDocArrangement2"
        pathObj.IniFileName = "plugin\pluginParameter.ini"
        aIni.IniFileName = pathObj.GetIniFilePath(False)
        pathObj = Nothing
        aConfigPluginDllParameter = New Library.IO.IniFile(aIni.IniFileName, Nothing)
    End Sub

    Private Sub SetIniFileOfPluginDllSetting(ByVal aIni As AppIniFileClass, ByRef aConfigPluginDllSetting As Library.IO.IniFile)
        Dim pathObj As New IniFilePathClass
        pathObj.CompanyName = "BelvoRo"
        pathObj.ApplicationName = "eDocArrangement2"
        pathObj.IniFileName = "plugin\pluginSetting.ini"
        aIni.IniFileName = pathObj.GetIniFilePath(False)
        pathObj = Nothing
        aConfigPluginDllSetting = New Library.IO.IniFile(aIni.IniFileName, Nothing)
    End Sub

    Public Sub ErrorMessage(ByVal ex As Exception)
        MsgBox(GetErrorMessage(ex) & vbCrLf & vbCrLf & ex.StackTrace.ToString, vbExclamation)
    End Sub

    ''' <summary>
    ''' DocuWorks errors are rebuilt as an AppException with the situation, the API message and
    ''' Class.Method, so both kinds share one format. These end in two line breaks, so ErrorMessage
    ''' puts the stack trace after a blank line.
    ''' </summary>
    Public Function GetErrorMessage(ByVal ex As Exception) As String
        If TypeOf ex Is DocuWorksException = True Then
            Dim dwEx As DocuWorksException = CType(ex, DocuWorksException)
            Dim appEx As New AppException(dwEx.ErrorMessageSituation) With {.DwApi = dwEx.ErrorMessage}
            appEx.DetailMessage = dwEx.ClassName & "." & dwEx.MethodName
            Return appEx.CreateMessage() & vbCrLf & vbCrLf
        ElseIf TypeOf ex Is AppException = True Then
            Return CType(ex, AppException).CreateMessage() & vbCrLf & vbCrLf
        End If
        Return ex.Message
    End Function

    ''' <summary>
    ''' Deletes the temporary database and then its folder, each in its own Try, so a failed file
    ''' delete still lets the folder delete run; errors are shown, not thrown.
    ''' </summary>
    Public Sub EndProc()
        Try
            If IO.File.Exists(gDbFilePath) Then
                FileSystemClass.DeleteFile(gDbFilePath, 5)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

        Try
            Dim path As String = IO.Path.GetDirectoryName(gDbFilePath)
            If IO.Directory.Exists(path) Then
                FileSystemClass.DeleteFolder(path, 5)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Walks the tree depth-first in key order, adding a (Text, Text) pair for each child tagged
    ''' BatchType and descending into each child tagged FolderType; other children are skipped.
    ''' </summary>
    Public Sub GetProcListSub(aThread As TreeDBClass, result As List(Of KeyValuePair(Of String, String)))
        With aThread
            For Each key As String In .Keys
                If .DataType(key) = TreeDBClass.eDataType.Thread Then
                    With .Thread(key)
                        If .Exists("Tag") AndAlso .DataValue("Tag") = "BatchType" Then
                            Dim elem As New KeyValuePair(Of String, String)(.DataValue("Text"), .DataValue("Text"))
                            result.Add(elem)
                        ElseIf .Exists("Tag") AndAlso .DataValue("Tag") = "FolderType" Then
                            GetProcListSub(aThread.Thread(key), result)
                        End If
                    End With
                End If
            Next
        End With
    End Sub
End Module
End Namespace
