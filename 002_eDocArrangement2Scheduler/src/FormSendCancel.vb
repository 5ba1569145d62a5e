' Shows the processes recorded in a shared cancel-state tree database and lets the user ask a
' chosen process to stop. On load the form styles the grid, registers the status bar and a Yes/No
' message box with the message class, and opens the cancel-state database. It then fills the list,
' restores the saved layout and starts Timer1. Each tick calls DispProcessList, which adds or
' updates rows and drops rows for processes that are gone. A button click writes a Cancel or
' FileLoopCancel flag into that process's entry, and the layout is saved to gConfigInfo when the
' form closes.
Imports eDocArrangement2Lib
Imports BelvoRo.Control

Public Class FormSendCancel
    ' メッセージ管理クラス
    WithEvents mMsg As MessageControlClass
    ''' <summary>
    ''' Saves and restores the grid and form layout under the "SendCancelForm" group in
    ''' LoadFormSetting and SaveFormSetting.
    ''' </summary>
    WithEvents mCtrl As eDocArrangement2Lib.CtrlSaveLoadForTreeDBClass
    Dim mCancelState As TreeDBClass
    Dim mUserName As String
    ''' <summary>
    ''' Maps a process id string to the "finished" message for a process this form cancelled;
    ''' RemoveProcessRow shows that message when the row disappears.
    ''' </summary>
    Dim mCancelId As Dictionary(Of String, String)

    Public Sub New()

        ' この呼び出しは、Windowsフォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() の呼び出しの後で初期化を追加します。

    End Sub
    Private Sub FormSendCancel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' フォントの設定
            With gridProcessList
                .Font = New Font("メイリオ", 10)
                .RowTemplate.Height = 32
                With .RowsDefaultCellStyle
                    ' Selection colours are set so a selected row looks like an unselected one,
                    ' matching the ClearSelection calls after every refresh and click.
                    .SelectionForeColor = gridProcessList.ForeColor
                    .SelectionBackColor = Color.White
                End With

            End With
            ' コントロールの保存・読込を行うクラス
            mCtrl = New eDocArrangement2Lib.CtrlSaveLoadForTreeDBClass(Me)
            ' メッセージ管理クラス初期化
            mMsg = New MessageControlClass
            mCancelId = New Dictionary(Of String, String)
            ' ステータスバーのオブジェクトをメッセージクラスに登録
            mMsg.RegisterObject("SBar", StatusLabel1.Name, New StatusLabelMessage(StatusLabel1))

            mMsg.RegisterObject("MsgBoxYesNo", "MsgBoxYesNo", New MsgboxMessage("eDocArrangement2", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Me))
            mCancelState = New TreeDBClass(AppCommonClass.GetCancelStateDatabaseFileName, &H10000)
            mUserName = System.Environment.UserName
            ' The list is filled before LoadFormSetting and before the timer starts, so the first
            ' view does not wait for a tick.
            DispProcessList()
            LoadFormSetting()
            mCanBeResizedFlag = True

            Timer1.Start()

        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            mCanBeResizedFlag = True
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the "CancelState" node in one transaction: SetGridItem adds or
    ''' updates a row for each process key, then RemoveProcessRow drops stale rows; the Finally
    ''' always commits, including on the early Exit Sub when the node is missing.
    ''' </summary>
    Private Sub DispProcessList()
        Try
            mCancelState.BeginTransaction()
            mCancelState.RemoveCache("CancelState")
            If Not mCancelState.Exists("CancelState") Then Exit Sub
            Dim processList As TreeDBClass = mCancelState.Thread("CancelState")
            For Each processKey As String In processList.Keys
                SetGridItem(processKey, processList.Thread(processKey))
            Next
            processList = Nothing
            RemoveProcessRow(mCancelState.Thread("CancelState"))
            gridProcessList.ClearSelection()
        Catch ex As Exception
        Finally
            mCancelState.Commit()
        End Try
    End Sub
    ''' <summary>
    ''' Maps an ApplicationType value to the executable name shown in column 0; "Command" gives
    ''' eDocArrangement2Command.exe, while any other value, including empty, gives
    ''' eDocArrangement2Plugin.exe.
    ''' </summary>
    Private Function GetProcessName(ByVal aType As String) As String
        Select Case aType
            Case "Service"
                Return "eDocArrangement2Service.exe"
            Case "Command"
                Return "eDocArrangement2Command.exe"
            Case Else
                Return "eDocArrangement2Plugin.exe"
        End Select
    End Function
    ''' <summary>
    ''' Finds the row whose column 1 holds aProcessId, or appends one, and copies the entry's fields
    ''' into it. With rows "100","200" and aProcessId "200" the loop stops with rowIndex 1; for
    ''' "300" it sets rowIndex to Count, which is 2, and inserts there.
    ''' </summary>
    Private Sub SetGridItem(ByVal aProcessId As String, ByVal aStatus As TreeDBClass)
        Dim isExistRow As Boolean = False
        Dim rowIndex As Integer = 0
        With aStatus
            ' Only Service entries and entries whose UserName equals the current Windows user are
            ' shown; other users' processes are skipped entirely.
            If .DataValue("ApplicationType") = "Service" OrElse .DataValue("UserName") = mUserName Then
                For Each row As DataGridViewRow In gridProcessList.Rows
                    If row.Cells(1).Value = aProcessId Then
                        isExistRow = True
                        Exit For
                    End If
                    rowIndex += 1
                Next
                If isExistRow = False Then
                    rowIndex = gridProcessList.Rows.Count
                    gridProcessList.Rows.Insert(rowIndex, New Object() {})
                End If
                With aStatus
                    gridProcessList(0, rowIndex).Value = GetProcessName(.DataValue("ApplicationType"))
                    gridProcessList(1, rowIndex).Value = aProcessId
                    gridProcessList(2, rowIndex).Value = .DataValue("UserName")
                    gridProcessList(3, rowIndex).Value = .DataValue("SettingName")
                    gridProcessList(4, rowIndex).Value = .DataValue("Status")
                    ' Both button columns show the same caption; which kind of cancel is asked for
                    ' depends only on the column clicked.
                    gridProcessList(5, rowIndex).Value = "停止"
                    gridProcessList(6, rowIndex).Value = "停止"
                    ' A full Cancel disables both buttons, while FileLoopCancel disables only
                    ' column 6, so the immediate stop stays available after a loop cancel.
                    If .DataValue("Cancel") = "True" Then
                        CType(gridProcessList.Rows(rowIndex).Cells(5), CustomDataGridViewDisableButtonCell).Enabled = False
                    End If
                    If .DataValue("Cancel") = "True" OrElse .DataValue("FileLoopCancel") = "True" Then
                        CType(gridProcessList.Rows(rowIndex).Cells(6), CustomDataGridViewDisableButtonCell).Enabled = False
                    End If
                End With
            End If
        End With
    End Sub
    ''' <summary>
    ''' Removes grid rows whose process id is no longer under aStatus or whose process has ended,
    ''' and deletes the database entries of ended processes.
    ''' </summary>
    Private Sub RemoveProcessRow(ByVal aStatus As TreeDBClass)
        ' Treats an id as ended when it is not an integer, or when Process.GetProcessById throws
        ' because no such process is running; "abc" and an unused id both give True.
        Dim isProcessEnd As Func(Of String, Boolean) = Function(processIdString As String)
                                                           Dim processIdNumber As Integer
                                                           If Integer.TryParse(processIdString, processIdNumber) Then
                                                               Try
                                                                   Process.GetProcessById(processIdNumber)
                                                                   Return False
                                                               Catch ex As Exception
                                                               End Try
                                                           End If
                                                           Return True
                                                       End Function
        Dim removeRows As New List(Of Integer)
        For Each row As DataGridViewRow In gridProcessList.Rows
            Dim rowProcessId As String = row.Cells(1).Value
            Dim isEnd As Boolean = isProcessEnd(rowProcessId)
            If Not aStatus.Exists(rowProcessId) OrElse isEnd Then
                removeRows.Add(row.Index)
                ' A row this form cancelled shows its stored "finished" message in the status bar
                ' once, then forgets it.
                If mCancelId.ContainsKey(rowProcessId) Then
                    mMsg.MessageOut(mCancelId(rowProcessId), "SBar", "")
                    mCancelId.Remove(rowProcessId)
                End If
                ' Entries are deleted only for processes that have actually ended; an id that is
                ' missing from aStatus has nothing left to delete.
                If isEnd Then
                    Try
                        aStatus.BeginTransaction()
                        aStatus.RemoveData(rowProcessId)
                        aStatus.Commit()
                    Catch ex As Exception
                        aStatus.Rollback()
                    End Try
                End If
            End If
        Next
        ' Rows are removed from the highest index down. Removing indexes 1 and 3 in ascending
        ' order would shift old row 3 to index 2 and delete the wrong row.
        removeRows.Reverse()

        For Each rowNumber As Integer In removeRows
            gridProcessList.Rows.RemoveAt(rowNumber)
        Next
    End Sub
    Private Sub gridProcessList_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles gridProcessList.CellContentClick
        Try
            If e.RowIndex < 0 Then Exit Sub
            ' Reacts only to clicks in the custom button columns, comparing type names; a click on
            ' a disabled button cell is ignored.
            If CType(sender, DataGridView).Columns(e.ColumnIndex).GetType.FullName = GetType(CustomDataGridViewDisableButtonColumn).FullName Then
                If Not CType(gridProcessList.Rows(e.RowIndex).Cells(e.ColumnIndex), CustomDataGridViewDisableButtonCell).Enabled Then Exit Sub
                Dim targetProcessId = gridProcessList(1, e.RowIndex).Value
                Dim targetProcessName As String = $"{gridProcessList(0, e.RowIndex).Value}({targetProcessId})"
                ' The list is not refreshed while the dialog is open, so e.RowIndex keeps pointing at this row.
                Timer1.Stop()
                If e.ColumnIndex = 5 Then
                    mMsg.MessageOut($"{targetProcessName}をキャンセルしますか？{System.Environment.NewLine}このキャンセルは即時停止を行いますので、処理の途中で終了してしまう場合があります。", "MsgBoxYesNo", "")
                    If mMsg.MessageBoxResult = MsgBoxResult.No Then Exit Sub
                    With mCancelState
                        Try
                            .BeginTransaction()
                            ' Rechecks inside the transaction because the process may have ended
                            ' and been removed while the confirmation dialog was open.
                            If Not .Thread("CancelState").Exists(targetProcessId) Then
                                mMsg.MessageOut($"{targetProcessName}は既に終了しています。", "SBar", "")
                                Exit Sub
                            End If
                            With .Thread("CancelState").Thread(targetProcessId)
                                ' Sets Cancel and a status of "キャンセル中" on the process's entry,
                                ' then disables both buttons at once instead of waiting for the
                                ' next refresh.
                                .AddData("True", "Cancel")
                                .AddData("キャンセル中", "Status")
                                mCancelId(targetProcessId) = $"{targetProcessName}を終了しました。"
                                mMsg.MessageOut($"{targetProcessName}をキャンセルしています。", "SBar", "")
                                DisableButton(CType(gridProcessList.Rows(e.RowIndex).Cells(5), CustomDataGridViewDisableButtonCell))
                                DisableButton(CType(gridProcessList.Rows(e.RowIndex).Cells(6), CustomDataGridViewDisableButtonCell))
                                gridProcessList.UpdateCellValue(5, e.RowIndex)
                                gridProcessList.UpdateCellValue(6, e.RowIndex)
                            End With
                        Finally
                            .Commit()
                        End Try
                    End With
                ElseIf e.ColumnIndex = 6 Then
                    mMsg.MessageOut($"{targetProcessName}をファイルの繰り返しキャンセルしますか？{System.Environment.NewLine}このキャンセルは最上位のファイルの繰り返し処理でファイル単位で停止しますので、安全に終了することができます。", "MsgBoxYesNo", "")
                    If mMsg.MessageBoxResult = MsgBoxResult.No Then Exit Sub
                    With mCancelState
                        Try
                            .BeginTransaction()
                            If Not .Thread("CancelState").Exists(targetProcessId) Then
                                mMsg.MessageOut($"{targetProcessName}は既に終了しています。", "SBar", "")
                                Exit Sub
                            End If
                            With .Thread("CancelState").Thread(targetProcessId)
                                ' Sets FileLoopCancel and a status of "繰り返しキャンセル中"; only the
                                ' loop-cancel button is disabled, matching SetGridItem's rule for
                                ' this flag.
                                .AddData("True", "FileLoopCancel")
                                .AddData("繰り返しキャンセル中", "Status")
                                mCancelId(targetProcessId) = $"{targetProcessName}を終了しました。"
                                mMsg.MessageOut($"{targetProcessName}を繰り返しキャンセルしています。", "SBar", "")
                                DisableButton(CType(gridProcessList.Rows(e.RowIndex).Cells(6), CustomDataGridViewDisableButtonCell))
                                gridProcessList.UpdateCellValue(6, e.RowIndex)
                            End With
                        Finally
                            .Commit()
                        End Try
                    End With
                End If
                gridProcessList.ClearSelection()
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            ' The timer is restarted on every exit path, including a No answer, an already-ended
            ' process and an exception.
            Timer1.Start()
        End Try
    End Sub
    Private Sub DisableButton(ByVal buttonCell As CustomDataGridViewDisableButtonCell)
        Try
            buttonCell.Enabled = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Layout errors on close are reported through ErrorMessage and do not stop the form from
    ''' closing.
    ''' </summary>
    Private Sub FormSendCancel_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            SaveFormSetting()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    Private Sub SaveFormSetting()
        Dim ctrl As New eDocArrangement2Lib.CtrlSaveLoadForTreeDBClass(Me)
        ' The name is fixed before grouping so that Save and Load use the same "SendCancelForm"
        ' key in gConfigInfo.
        Me.Name = "SendCancelForm"
        With mCtrl
            ' Only the grid's header settings are saved, not its rows, because the rows are
            ' rebuilt from the database on every refresh.
            .AddDataGridViewOption("gridProcessList").HeaderOnly = True
            Dim ObjGrp As eDocArrangement2Lib.CtrlSaveLoadGroupClass = .Group(Me.Name)
            ObjGrp.AddControlName(Me.Name)
            ObjGrp.AddControlName("gridProcessList")
            ' Save runs inside a gConfigInfo transaction that is committed afterwards;
            ' LoadFormSetting only reads and opens none.
            eDocArrangement2Lib.ModuleMain.gConfigInfo.BeginTransaction()
            .Save(eDocArrangement2Lib.ModuleMain.gConfigInfo, Me.Name, Me.Controls)
            eDocArrangement2Lib.ModuleMain.gConfigInfo.Commit()
        End With
    End Sub
    Private Sub LoadFormSetting()
        Dim ctrl As New eDocArrangement2Lib.CtrlSaveLoadForTreeDBClass(Me)
        Me.Name = "SendCancelForm"
        With mCtrl
            Dim ObjGrp As eDocArrangement2Lib.CtrlSaveLoadGroupClass = .Group(Me.Name)
            ObjGrp.AddControlName(Me.Name)
            ObjGrp.AddControlName("gridProcessList")
            .Load(eDocArrangement2Lib.ModuleMain.gConfigInfo, Me.Name, Me.Controls)
        End With
    End Sub
    Private mCanBeResizedFlag As Boolean = False
    Private Sub FormSendCancel_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            gridProcessList.ClearSelection()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs DispProcessList on every tick; the click handler stops the timer while it works, so
    ''' refreshes never overlap a cancel request.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        DispProcessList()
    End Sub
End Class
