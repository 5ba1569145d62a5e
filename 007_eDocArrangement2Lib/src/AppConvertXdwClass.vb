' Converts image files (TIFF, JPEG, BMP and PDF) into DocuWorks documents, merges them into one
' .xdw and moves that file to a configured folder. Exec reads its settings from mCurrent and loads
' paper sizes into mPaperSizeInfo. It then calls LoopGroupFiles or LoopFileName, which run
' ConvertXdw on each input inside a temporary work folder and merge the results. ConvertXdw picks
' paper size and zoom through SetPaperSize and SetCreateImageOption, and first splits multi-page
' TIFFs or rasterizes PDFs when needed. The PDF flags that Exec sets are read later by
' ConvertPdfToImage, and every step draws a progress bar whose number comes from the top of
' mMsg.ProgressBarStack.
Imports System.Threading
Imports BelvoRo

Public Class AppConvertXdwClass
  Inherits AppBaseFunctionClass

  ''' <summary>
  ''' Copied into mProcType, which opens every error title this class builds, for example
  ''' "DocuWork文書変換 (name) 移動処理でエラー".
  ''' </summary>
  Private Const PROC_TYPE As String = "DocuWork文書変換"

  ''' <summary>
  ''' Each loop method appends every source path here as it converts it; Exec reads only the first
  ''' entry and the count to build its completion message.
  ''' </summary>
  Private inputFileList As New List(Of String)
  ''' <summary>
  ''' Filled by LoadPaperSetting before any conversion and read by SetPaperSize; each size node is
  ''' expected to hold keys "1" and "2", which are multiplied by 100 when read.
  ''' </summary>
  Private mPaperSizeInfo As New Data.DataClass()
  ''' <summary>
  ''' Set only in Exec; when True, ConvertXdw rasterizes PDF inputs through ConvertPdfToImage before
  ''' converting them, and the DPI and three anti-aliasing fields below are passed to the PDF
  ''' component.
  ''' </summary>
  Private mConvertXdwBeforePdfToImage As Boolean = False
  Private mConvertXdwBeforePdfToImageDpi As Single = 0
  Private mConvertXdwBeforePdfToImageAntiAliasingText As Boolean = True
  Private mConvertXdwBeforePdfToImageAntiAliasingImage As Boolean = True
  Private mConvertXdwBeforePdfToImageAntiAliasingPath As Boolean = True

  Public Sub New(vAppExec As AppExecClass, vBatchKey As String, vCurrent As TreeDBClass, vData As AppDataManagerClass, vFileList As AppFileListClass, vMsg As MessageControlClass, vProcLevel As Integer, vParent As Object)
    MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
    ' mProcType must be set here because the error handlers in Exec and the conversion methods put
    ' it at the start of their titles.
    mProcType = PROC_TYPE
  End Sub

  Public Overrides Sub Exec()
    Dim aTempFolder As String = ""
    Dim aMoveToFolder As String = ""
    Dim copyFromFile As String = ""
    ' Names the current stage for the error title in the generic catch; it becomes 移動前処理 and then
    ' 移動処理 as Exec advances.
    Dim procName1 As String = "XDW変換前処理"
    Try
      ' Stored names are removed at the start so that after a run the user data holds only the
      ' file written by that run.
      If mCurrent.Exists("chkConvertXdwSetFileNameToUserData") AndAlso mCurrent.Thread("chkConvertXdwSetFileNameToUserData").DataValue("Checked") = "True" Then
        'ユーザーデータをクリア
        mUserData.RemoveData(ProcName)
      End If

      ' Reset on every run because the field lives on the instance and would otherwise carry over
      ' from an earlier Exec.
      mConvertXdwBeforePdfToImage = False
      If mCurrent.Exists("chkConvertXdwBeforePdfToImage") AndAlso mCurrent.Thread("chkConvertXdwBeforePdfToImage").DataValue("Checked") = "True" Then
        mConvertXdwBeforePdfToImage = True

        ' 300 is kept when the DPI text node is missing. When the node is present, "5" or "abc"
        ' throws, and "10" or "600" is accepted as the boundary values.
        mConvertXdwBeforePdfToImageDpi = 300.0F

        If mCurrent.Exists("txtConvertXdwBeforePdfToImageDpi") AndAlso mCurrent.Thread("txtConvertXdwBeforePdfToImageDpi").Exists("Text") Then
          Dim s As String = mCurrent.Thread("txtConvertXdwBeforePdfToImageDpi").DataValue("Text")
          Dim value As Single = 0
          If Single.TryParse(s, value) AndAlso 10 <= value AndAlso value <= 600 Then
            mConvertXdwBeforePdfToImageDpi = value
          Else
            Throw New Exception("PDFをイメージ変換してからDocuWorks変換を行う際の、イメージ解像度は 10～600 の範囲で指定してください。")
          End If
        End If

        ' 新規フラグ追加したので、デフォルトとして既存機能がそのままの値とします
        mConvertXdwBeforePdfToImageAntiAliasingText = True
        mConvertXdwBeforePdfToImageAntiAliasingImage = True
        mConvertXdwBeforePdfToImageAntiAliasingPath = True

        ' Each anti-aliasing flag stays True unless its node exists and Boolean.TryParse succeeds;
        ' "false" in any case sets False, while "0" or "" fails to parse and leaves True.
        If (mCurrent.Exists("chkConvertXdwBeforePdfToImageAntiAliasingText") AndAlso mCurrent.Thread("chkConvertXdwBeforePdfToImageAntiAliasingText").Exists("Checked")) Then
          Dim s As String = mCurrent.Thread("chkConvertXdwBeforePdfToImageAntiAliasingText").DataValue("Checked")
          Dim value As Boolean = True

          If Boolean.TryParse(s, value) Then
            mConvertXdwBeforePdfToImageAntiAliasingText = value
          End If
        End If

        If (mCurrent.Exists("chkConvertXdwBeforePdfToImageAntiAliasingImage") AndAlso mCurrent.Thread("chkConvertXdwBeforePdfToImageAntiAliasingImage").Exists("Checked")) Then
          Dim s As String = mCurrent.Thread("chkConvertXdwBeforePdfToImageAntiAliasingImage").DataValue("Checked")
          Dim value As Boolean = True

          If Boolean.TryParse(s, value) Then
            mConvertXdwBeforePdfToImageAntiAliasingImage = value
          End If
        End If

        If (mCurrent.Exists("chkConvertXdwBeforePdfToImageAntiAliasingPath") AndAlso mCurrent.Thread("chkConvertXdwBeforePdfToImageAntiAliasingPath").Exists("Checked")) Then
          Dim s As String = mCurrent.Thread("chkConvertXdwBeforePdfToImageAntiAliasingPath").DataValue("Checked")
          Dim value As Boolean = True

          If Boolean.TryParse(s, value) Then
            mConvertXdwBeforePdfToImageAntiAliasingPath = value
          End If
        End If
      End If

      ' Created before anything else that can fail after it, so the Finally block at the end of
      ' Exec removes it on both success and error.
      aTempFolder = AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.convert_xdw_group)
      ' Must run before any ConvertXdw call, because SetPaperSize reads mPaperSizeInfo; for size
      ' patterns that need no table it only clears it.
      LoadPaperSetting(mPaperSizeInfo)

      ' Macros are expanded first and unusable path characters removed afterwards, so that
      ' expanded values are also cleaned.
      aMoveToFolder = ParseMacro(mCurrent.Thread("txtConvertXdwToFolder").DataValue("Text"))
      aMoveToFolder = FileSystemClass.DeleteCanNotUseFilePath(aMoveToFolder)

      ' Every per-file .xdw and the merged result are written under aWork.Path; the Using scope
      ' disposes the work folder before Finally deletes aTempFolder.
      Using aWork As New DocuWorksIO.SafeWorkFolder(aTempFolder, "")
        'ファイル一つ単位に変換

        Select Case mCurrent.Thread("cboConvertXdwTargetFile").DataValue("SelectedValue")
          ' GroupFiles takes its inputs from the current loop's grouped file list, and FileName
          ' takes them from the pipe-separated text box.
          Case "GroupFiles"
            'グループ化されたファイルを全て結合
            copyFromFile = LoopGroupFiles(aWork.Path)

          Case "FileName"
            'ファイル指定方法が操作パネルの場合は、（操作パネルでの処理）前処理でＤＯＣ変換でコピーするファイルを決定している
            copyFromFile = LoopFileName(aWork.Path)
        End Select

        procName1 = "移動前処理"
        ' By default the final name is the merged file's name, which is the first input's base
        ' name plus ".xdw".
        Dim aNewFileName As String = System.IO.Path.GetFileName(copyFromFile)
        ' The same rename text is also used inside ConvertXdw, but only for that method's
        ' intermediate file; the name applied here is the one that reaches the destination folder.
        If mCurrent.Thread("chkConvertXdwRename").DataValue("Checked") = "True" Then
          aNewFileName = ParseMacro(mCurrent.Thread("txtConvertXdwRename").DataValue("Text"))
          aNewFileName = FileSystemClass.DeleteCanNotUseFileName(aNewFileName)
        End If

        ' Any value other than "overwrite", compared case-insensitively, is passed to
        ' FileSystem2.MoveFile as SeqNo.
        Dim aOverlap As String = "SeqNo"
        If mCurrent.Thread("cboConvertXdwOverlap").DataValue("SelectedValue").ToLower = "overwrite" Then
          aOverlap = "Overwrite"
        End If

        Dim aDestFileName As String = System.IO.Path.Combine(aMoveToFolder, aNewFileName)

        procName1 = "移動処理"
        ' The name actually used is read back from the move result, and that name is what gets
        ' recorded and reported.
        aDestFileName = FileSystem2.MoveFile(copyFromFile, aDestFileName, aOverlap, "File", "CopyDelete").DestinationFileName
        ' Records the output path and a success result under ProcName in mData; the failure paths
        ' record False under the same name instead.
        mData.AddObjectByName(ProcName, aDestFileName, AppDataManagerClass.enumObjectTypeByName.ConvertXdwFile)
        mData.AddObjectByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Dim s1 As String = ""
        ' With three inputs "a.tif", "b.tif" and "c.tif", the message source becomes "a.tif
        ' 他2個のファイル".
        If inputFileList.Count = 1 Then
          s1 = inputFileList(0)
        Else
          s1 = inputFileList(0) & String.Format(" 他{0}個のファイル", inputFileList.Count - 1)
        End If
        mMsg.MessageOut(FormatMessage(String.Format("変換元=""{0}"" 変換先=""{1}""", s1, aDestFileName)), "正常", "")

        'ユーザーデータに保存（ユーザーデータには最後に出力されたファイル名が入っている')
        If mCurrent.Exists("chkConvertXdwSetFileNameToUserData") AndAlso mCurrent.Thread("chkConvertXdwSetFileNameToUserData").DataValue("Checked") = "True" Then
          ' The final path is stored as data with an empty second argument in a user-data thread
          ' named after ProcName, which was cleared at the start.
          Dim aThread As Data.DataClass = mUserData.CreateThread(ProcName)
          aThread.AddData(aDestFileName, "")
        End If
      End Using

    Catch ex As AppException
      ' AppExceptions from the conversion methods already carry a title and, where set, a failure
      ' result, so they are passed on without wrapping.
      Throw ex

    Catch ex As Exception
      ' Any other failure records False and is wrapped with a title that names the stage held in
      ' procName1 at the time of the error.
      mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
      Throw New AppException(ex.Message) With {.TitleMessage = String.Format("{0} ({1}) {2}でエラー", mProcType, ProcName, procName1)}

    Finally
      ' Runs on success and failure alike; the existence check avoids calling delete when
      ' CreateTempFolder failed before assigning a path.
      If Not String.IsNullOrWhiteSpace(aTempFolder) AndAlso IO.Directory.Exists(aTempFolder) Then FileSystemClass.DeleteFolder(aTempFolder, 5)
    End Try
  End Sub

  ''' <summary>
  ''' Converts every record of the current loop's file list and merges the results into one .xdw in
  ''' aTempFolder, returning that merged path.
  ''' </summary>
  Private Function LoopGroupFiles(aTempFolder As String) As String
    '変換元ファイルのあるフォルダが存在する事が前提の処理

    Try
      ' Bars are named "プログレスバー" plus a number. An empty stack gives bar 1, and if the caller
      ' shows bar 2 this method pushes 3, so a nested run draws its own bar and Finally restores
      ' the caller's.
      If mMsg.ProgressBarStack.Count = 0 Then
        mMsg.ProgressBarStack.Push(1)
      Else
        'プログレスバーの数を増やす
        With mMsg.ProgressBarStack
          .Push(CInt(.Peek) + 1)
        End With
      End If

      ' The bar maximum is the record count of the group at the tree level taken from mCurrent's
      ' grandparent key.
      Dim aMaxCount As Integer = GetFileListGroupRecordCount(GetTreeLevel(mCurrent.Parent.Parent.GetPathOfKey))
      With mMsg.ProgressBarStack
        '1個のプログレスバーを初期化
        mMsg.Clear("プログレスバー" & .Peek)
        mMsg.SetMax("プログレスバー" & .Peek, aMaxCount)
      End With

      Dim aDestFilenName As String = ""
      Dim aFromFilePath As New List(Of String)
      Dim aSeq As Integer = 1
      ' Called once per record, in the order the list is read; a conversion failure inside the
      ' callback ends the whole loop.
      ReadCurrentLoopFileList(Sub(args As BaseDatabase.EventArgsRead)
                                Dim aFileName As String = args.Field.GetString("Path") & "\" & args.Field.GetString("FileName")
                                inputFileList.Add(aFileName)
                                ' Only the first record decides the merged file's name, so inputs
                                ' "scan.tif" and "memo.pdf" give "scan.xdw".
                                If aDestFilenName = "" Then
                                  aDestFilenName = IO.Path.GetFileNameWithoutExtension(aFileName) & ".xdw"
                                End If
                                Dim aNewFileName As String = System.IO.Path.Combine(aTempFolder, $"{System.IO.Path.GetFileNameWithoutExtension(args.Field.GetString("FileName"))}_{args.LineCounter}.xdw")
                                aFromFilePath.Add(aNewFileName)
                                ' ConvertXdw clears and reuses the same bar number for pages or
                                ' PDF progress, so the file-level bar must be rebuilt afterwards.
                                ConvertXdw(aFileName, aNewFileName)

                                With mMsg.ProgressBarStack
                                  ' Restores the maximum and sets the value to the files done
                                  ' before this one; for the third file the value is 2, and
                                  ' CountUp then shows 3.
                                  mMsg.SetMax("プログレスバー" & .Peek, aMaxCount)
                                  mMsg.SetValue("プログレスバー" & .Peek, aSeq - 1)
                                End With
                                With mMsg.ProgressBarStack
                                  mMsg.CountUp("プログレスバー" & .Peek, 1)
                                End With
                                aSeq += 1
                              End Sub)

      ' The converted files are merged in the order they were produced, so page order follows
      ' record order.
      DocuWorks.MergeDocumentFiles(aFromFilePath.ToArray, IO.Path.Combine(aTempFolder, aDestFilenName))
      Return IO.Path.Combine(aTempFolder, aDestFilenName)

    Catch ex As DocuWorksException
      ' Only DocuWorks errors are caught here; they are turned into an AppException carrying the
      ' API message, and other exceptions reach Exec unchanged.
      mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
      Throw New AppException(ex.ErrorMessageSituation) With {.TitleMessage = String.Format("{0} ({1}) {2}でエラー", mProcType, ProcName, "LoopGroupFiles"), .DwApi = ex.ErrorMessage, .DetailMessage = ex.ErrorMessageSituation}

    Finally
      ' Always pops the number pushed above, so the caller's bar is again on top even after an
      ' error.
      If mMsg.ProgressBarStack.Count > 0 Then
        mMsg.ProgressBarStack.Pop()
      End If
    End Try
  End Function

  ''' <summary>
  ''' Works like LoopGroupFiles but takes its inputs from the target-file text; the first input
  ''' names the merged result and seq keeps the temporary names distinct.
  ''' </summary>
  Private Function LoopFileName(aTempFolder As String) As String
    '変換元ファイルのあるフォルダが存在する事が前提の処理

    Try
      If mMsg.ProgressBarStack.Count = 0 Then
        mMsg.ProgressBarStack.Push(1)
      Else
        'プログレスバーの数を増やす
        With mMsg.ProgressBarStack
          .Push(CInt(.Peek) + 1)
        End With
      End If

      ' "a.tif|b.pdf" gives two inputs; an empty text still gives one empty entry, and ConvertXdw
      ' rejects it because it has no accepted extension.
      Dim aInputFiles As String() = ParseMacro(mCurrent.Thread("txtConvertXdwTargetFile").DataValue("Text")).Split("|"c)
      Dim aMaxCount As Integer = aInputFiles.Length
      With mMsg.ProgressBarStack
        '1個のプログレスバーを初期化
        mMsg.Clear("プログレスバー" & .Peek)
        mMsg.SetMax("プログレスバー" & .Peek, aMaxCount)
      End With

      Dim aOutFileName As String = ""
      Dim aConvertFileList As New List(Of String)
      Dim seq As Integer = 1

      For Each aInputFileName In aInputFiles
        inputFileList.Add(aInputFileName)
        Dim aFilenNameWithoutExtension As String = IO.Path.GetFileNameWithoutExtension(aInputFileName)
        If aOutFileName = "" Then
          aOutFileName = aFilenNameWithoutExtension + ".xdw"
        End If
        ' With inputs "x.tif" and "y/x.tif", seq gives "x_1.xdw" and "x_2.xdw", so the second does
        ' not overwrite the first.
        Dim aConvertedFileName As String = System.IO.Path.Combine(aTempFolder, String.Format("{0}_{1}.xdw", aFilenNameWithoutExtension, seq))
        aConvertFileList.Add(aConvertedFileName)
        ConvertXdw(aInputFileName, aConvertedFileName)

        With mMsg.ProgressBarStack
          ' Rebuilds the file-level bar after ConvertXdw has reused it, in the same way as
          ' LoopGroupFiles.
          mMsg.SetMax("プログレスバー" & .Peek, aMaxCount)
          mMsg.SetValue("プログレスバー" & .Peek, seq - 1)
        End With
        With mMsg.ProgressBarStack
          mMsg.CountUp("プログレスバー" & .Peek, 1)
        End With

        seq += 1
      Next

      ' Merges even when there is only one input, so the result is always a new file in
      ' aTempFolder with the first input's base name.
      DocuWorks.MergeDocumentFiles(aConvertFileList.ToArray, IO.Path.Combine(aTempFolder, aOutFileName))

      Return IO.Path.Combine(aTempFolder, aOutFileName)

    Catch ex As DocuWorksException
      mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
      Throw New AppException(ex.ErrorMessageSituation) With {.TitleMessage = String.Format("{0} ({1}) {2}でエラー", mProcType, ProcName, "LoopFileName"), .DwApi = ex.ErrorMessage, .DetailMessage = ex.ErrorMessageSituation}

    Finally
      If mMsg.ProgressBarStack.Count > 0 Then
        mMsg.ProgressBarStack.Pop()
      End If
    End Try
  End Function

  'PDFをイメージ変換処理.
  'Parameters:pdfFileName=PDFファイル名(フルパス)
  '           temporaryFolder=一時フォルダ名(フルパス)
  'Return:       変換されたイメージファイルのフルパスの配列.
  '変換エラー時は例外.
  Private Function ConvertPdfToImage(pdfFileName As String, temporaryFolder As String) As String()
    ' Stays empty only until the key check at the end; a missing key throws instead of returning
    ' an empty array.
    Dim imageFileNames As String() = {}

    'PDF部品取得
    Dim bpdf As Pdf.Object = mAppExec.AppMacro.DataManager.GetPdf
    Dim rtnData As New Data.DataClass
    Dim resultCodeString As String '結果コード.
    Dim resultCode As Integer 'PDF変換部品から返された結果コード(0:成功;>0:エラー;<0:例外エラー)
    Dim message As String 'PDF変換部品から返されたメッセージ.
    Dim ex As String 'PDF変換部品から返された例外内容.

    '進捗表示処理開始
    Dim reqFinishProgressDisplay As Boolean '進捗表示処理終了要求.

    ' The current top bar is cleared so that page progress can replace the file-level display
    ' while rasterizing.
    With mMsg.ProgressBarStack
      mMsg.Clear("プログレスバー" & .Peek)
    End With

    ' Progress is written as zero before the poller starts, so the first poll reads zero and not a
    ' count left over from an earlier conversion.
    bpdf.WriteProgress(0, 0)
    reqFinishProgressDisplay = False
    ' The task is started without waiting and polls every 100 ms. It stops when
    ' reqFinishProgressDisplay is set after ConvertToImage returns, or, on user cancel, asks the
    ' component to cancel and fills the bar. Any exception inside it is swallowed.
    Task.Run(
        Sub()
          Try
            Dim lastFinished As Integer = 0 '最後に検出された現在のページ数.
            Dim lastMax As Integer = 0 '最後に検出された総ページ数.
            Do
              'ユーザのキャンセル要求の有無
              If reqFinishProgressDisplay Then
                Exit Do
              ElseIf mAppExec.Cancel Then
                'キャンセル要求された -> PDF部品にキャンセル要求を送信
                bpdf.Cancel()

                ' On cancel the bar is set to the last known maximum before leaving the loop; the
                ' conversion call then returns and its result code is checked.
                With mMsg.ProgressBarStack
                  mMsg.SetValue("プログレスバー" & .Peek, lastMax)
                End With

                Exit Do
              End If

              Dim finished As Integer = 0
              Dim max As Integer = 0
              ' Reads the pages finished so far and the total page count from the PDF component.
              bpdf.GetProgress(finished, max)

              '変化ない場合スキップ
              If lastFinished = finished AndAlso lastMax = max Then
                'すでに最新情報
              Else
                '最大値の変化.
                If lastMax = 0 AndAlso 0 < max Then
                  ' The maximum is set only once, when it first turns positive, so a total that
                  ' changes later is not passed to the bar.
                  With mMsg.ProgressBarStack
                    mMsg.SetMax("プログレスバー" & .Peek, max)
                  End With
                  lastMax = max
                End If

                '最大値が確定していなければ何もできない.
                If 0 < lastMax Then
                  'カウント値の変化.
                  lastFinished = finished
                  ' Polls that return (0,0), then (0,5), then (2,5) first do nothing, then set max
                  ' 5 with value 0, then set value 2.
                  lastMax = max
                  With mMsg.ProgressBarStack
                    mMsg.SetValue("プログレスバー" & .Peek, finished)
                  End With
                End If
              End If
              ' Task.Delay(...).Wait() blocks only this background task between polls, not the
              ' conversion.
              Task.Delay(100).Wait()
            Loop

          Catch ex2 As Exception
          End Try
        End Sub)

    'PDF部品呼び出し
    rtnData = bpdf.ConvertToImage(pdfFileName, temporaryFolder, mConvertXdwBeforePdfToImageDpi, mConvertXdwBeforePdfToImageAntiAliasingText, mConvertXdwBeforePdfToImageAntiAliasingImage, mConvertXdwBeforePdfToImageAntiAliasingPath)
    '進捗表示処理終了要求
    reqFinishProgressDisplay = True

    '変換結果の取得
    resultCodeString = If(rtnData.Exists("resultCode"), rtnData.DataValue("resultCode"), String.Empty)
    ' ConvertToImage returns only after the conversion ends. A missing resultCode gives "", which
    ' fails to parse and throws. 0 means success, a positive code throws its message, and a
    ' negative code throws the message and the exception text on two lines.
    If Integer.TryParse(resultCodeString, resultCode) = False Then
      Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeString))
    Else
      message = If(rtnData.Exists("message"), rtnData.DataValue("message"), String.Empty)
      ex = If(rtnData.Exists("ex"), rtnData.DataValue("ex"), String.Empty)
      'エラーの場合は例外を発生.
      If resultCode > 0 Then
        Throw New Exception(message)
      ElseIf resultCode < 0 Then
        Throw New Exception(String.Format("{0}{1}{2}", message, vbCrLf, ex))
      End If
    End If

    'イメージファイルのリストを取得する
    Dim dataThread As Data.DataClass
    ' Image paths are taken from the convertedImageFileNames thread in its key order, which
    ' becomes the page order when ConvertXdw converts and merges them.
    If rtnData.Exists("convertedImageFileNames") AndAlso rtnData.DataType("convertedImageFileNames") = BelvoRo.Data.DataClass.eDataType.Thread Then
      dataThread = rtnData.Thread("convertedImageFileNames")
      Dim fileNameList As New List(Of String)

      For Each key As String In dataThread.Key
        fileNameList.Add(dataThread.DataValue(key))
      Next
      imageFileNames = fileNameList.ToArray()
    Else
      Throw New Exception("イメージファイルのキーが見つかりません。")
    End If

    Return imageFileNames
  End Function

  Public Sub ConvertXdw(aFilePath As String, aOutputFilePath As String)
    ' tmp holds split images and per-page .xdw files, and tmp2 holds the assembled document; both
    ' are removed in Finally whether the conversion succeeds or fails.
    Dim tmp As String = AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.tiff_split)
    Dim tmp2 As String = AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.merge_xdw)
    Dim aTempFileName As String
    Dim aFinalFileName As String = ""
    Dim procName1 As String = "前処理"
    Try
      ' Runs for every input file, so a DocuWorks version or settings problem fails the first
      ' conversion before any output is written.
      CheckError()
      ' GetExtension includes the dot and is upper-cased, so "photo.Jpeg" gives ".JPEG" and
      ' matches the list below.
      Dim cExtension As String = IO.Path.GetExtension(aFilePath).ToUpper '先頭にドットが入っている
      If Not (cExtension = ".TIF" OrElse cExtension = ".JPG" OrElse cExtension = ".BMP" OrElse cExtension = ".TIFF" OrElse cExtension = ".JPEG" OrElse cExtension = ".PDF") Then
        Throw New Exception("DocuWork文書変換の入力画像ファイルはTIFF,JPEG,BITMAP,イメージPDFのいずれかを指定してください。")
      End If

      ' Names only the intermediate file in tmp2; the caller's aOutputFilePath decides where the
      ' result ends up.
      Dim aNewFileName As String = IO.Path.GetFileNameWithoutExtension(aFilePath) & ".xdw"
      If mCurrent.Thread("chkConvertXdwRename").DataValue("Checked") = "True" Then
        aNewFileName = ParseMacro(mCurrent.Thread("txtConvertXdwRename").DataValue("Text"))
        aNewFileName = FileSystemClass.DeleteCanNotUseFileName(aNewFileName)
      End If

      aTempFileName = FileSystemClass.CreateFileName(IO.Path.Combine(tmp2, aNewFileName))

      '変換オプション設定
      Dim createOpteion As New DocuWorksAPI.XDW_CREATE_OPTION_EX2
      Dim sizePattern As String = mCurrent.Thread("cboConvertXdwSizePattern").DataValue("SelectedValue")
      Dim sizeStandard As String = mCurrent.Thread("cboConvertXdwSizeSelect").DataValue("SelectedValue")
      ' True only for a PDF input when rasterizing is enabled; a PDF without that option goes
      ' through the non-raster path, which allows only the FIT patterns.
      Dim pdfConvertImage As Boolean = (cExtension = ".PDF") AndAlso mConvertXdwBeforePdfToImage
      With createOpteion
        ' The compression setting is assigned from the combo box's SelectedValue through the En
        ' member.
        .Compress.En = mCurrent.Thread("cboConvertXdwCompress").DataValue("SelectedValue")

        If pdfConvertImage Then
          ' PDFをイメージ変換するファイルの場合、ここでは用紙サイズを設定しない
          ' 用紙サイズは分割されたイメージファイル単位で設定する
          Select Case True
            ' In the raster path only the fit mode is chosen here; width, height and zoom are set
            ' per rasterized page inside the split loop.
            Case sizePattern = "FIT", sizePattern = "FITDEF"
              .FitImage.En = sizePattern
            Case sizePattern = "NearSize"
              .FitImage.Value = DocuWorksAPI.XDW_CREATE.AutoSel_Local
            Case sizePattern = "NearSizeFit"
              .FitImage.Value = DocuWorksAPI.XDW_CREATE.UseInternalFit
            Case sizePattern = "DefinitionSize"
              .FitImage.Value = DocuWorksAPI.XDW_CREATE.UseInternalFit
          End Select
        Else
          Select Case True
            ' A PDF that is not rasterized cannot be measured for size-based patterns, so these
            ' three patterns throw for it.
            Case sizePattern = "NearSize" OrElse sizePattern = "NearSizeFit" OrElse sizePattern = "DefinitionSize"
              If cExtension = ".PDF" Then
                Throw New Exception("DocuWork文書変換の入力画像ファイルがイメージPDFの場合は、変換後の用紙サイズの指定を「イメージと同じ大きさにする」又は「イメージが収まる定型サイズにする」にしてください。")
              End If
          End Select

          Select Case True
            Case sizePattern = "FIT", sizePattern = "FITDEF"
              .FitImage.En = sizePattern '用紙に合わせて縮小する設定
            Case sizePattern = "NearSize"
              .FitImage.Value = DocuWorksAPI.XDW_CREATE.AutoSel_Local
              ' For JPEG or BMP this whole-file size is final. For TIFF the same patterns are
              ' split below and each page's size overrides this one.
              SetPaperSize("最も近い定型サイズ", "", aFilePath, cExtension, createOpteion)
            Case sizePattern = "NearSizeFit"
              .FitImage.Value = DocuWorksAPI.XDW_CREATE.UseInternalFit
              SetPaperSize("最も近い定型サイズ", "", aFilePath, cExtension, createOpteion)
            Case sizePattern = "DefinitionSize"
              .FitImage.Value = DocuWorksAPI.XDW_CREATE.UseInternalFit
              SetPaperSize("指定サイズ", sizeStandard, aFilePath, cExtension, createOpteion)
          End Select
        End If
      End With
      ' Assigned only here, so an error raised before this point reports an empty destination in
      ' its detail message.
      aFinalFileName = aOutputFilePath

      '分割が必要かを判断し、必要ならまず分割を行う
      If ((sizePattern = "NearSize" OrElse sizePattern = "NearSizeFit" OrElse sizePattern = "DefinitionSize") _
          AndAlso (cExtension = ".TIF" OrElse cExtension = ".TIFF")) _
            OrElse pdfConvertImage Then
        ' Entered for TIFF with NearSize, NearSizeFit or DefinitionSize, or for a rasterized PDF;
        ' JPEG, BMP, TIFF with FIT patterns, and PDFs without rasterizing are converted directly
        ' in the Else branch.
        Dim outFileList As New List(Of String)
        Dim splitFiles As String()

        If pdfConvertImage Then
          ' PDFの場合はイメージ変換してから分割.
          procName1 = "PDFイメージ変換"
          ' Rasterized pages are written into tmp, next to the per-page .xdw files built from
          ' them.
          splitFiles = ConvertPdfToImage(aFilePath, tmp)
        Else
          procName1 = "Tiffファイル分割"
          ' The TIFF is split into single images in tmp, one per page.
          splitFiles = DocuWorks.SplitImage(aFilePath, tmp)
        End If

        'まず、プログレスバーの初期化
        With mMsg.ProgressBarStack
          ' The bar now counts pages of this file; the caller's loop restores the file-level
          ' values after this method returns.
          mMsg.Clear("プログレスバー" & .Peek)
          mMsg.SetMax("プログレスバー" & .Peek, splitFiles.Length)
        End With

        '分割し、分割ファイル単位に変換
        For Each aFileNameToBeConvert In splitFiles
          ' Cancel is checked before each page; the plain exception thrown here is caught by the
          ' generic handler below and wrapped with this stage name.
          If mAppExec.Cancel Then
            procName1 = "分割Tiffファイル変換処理"
            Throw New Exception("キャンセルされました。")
          End If

          Select Case True
            ' createOpteion is shared across pages and SetPaperSize overwrites its width, height
            ' and zoom each time, so each page gets its own size. For a rasterized PDF, cExtension
            ' stays ".PDF", so the 200 DPI override in SetPaperSize does not apply.
            Case sizePattern = "NearSize", sizePattern = "NearSizeFit"
              SetPaperSize("最も近い定型サイズ", "", aFileNameToBeConvert, cExtension, createOpteion)
            Case sizePattern = "DefinitionSize"
              SetPaperSize("指定サイズ", sizeStandard, aFileNameToBeConvert, cExtension, createOpteion)
          End Select
          ' The per-page .xdw is named after the split image, so it sits in tmp beside that image
          ' until both are deleted.
          Dim outFilePath As String = System.IO.Path.Combine(tmp, System.IO.Path.GetFileNameWithoutExtension(aFileNameToBeConvert) & ".xdw")

          procName1 = "分割Tiffファイル変換処理"
          DocuWorks.CreateDocumentFromImageFile(aFileNameToBeConvert, outFilePath, createOpteion)
          outFileList.Add(outFilePath)

          '分割後のTiffファイル削除
          procName1 = "分割Tiffファイル削除"
          ' Each page image is removed as soon as its .xdw exists, which keeps at most one image
          ' per page alive in tmp.
          FileSystemClass.DeleteFile(aFileNameToBeConvert, 5)
          With mMsg.ProgressBarStack
            mMsg.CountUp("プログレスバー" & .Peek, 1)
          End With
        Next

        '分割して変換されたファイルが２つ以上の場合、結合します。
        procName1 = "マージ処理"
        ' Several pages are merged into the intermediate file, and a single page is copied there
        ' instead because no merge is needed.
        If 1 < outFileList.Count Then
          DocuWorks.MergeDocumentFiles(outFileList.ToArray, aTempFileName)
        Else
          FileSystemClass.CopyFile(outFileList(0), aTempFileName, 5)
        End If

        ' The per-page .xdw files are removed only after the merge or copy has read them.
        For Each aFile In outFileList
          procName1 = "マージ後ファイル削除"
          FileSystemClass.DeleteFile(aFile, 5)
        Next

      Else
        procName1 = "変換処理"
        DocuWorks.CreateDocumentFromImageFile(aFilePath, aTempFileName, createOpteion)
      End If

      procName1 = "自動正立処理"
      ' Auto rotation works on the intermediate file, before it is moved to the caller's path.
      If mCurrent.Thread("chkConvertXdwAutoRotation").DataValue("Checked") = "True" Then RotatePageAuto(aTempFileName)

      procName1 = "移動前処理"
      procName1 = "移動処理"
      ' Overwrite is passed because each caller builds a distinct path for every input in its own
      ' work folder.
      FileSystem2.MoveFile(aTempFileName, aFinalFileName, "Overwrite", "File", "CopyDelete")

    Catch ex As DocuWorksException
      ' A DocuWorks failure records False and carries the API message together with the source and
      ' destination paths.
      mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
      Throw New AppException(ex.ErrorMessageSituation) With {.TitleMessage = String.Format("{0} ({1}) {2}でエラー", mProcType, ProcName, procName1), .DwApi = ex.ErrorMessage, .DetailMessage = $"変換元=""{aFilePath}"" 変換先=""{aFinalFileName}"""}

    Catch ex As AppException
      ' AppExceptions pass through unchanged after recording the failure result.
      mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
      Throw ex

    Catch ex As Exception
      ' Any other error, including the version and settings checks and cancellation, is wrapped
      ' with the stage held in procName1.
      mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
      Throw New AppException(ex.Message) With {.TitleMessage = String.Format("{0} ({1}) {2}でエラー", mProcType, ProcName, procName1), .DetailMessage = $"変換元=""{aFilePath}"" 変換先=""{aFinalFileName}"""}

    Finally
      '一時フォルダだけはクリアしておく
      AppCommonClass.DeleteFileInFolder(tmp, "*.tif;*.xdw")
      ' tmp is emptied of .tif and .xdw files before the folder is deleted; tmp2 is deleted with
      ' whatever it still holds.
      FileSystemClass.DeleteFolder(tmp, 5)
      FileSystemClass.DeleteFolder(tmp2, 5)
    End Try

  End Sub

  Private Sub SetPaperSize(aPaperSizeOption As String, aPaperSize As String, aImagePathFileName As String, aExtension As String, createOpteion As DocuWorksAPI.XDW_CREATE_OPTION_EX2)
    ' 指定サイズ looks up one named size from mPaperSizeInfo, and any other option picks the size whose
    ' zoom is nearest 100%; both end by calling SetCreateImageOption on createOpteion.
    Dim imageInfo As DocuWorks.ImageInfo = DocuWorks.ImageInformation(aImagePathFileName)
    ' JPEG and BMP resolutions are overwritten with 200 for both directions.
    If aExtension = ".JPG" OrElse aExtension = ".JPEG" OrElse aExtension = ".BMP" Then
      imageInfo.HorizontalResolution = 200
      imageInfo.VerticalResolution = 200
    End If
    Dim originalImageWidth As Integer = imageInfo.Width.Value
    Dim originalImageHeight As Integer = imageInfo.Height.Value
    If aPaperSizeOption = "指定サイズ" Then
      'aPaperSize（用紙サイズ定義ファイル）の中から指定のサイズを検索して大きさを設定します
      Dim direction As String = Right(aPaperSize, 1)
      Dim name As String
      If direction = "縦" OrElse direction = "横" Then
        name = aPaperSize.Substring(0, aPaperSize.Length - 1)
      Else
        direction = String.Empty
        name = aPaperSize
      End If
      With mPaperSizeInfo
        Dim sizeDefined As Boolean = False
        Dim aWidth As Integer, aHeight As Integer
        ' The named entry must be a thread holding both "1" and "2"; otherwise sizeDefined stays
        ' False and the exception below names the requested size.
        If .Exists(name) AndAlso .DataType(name) = Data.DataClass.eDataType.Thread Then
          'DataClass(PaperSizeInfo) 
          Dim threadDataClass As Data.DataClass = .Thread(name)
          If threadDataClass.Exists("1") AndAlso threadDataClass.Exists("2") Then
            sizeDefined = True
            ' Values are read as Decimal, multiplied by 100 and rounded to Integer, so "210"
            ' becomes 21000 and "182.5" becomes 18250.
            aWidth = CType(CDec(threadDataClass.DataValue("1")) * 100, Integer)
            aHeight = CType(CDec(threadDataClass.DataValue("2")) * 100, Integer)
            Dim vertical As Boolean = False
            ' 縦 swaps when the height is smaller than the width, and 横 swaps when the width is
            ' smaller. With no direction, the paper takes the image's orientation, so a landscape
            ' image turns 21000x29700 into 29700x21000.
            Select Case direction
              Case "縦"
                If aHeight < aWidth Then vertical = True
              Case "横"
                If aWidth < aHeight Then vertical = True
              Case Else
                If originalImageWidth < originalImageHeight Then
                  If aHeight < aWidth Then
                    vertical = True
                  End If
                Else
                  If aWidth < aHeight Then vertical = True
                End If
            End Select
            If vertical Then
              Standard.Swap(aWidth, aHeight)
            End If
          End If
        End If
        If Not sizeDefined Then Throw New Exception(String.Format("PaperSize.iniに指定のサイズ({0})が存在しません。", aPaperSize))
        SetCreateImageOption(aWidth, aHeight, originalImageWidth, originalImageHeight, createOpteion)
      End With

    Else
      '定型サイズの中から用紙サイズの倍率が一番1に近いサイズを採用
      Dim MinZoomRate As Decimal = 400
      ' Every zoom is capped at 400 in SetCreateImageOption, so |zoom-100| is at most 300. That is
      ' below the starting 400, so the first complete entry is always taken, and ties keep the
      ' earlier key.
      Dim minZoomRateSizeName As String = ""
      Dim minZoomRateWidth As Integer, minZoomRateHeight As Integer
      With mPaperSizeInfo
        For Each sizeName In .Key
          With .Thread(sizeName)
            If .Exists("1") AndAlso .Exists("2") Then
              ' Each size is oriented like the image before it is scored, in the same way as the
              ' no-direction case above.
              Dim aWidth As Integer = CType(CDec(.DataValue("1")) * 100, Integer)
              Dim aHeight As Integer = CType(CDec(.DataValue("2")) * 100, Integer)
              Dim vertical As Boolean = False
              If originalImageWidth < originalImageHeight Then
                If aHeight < aWidth Then
                  vertical = True
                End If
              Else
                If aWidth < aHeight Then vertical = True
              End If
              If vertical Then
                Standard.Swap(aWidth, aHeight)
              End If
              ' Used here to compute the zoom for each candidate; this overwrites createOpteion,
              ' so the call after the loop must reapply the winner.
              SetCreateImageOption(aWidth, aHeight, originalImageWidth, originalImageHeight, createOpteion)

              ' With an image of 10500x14850 and a paper of 21000x29700 the zoom is 200, so the
              ' score is 100; a paper of 10500x14850 scores 0 and would replace it.
              Dim aZoomRate As Decimal = Math.Abs(CDec(createOpteion.ZoomDetail.Any) - 100)
              If aZoomRate < MinZoomRate Then
                minZoomRateSizeName = sizeName
                MinZoomRate = aZoomRate
                minZoomRateWidth = aWidth
                minZoomRateHeight = aHeight
              End If
            End If
          End With
        Next
      End With
      ' Reached when no entry holds both keys, for example an empty table. 21000x29700 is then
      ' used, oriented like the image.
      If minZoomRateSizeName = "" Then
        minZoomRateWidth = 21000
        minZoomRateHeight = 29700
        Dim vertical As Boolean = False
        If originalImageWidth < originalImageHeight Then
          If minZoomRateHeight < minZoomRateWidth Then
            vertical = True
          End If
        Else
          If minZoomRateWidth < minZoomRateHeight Then vertical = True
        End If
        If vertical Then
          Standard.Swap(minZoomRateWidth, minZoomRateHeight)
        End If
      End If
      SetCreateImageOption(minZoomRateWidth, minZoomRateHeight, originalImageWidth, originalImageHeight, createOpteion)
    End If
  End Sub

  Private Sub SetCreateImageOption(aPaperWidth As Integer, aPaperHeight As Integer, originalImageWidth As Integer, originalImageHeight As Integer, createOpteion As DocuWorksAPI.XDW_CREATE_OPTION_EX2)
    ' The smaller of the width and height ratios makes the image fit inside the paper. A 2480x3508
    ' image on 21000x29700 gives about 846.6, which is capped to 400.
    Dim aZoomZoomRate As Double = Math.Min(aPaperWidth / originalImageWidth, aPaperHeight / originalImageHeight) * 100.0
    With createOpteion
      .ZoomDetail.Any = Math.Min(aZoomZoomRate, 400)
      .Width.Value = aPaperWidth
      .Height.Value = aPaperHeight
    End With
  End Sub

  'ファイル読み込み,フォルダ構造をデータ構造に変換する
  Private Sub LoadPaperSetting(aPaperSize As BelvoRo.Data.DataClass)
    ' Parses a tab-indented text file into the given DataClass tree; nesting depth follows the
    ' number of leading tabs.
    Dim aFilePath As String
    Dim mCurrent1 As TreeDBClass = mCurrent
    Dim sizeSelect As String = mCurrent1.Thread("cboConvertXdwSizePattern").DataValue("SelectedValue")
    Select Case True
      Case sizeSelect = "NearSize", sizeSelect = "NearSizeFit", sizeSelect = "DefinitionSize"
        ' NearSize and NearSizeFit may use the user's size file; DefinitionSize always reads
        ' PaperSize.ini next to the executing assembly.
        If sizeSelect <> "DefinitionSize" AndAlso mCurrent1.Thread("chkConvertXdwSizeFile").DataValue("Checked") = "True" Then
          aFilePath = mCurrent1.Thread("txtConvertXdwSizeFile").DataValue("Text")
        Else
          aFilePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "PaperSize.ini")
        End If
      ' Other patterns need no size table, so it is cleared and no file is read.
      Case Else
        aPaperSize.Clear()
        Exit Sub
    End Select
    ' A missing file stops Exec before any conversion starts.
    If Not System.IO.File.Exists(aFilePath) Then
      Throw New Exception(aFilePath & "が見つかりません。")
    End If

    Try
      ' Replaces the escape tokens in each name and value. [!CrLf] is replaced before [!Cr], so
      ' "[!CrLf]" becomes CRLF and not CR followed by "Lf]".
      Dim convList As New Functional.FP(Of String, String)(Function(vText As String) Replace(Replace(Replace(Replace(vText, "[!Tab]", vbTab), "[!CrLf]", vbCrLf), "[!Cr]", vbCr), "[!Lf]", vbLf))
      ' The encoding is detected from the file's content, and the system default is used when
      ' detection returns Nothing.
      Dim encd As System.Text.Encoding = BelvoRo.Text.Ude.DetectEncoding(aFilePath)
      If encd Is Nothing Then encd = System.Text.Encoding.Default
      Using aObj As New FileStreamClass
        aObj.Encoding = encd
        aObj.Read(aFilePath)
        'ツリー構造をクラスで表現
        Dim currentDC As Data.DataClass = aPaperSize
        ' A stack of parent nodes, so its length equals the depth of the line being read.
        Dim aDataList As New List(Of Data.DataClass)
        For Each s As String In aObj.Data
          ' Pops parents until the line has at least as many leading tabs as the stack length.
          ' After "A4" and "\t1\t210", a line "B5" with no tab pops back to the root.
          Do Until aDataList.Count <= 0
            If System.Text.RegularExpressions.Regex.IsMatch(s, String.Format("^\t{{{0}}}", aDataList.Count)) Then
              Exit Do
            End If
            currentDC = aDataList(aDataList.Count - 1)
            aDataList.RemoveAt(aDataList.Count - 1)
          Loop
          ' The leading tabs are removed by the current depth. A line with one remaining field
          ' opens a child thread, and a line with two fields is added to the current node as data,
          ' its second field as AddData's first argument and its first field as the second.
          Dim ListS As String() = s.Substring(aDataList.Count).Split(vbTab)
          If ListS.Length = 1 Then
            'Threadの場合
            aDataList.Add(currentDC)
            currentDC = currentDC.CreateThread(convList(ListS(0)))
          Else
            'SingleDataの場合
            currentDC.AddData(convList(ListS(1)), convList(ListS(0)))
          End If
        Next
      End Using

    Catch ex As Exception
      ' Any parse or read failure is rethrown with the file path; Exec then reports it under the
      ' XDW変換前処理 stage.
      Throw New Exception(String.Format("{0} の読み込みに失敗しました。 {1}", aFilePath, ex.Message))
    End Try
  End Sub

  '自動正立処理を実施
  Private Sub RotatePageAuto(aXdwFileNanme As String)
    ' Opens the document, auto-rotates every page, saves it and closes it.
    Dim adw As New DocuWorks

    Dim aDocument As DocuWorksDocument = adw.OpenDocument(aXdwFileNanme, Nothing, Nothing, Nothing)

    For Each p In aDocument.Pages
      p.RotateAuto()
    Next

    ' A positive return is the number of save retries, which is only logged as a normal message.
    Dim ret As Integer = aDocument.Save()
    If ret > 0 Then
      mMsg.MessageOut(FormatMessage(String.Format("XDW文書の保存でリトライが発生しました。 {0}回リトライ", ret)), "正常", "")
    End If
    ' Closed after the save, so the later move in ConvertXdw works on the saved file.
    aDocument.Close()
    aDocument = Nothing

    mMsg.MessageOut(FormatMessage("自動正立しました。"), "正常", "")
  End Sub

  '共通のエラー判定処理
  Private Sub CheckError()
    'DocuWorkのバージョンを確認（7.1必須）
    If Not DocuWorks.CheckVersion(7, 1, 0) Then
      ' A DocuWorks version older than 7.1 fails every conversion, and the message includes the
      ' installed version.
      Throw New Exception("DocuWork文書変換はDocuWorks7.1以降で動作します。" & "インストールされているバージョン[" & DocuWorks.Version & "]")
    End If

    ' The checks are exclusive and run in order, so only the first problem found is reported; the
    ' empty size-file check applies to NearSize only.
    If Trim(mCurrent.Thread("txtConvertXdwToFolder").DataValue("Text")) = "" Then
      Throw New Exception("変換先フォルダパスが入力されていません。")

    ElseIf mCurrent.Thread("chkConvertXdwRename").DataValue("Checked") = "True" AndAlso Trim(mCurrent.Thread("txtConvertXdwRename").DataValue("Text")) = "" Then
      Throw New Exception("ファイル名が入力されていません。")

    ElseIf mCurrent.Thread("cboConvertXdwSizePattern").DataValue("SelectedValue") = "NearSize" _
             AndAlso mCurrent.Thread("chkConvertXdwSizeFile").DataValue("Checked") = "True" AndAlso Trim(mCurrent.Thread("txtConvertXdwSizeFile").DataValue("Text")) = "" Then
      Throw New Exception("用紙サイズ定義ファイルが入力されていません。")

    End If

  End Sub
End Class
