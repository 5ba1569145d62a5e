' Starts the scheduler as a single-instance Windows Forms application. A named mutex stops a
' second copy; then the settings are loaded under a database-lock check, the product ID is checked
' with ShowProductID as the input callback, the launch time is written and the temp folder is
' validated. After that the DocuWorks resident STA thread is prepared and the main form runs. Any
' startup check that fails shows a message box and returns.
Option Explicit On

Module ModuleMain

    Public gFormMain As FormMain
    Public gFormConfig As FormConfig

    <STAThread>
    Sub Main()

        Try
            eDocArrangement2Lib.CommonLibClass.SetGregorianCalendar()
            ' WaitOne(0) tests the mutex without waiting, so a second instance exits at once; the
            ' mutex stays held until this Using block ends after the main form closes.
            Using mutex As New Library.Tasks.Mutex("eDocArrangement2Scheduler")
                If Not mutex.WaitOne(0) Then
                    MessageBox.Show("既にeDocArrangement2 Schedulerが起動しています。多重起動はできません。" + vbCrLf + vbCrLf + "画面、又はタスクバーにeDocArrangement2Schedulerが確認できない場合はタスクトレイに表示されている場合があります。")
                    Exit Sub
                End If

                Application.EnableVisualStyles()
                Application.SetCompatibleTextRenderingDefault(False)

                ' Both INI loads run inside CatchDatabaseLockStatus; a False result is treated as
                ' the settings screen holding the lock, so startup stops before anything else
                ' runs.
                If Not eDocArrangement2Lib.AppCommonClass.CatchDatabaseLockStatus(Sub()
                                                                                       eDocArrangement2Lib.AppCommonClass.SetIniFile(False, True)
                                                                                       eDocArrangement2Lib.AppCommonClass.SetScheduleIniFile(False)
                                                                                   End Sub) Then
                    ErrorMessage("eDocArrangement2の設定画面が開かれている可能性があります。設定画面を閉じてください。")
                    Exit Sub
                End If

                If Not eDocArrangement2Lib.AppCommonClass.CheckProductIDWithInputForm(New eDocArrangement2Lib.AppCommonClass.ShowFormProductID(AddressOf ShowProductID), eDocArrangement2Lib.ModuleMain.gConfigCommon) Then
                    Exit Sub
                End If

                If Not eDocArrangement2Lib.AppCommonClass.WriteLaunchDateTimeForScheduler() Then
                    ErrorMessage("eDocArrangement2の設定画面が開かれている可能性があります。設定画面を閉じてください。")
                    Exit Sub
                End If

                ' The returned path is not kept; the next check reads
                ' InvalidTemporaryFolderHasBeenSpecified after this call.
                eDocArrangement2Lib.AppCommonClass.GetTempFolder("", False)

                If eDocArrangement2Lib.AppCommonClass.InvalidTemporaryFolderHasBeenSpecified Then
                    Dim tempPath As String = eDocArrangement2Lib.AppCommonClass.GetSpecifiedTempFolder()
                    ErrorMessage("指定されている一時フォルダー """ & tempPath & """ が無効な為、eDocArrangement2 Scheduler の起動に失敗しました。" & vbCrLf & vbCrLf & "使用可能な一時フォルダーは、ローカルドライブを絶対パスで指定したフォルダーです。" & vbCrLf & vbCrLf & "設定画面の共通設定で指定した一時フォルダーを確認してください。")
                    Exit Sub
                End If

#Disable Warning BC42353
                ' A failed version check is reported but does not stop startup.
                Try
                    BelvoRo.DocuWorks.CheckVersionExceptionOnlyUnexpectedErrors()
                Catch ex As Exception
                    ErrorMessage(ex)
                End Try
#Enable Warning BC42353

                ' Each DocuWorks setup step has its own Try, so one failure is shown and the next
                ' step and the main form still run.
                Try
                    Try
                        BelvoRo.DocuWorks.WorkFolder = eDocArrangement2Lib.AppCommonClass.CreateTempFolder(eDocArrangement2Lib.AppCommonClass.TempFolderName.DocuWorksWorkFolder)
                    Catch ex As Exception
                        ErrorMessage(ex)
                    End Try

                    Try
                        BelvoRo.DocuWorks.InitializeResidentStaThread()
                    Catch ex As Exception
                        ErrorMessage(ex)
                    End Try

                    Try
                        BelvoRo.DocuWorks.CountermeasuresForAnnotationDeletionError()
                    Catch ex As Exception
                        ErrorMessage(ex)
                    End Try

                    gFormMain = New FormMain()
                    Application.Run(gFormMain)
                Finally
                    Try
                        BelvoRo.DocuWorks.FinalizeResidentStaThread()
                    Catch ex As Exception
                        ErrorMessage(ex)
                    End Try

                End Try
            End Using

        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the dialog modally and returns whatever ProductID holds once it closes.
    ''' </summary>
    Private Function ShowProductID() As String

        Dim formProductID As New FormProductID()
        formProductID.ShowDialog()

        Return formProductID.ProductID

    End Function

    ''' <summary>
    ''' Scans the direct children of the "Home" thread of the schedule config. It returns the key of
    ''' the first child thread whose Tag is "ScheduleType" and whose Text equals vName, or "" when
    ''' none matches.
    ''' </summary>
    Public Function GetScheduleKey(ByVal vName As String) As String
        With eDocArrangement2Lib.ModuleMain.gConfigSchedule.Thread("Home")
            For Each key As String In .Keys
                If .DataType(key) = eDocArrangement2Lib.TreeDBClass.eDataType.Thread Then
                    With .Thread(key)
                        If .DataValue("Tag") = "ScheduleType" AndAlso vName = .DataValue("Text") Then
                            Return key
                        End If
                    End With
                End If
            Next
        End With

        Return ""
    End Function

#Region "エラーメッセージ出力"
    ''' <summary>
    ''' Shows the message and stack trace for unexpected exceptions; the string overload shows only
    ''' the given text.
    ''' </summary>
    Public Sub ErrorMessage(ByVal ex As Exception)
        MsgBox(ex.Message & Environment.NewLine & Environment.NewLine & ex.StackTrace.ToString, MsgBoxStyle.Exclamation)
    End Sub

    Public Sub ErrorMessage(ByVal vMsg As String)
        'メッセージ作成
        Dim msg As String
        msg = vMsg

        'エラーメッセージを表示する
        MsgBox(msg, MsgBoxStyle.Exclamation)
    End Sub
#End Region

End Module
