' Starts the desktop application: it sets the calendar, allows one running instance through a
' named mutex, checks folder access, and loads settings and the product ID. It then prepares
' DocuWorks and runs the main form. Each DocuWorks step has its own handler, so a failure is shown
' and startup goes on. The resident STA thread is finalized after the message loop ends, and the
' shared config is closed after that.
Imports eDocArrangement2Lib
Imports BelvoRo
Imports WW = eDocArrangement2Lib.AppDefine.WordWheel
Imports ST = eDocArrangement2Lib.AppCommonClass.SortType
Imports MF = eDocArrangement2Lib.AppCommonClass.MatchField

Module ModuleMain

    ''' <summary>
    ''' Set only just before Application.Run, so it stays Nothing during the startup checks.
    ''' </summary>
    Public gFormMain As FormMain
    Public gFormConfig As FormConfig

    <STAThread>
    Sub main()
        Try
            CommonLibClass.SetGregorianCalendar()

            Using aMutex As New Library.Tasks.Mutex("eDocArrangement2")
                ' WaitOne(0) does not wait, so a second launch ends at once.
                If Not aMutex.WaitOne(0) Then
                    MessageBox.Show("多重起動はできません。")
                    Exit Sub
                End If

                ' Both calls come before any form is created, because
                ' SetCompatibleTextRenderingDefault throws once a window exists.
                Application.EnableVisualStyles()
                Application.SetCompatibleTextRenderingDefault(False)

                If Not AppCommonClass.CheckReadWriteAllUsers Then
                    ErrorMessage("ProgramFilesのeDocArrangement2のフォルダーにファイルを読み書きできない状態です。" + vbCrLf + vbCrLf + "eDocArrangement2を終了します。")
                    Exit Sub
                End If

                Call AppCommonClass.SetIniFile(False, True)
                Call AppCommonClass.SetScheduleIniFile(False)

                ' ShowProductID is passed as the input callback; a False result ends startup
                ' before the launch time is written.
                If Not AppCommonClass.CheckProductIDWithInputForm(AddressOf ShowProductID, eDocArrangement2Lib.ModuleMain.gConfigCommon) Then Exit Sub

                Call AppCommonClass.WriteLaunchDateTime()

                ' A failed version check is only reported and does not stop startup.
                Try
                    Call DocuWorks.CheckVersionExceptionOnlyUnexpectedErrors()
                Catch ex As System.Exception
                    ErrorMessage(ex)
                End Try

                Try
                    Try
                        DocuWorks.WorkFolder = AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.DocuWorksWorkFolder)
                    Catch ex As System.Exception
                        ErrorMessage(ex)
                    End Try

                    Try
                        DocuWorks.InitializeResidentStaThread()
                    Catch ex As System.Exception
                        ErrorMessage(ex)
                    End Try
                    Try
                        DocuWorks.CountermeasuresForAnnotationDeletionError()
                    Catch ex As System.Exception
                        ErrorMessage(ex)
                    End Try

                    gFormMain = New FormMain()
                    Application.Run(gFormMain)
                Finally
                    Try
                        DocuWorks.FinalizeResidentStaThread()
                    Catch ex As System.Exception
                        ErrorMessage(ex)
                    End Try
                End Try

                eDocArrangement2Lib.ModuleMain.gConfigCommon.CloseTemporarily()

            End Using
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Function ShowProductID() As String
        Dim aFormProductID As New FormProductID()
        aFormProductID.ShowDialog()
        ' Read after the dialog closes, whichever way it was closed.
        Return aFormProductID.ProductID
    End Function

    Public Sub ErrorMessage(ByVal ex As System.Exception)
        MsgBox(ex.Message + Environment.NewLine + Environment.NewLine + ex.StackTrace.ToString, MsgBoxStyle.Exclamation)
    End Sub

    Public Sub ErrorMessage(aMessage As String)
        MsgBox(aMessage, MsgBoxStyle.Exclamation)
    End Sub
End Module
