' Three macro commands drive DocuWorks work through a shared DwMacroClass context. DWOPEN opens an
' XDW document under a process name and records an extraction work folder. DWCLOSE optionally
' saves and then closes the document registered under that name. GETIMAGEINFORMATION writes an
' image file's size and resolution into a named user data thread. DWOPEN and DWCLOSE pair up
' through the process name: both look up options in a user data thread named by their last
' argument, and both record a success or failure flag under the process name in the data manager.
Option Strict On
Imports BelvoRo
Imports BelvoRo.DocuWorks

''' <summary>
''' XDW文書をクローズするマクロ
''' </summary>
Public Class MacroMethod_DwClose
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Shared macro context that provides the data manager, user data and message output; it is set
    ''' once in the constructor.
    ''' </summary>
    Dim mMacroClass As DwMacroClass

    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    REM DWCLOSE(処理名, オプション)
    REM arg(0)=処理名
    REM arg(1)=オプション
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Either one or two arguments are accepted; for example, DWCLOSE(A) closes A with default
        ' options, while DWCLOSE(A, opt) reads options from the user data thread named opt.
        If aArg.Count < 1 OrElse 2 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は1個または2個指定してください。", mMacroName))
        End If
        Dim procName As String = aArg(0)
        Dim strOption As String = If(aArg.Count >= 2, aArg(1), "")
        Dim xdwDocument As DocuWorksDocument = Nothing

        Try
            'XDW文書がオープンしているか調査
            mMacroClass.ExistsXdwOpenProc(procName)
            ' The lookup is by the same name DWOPEN passed to OpenDocument; the null-conditional
            ' check below rejects both a missing entry and a document without a handle.
            xdwDocument = mMacroClass.AppMacro.DataManager.GetDocuWorks.Documents(procName)
            If xdwDocument?.Handle Is Nothing Then
                Throw New AppException(procName & "がオープンされていません。")
            End If

            'オプション取得
            Dim position As DocuWorksDocument.FILE_ADD_POSITION = DocuWorksDocument.FILE_ADD_POSITION.Last
            ' The default 末尾 maps to Last, and 先頭 maps to First. Any other text throws, and the
            ' AppException handler below then closes the document without saving and records
            ' failure.
            Dim value As String = GetOptionValue(strOption, "PositionToAddBinder", "末尾")
            If value = "先頭" Then
                position = DocuWorksDocument.FILE_ADD_POSITION.First
            ElseIf value = "末尾" Then
                position = DocuWorksDocument.FILE_ADD_POSITION.Last
            Else
                Throw New AppException(String.Format("{0}マクロのオプションPositionToAddBinderに不正な値が指定されました。値=""{1}""", mMacroName, value))
            End If
            'バインダ挿入位置
            If xdwDocument.DocumentAccessMethod = DocuWorksDocument.FILE_ACCESS_METHOD.Extract Then
                xdwDocument.ExtractDocumentFile.AddPosition = position
            End If
            If xdwDocument.OriginalDataAccessMethod = DocuWorksDocument.FILE_ACCESS_METHOD.Extract Then
                xdwDocument.ExtractOriginalDataFile.AddPosition = position
            End If


            ' The default saves the document; 保存しない skips Save but still closes below, so unsaved
            ' changes are not written by this macro.
            value = GetOptionValue(strOption, "SaveFile", "保存する")
            If value = "保存する" Then
                'DocuWorks文書を保存する
                Dim count As Integer = xdwDocument.Save
                ' Save returns a retry count; a positive count only produces a message and does
                ' not count as an error.
                If 0 < count Then
                    mMacroClass.OutputMessage(String.Format("XDW文書の保存でリトライが発生しました。 {0}回リトライ", count))
                End If
            ElseIf value = "保存しない" Then
            Else
                Throw New AppException(String.Format("{0}マクロのオプションSaveFileに不正な値が指定されました。値=""{1}""", mMacroName, value))
            End If

            'XDW文書をクローズする
            xdwDocument.Close()
            ' Replaces the work folder entry for this name with an empty string, clearing the
            ' folder DWOPEN registered.
            mMacroClass.AppMacro.DataManager.AddObjectByName(procName, "", AppDataManagerClass.enumObjectTypeByName.DwExtractWorkFolder)
            mMacroClass.OutputMessage(String.Format("{0}をクローズしました。", procName))

            '処理したことを記録する
            mMacroClass.AppMacro.DataManager.AddBooleanByName(procName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

            Return ""
        Catch ex As BelvoRo.DocuWorksException
            ' Errors from Close are swallowed here so that the original DocuWorks exception is the
            ' one reported.
            Try
                xdwDocument?.Close()
            Catch
            End Try
            'このデータは処理したが、エラーになったことを記録する
            mMacroClass.AppMacro.DataManager.AddObjectByName(procName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' DocuWorks errors are handed to DocuWorksExceptionProc, and the macro returns an
            ' empty string instead of throwing; any further reaction is left to that method.
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As AppException
            Try
                xdwDocument?.Close()
            Catch
            End Try
            'このデータは処理したが、エラーになったことを記録する
            mMacroClass.AppMacro.DataManager.AddObjectByName(procName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            Try
                xdwDocument?.Close()
            Catch
            End Try
            'このデータは処理したが、エラーになったことを記録する
            mMacroClass.AppMacro.DataManager.AddObjectByName(procName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' Exceptions not already of type AppException are wrapped in one, with the macro name
            ' prefixed to the message.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' オプション値の取得
    ''' </summary>
    ''' <param name="optionDataName">オプション格納データ名</param>
    ''' <param name="key">キー</param>
    ''' <param name="defaultValue">デフォルト値</param>
    ''' <returns>オプション値</returns>
    Private Function GetOptionValue(optionDataName As String, key As String, defaultValue As String) As String
        ' Each missing piece falls back to the default: no option name, no thread with that name,
        ' no key, or an empty value. For example, a key set to "" yields the default, so an empty
        ' setting cannot override it.
        If String.IsNullOrEmpty(optionDataName) Then Return defaultValue

        Dim macroExecClass As DataClass = mMacroClass.AppMacro.UserData
        If macroExecClass.Exists(optionDataName) = False Then Return defaultValue

        Dim optionClass As DataClass = macroExecClass.Thread(optionDataName)
        If optionClass.Exists(key) = False Then Return defaultValue

        Dim value As String = optionClass.DataValue(key)
        If String.IsNullOrEmpty(value) Then Return defaultValue

        Return value
    End Function
End Class
''' <summary>
''' XDW文書をオープンするマクロ
''' </summary>
Public Class MacroMethod_DwOpen
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Shared macro context, the same as in DWCLOSE.
    ''' </summary>
    Dim mMacroClass As DwMacroClass


    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    REM DWOPEN(処理名, XDW文書ファイルパス, オプション)
    REM arg(0)=処理名
    REM arg(1)=XDW文書ファイルパス
    REM arg(2)=オプション
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Either two or three arguments are accepted; the third, optional one names the options
        ' thread.
        If aArg.Count < 2 OrElse 3 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2個または3個指定してください。", mMacroName))
        End If
        Dim procName As String = aArg(0)
        Dim xdwFilePath As String = aArg(1)
        Dim strOption As String = If(aArg.Count >= 3, aArg(2), "")
        Dim xdwDocument As DocuWorksDocument = Nothing

        Try
            Dim document As DocuWorks

            'DocuWorksを生成する
            If mMacroClass.AppMacro.DataManager.ExistsTypeByName("", AppDataManagerClass.enumObjectTypeByName.DocuWorks) = False Then
                '生成されたデータがない場合、DocuWorksを生成しリストに追加する
                document = New DocuWorks
                ' A single DocuWorks instance is created the first time and stored under an empty
                ' name; later opens reuse it, so every open document lives in the same Documents
                ' collection that DWCLOSE reads.
                mMacroClass.AppMacro.DataManager.AddObjectByName("", document, AppDataManagerClass.enumObjectTypeByName.DocuWorks)
            Else
                document = mMacroClass.AppMacro.DataManager.GetDocuWorks
            End If
            '文書のオープン条件を設定する。
            Dim openMode As DocuWorksAPI.XDW_OPEN_MODE_EX = New DocuWorksAPI.XDW_OPEN_MODE_EX(DocuWorksAPI.XDW_OPEN.Modify, DocuWorksAPI.XDW_AUTH.Normal)

            'オプション取得
            Dim value As String = GetOptionValue(strOption, "OpenMode", "読み書き可能")
            ' The default 読み書き可能 keeps the Modify mode set in the constructor, and 読み込み専用 switches
            ' to Read_Only; any other value throws.
            If value = "読み込み専用" Then
                openMode.Option.Value = DocuWorksAPI.XDW_OPEN.Read_Only
            ElseIf value = "読み書き可能" Then
                openMode.Option.Value = DocuWorksAPI.XDW_OPEN.Modify
            Else
                Throw New AppException(String.Format("{0}マクロのオプションOpenModeに不正な値が指定されました。値=""{1}""", mMacroName, value))
            End If
            ' The authentication mode is set to Normal whatever the options say.
            openMode.AuthMode.Value = DocuWorksAPI.XDW_AUTH.Normal

            Dim initial As New DocuWorksAPI.XDW_BINDER_INITIAL_DATA_V10(DocuWorksAPI.XDW_BINDER_COLOR.Black,
                                                                        DocuWorksAPI.XDW_SIZE.Page_Maximum,
                                                                        15176234)
            '作成するバインダサイズ
            value = GetOptionValue(strOption, "BinderSize", "ページ最大サイズ")
            ' Size and colour given to the constructor are then overwritten from the options
            ' through their Ja text properties, so with no options the colour becomes the default
            ' 青 rather than the constructor's Black.
            initial.BinderSize.Ja = value
            'バインダ色
            value = GetOptionValue(strOption, "BinderColor", "青")
            initial.BinderColor.Ja = value

            'DocuWorks文書をオープンする
            xdwDocument = document.OpenDocument(xdwFilePath, openMode, initial, procName)

            'ドキュメントファイルまたは元データファイルを展開する
            Dim extractWorkFolder As String = ""
            ' Extraction is off by default; with する, the folder path comes from whichever file the
            ' document type uses.
            value = GetOptionValue(strOption, "Extract", "しない")
            If value = "する" Then
                '展開ファイルは、ドキュメントファイルまたは元データファイルのどちらか一つ
                Select Case xdwDocument.Info.DocType.Value
                    ' Document types use the extracted document file, while Original_Data and
                    ' Message use the extracted original data file; any other type leaves the
                    ' folder empty.
                    Case DocuWorksAPI.XDW_DT.Document
                        extractWorkFolder = xdwDocument.ExtractDocumentFile.Path
                    Case DocuWorksAPI.XDW_DT.Original_Data, DocuWorksAPI.XDW_DT.Message
                        extractWorkFolder = xdwDocument.ExtractOriginalDataFile.Path
                End Select
            ElseIf value = "しない" Then
            Else
                Throw New AppException(String.Format("{0}マクロのオプションExtractに不正な値が指定されました。値=""{1}""", mMacroName, value))
            End If
            ' The folder is recorded even when it is empty, so each open overwrites any earlier
            ' entry under the same name.
            mMacroClass.AppMacro.DataManager.AddObjectByName(procName, extractWorkFolder, AppDataManagerClass.enumObjectTypeByName.DwExtractWorkFolder)
            mMacroClass.OutputMessage(String.Format("DocuWorks文書をオープンしました。処理名=""{0}"" ファイル=""{1}""", procName, xdwFilePath))

            '処理したことを記録する
            mMacroClass.AppMacro.DataManager.AddBooleanByName(procName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

            Return ""
        Catch ex As BelvoRo.DocuWorksException
            Try
                ' If opening itself failed, xdwDocument is still Nothing and the null-conditional
                ' call skips Close.
                xdwDocument?.Close()
            Catch
            End Try
            'このデータは処理したが、エラーになったことを記録する
            mMacroClass.AppMacro.DataManager.AddObjectByName(procName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' As in DWCLOSE, DocuWorks errors are reported through DocuWorksExceptionProc, and the
            ' macro returns normally with the failure flag already recorded.
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As AppException
            Try
                xdwDocument?.Close()
            Catch
            End Try
            'このデータは処理したが、エラーになったことを記録する
            mMacroClass.AppMacro.DataManager.AddObjectByName(procName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            Try
                xdwDocument?.Close()
            Catch
            End Try
            'このデータは処理したが、エラーになったことを記録する
            mMacroClass.AppMacro.DataManager.AddObjectByName(procName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' オプション値の取得
    ''' </summary>
    ''' <param name="optionDataName">オプション格納データ名</param>
    ''' <param name="key">キー</param>
    ''' <param name="defaultValue">デフォルト値</param>
    ''' <returns>オプション値</returns>
    Private Function GetOptionValue(optionDataName As String, key As String, defaultValue As String) As String
        If String.IsNullOrEmpty(optionDataName) Then Return defaultValue

        Dim macroExecClass As DataClass = mMacroClass.AppMacro.UserData
        If macroExecClass.Exists(optionDataName) = False Then Return defaultValue

        Dim optionClass As DataClass = macroExecClass.Thread(optionDataName)
        If optionClass.Exists(key) = False Then Return defaultValue

        Dim value As String = optionClass.DataValue(key)
        If String.IsNullOrEmpty(value) Then Return defaultValue

        Return value
    End Function
End Class

''' <summary>
''' 指定されたイメージファイルの情報を取得するマクロ
''' </summary>
Public Class MacroMethod_GetImageInformation
    Inherits BaseMacroMethodClass

    Dim mMacroClass As DwMacroClass

    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    REM GETIMAGEINFORMATION(イメージファイル, データ名)
    REM arg(0)=イメージファイル
    REM arg(1)=データ名
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Exactly two arguments are required: the image file path and the name of the data thread
        ' to create.
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Try
            Dim imageFile As String = aArg(0)
            Dim dataName As String = aArg(1)

            Dim info As ImageInfo = ImageInformation(imageFile)
            ' The resolution is converted to Double and then CInt, which rounds to the nearest
            ' integer (halves go to the even value); for example, 96.4 becomes 96 and 72.5 becomes
            ' 72.
            Dim horRes As Integer = CInt(CDbl(info.HorizontalResolution))
            Dim verRes As Integer = CInt(CDbl(info.VerticalResolution))
            ' A thread named by the second argument is created under the macro user data, and the
            ' five values are added to it as text.
            Dim userDataClass As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData.CreateThread(dataName)
            userDataClass.AddData(info.Width.Ja, "Width")
            userDataClass.AddData(info.Height.Ja, "Height")
            userDataClass.AddData(horRes.ToString, "HorRes")
            userDataClass.AddData(verRes.ToString, "VerRes")
            ' Resolution is the larger of the two axes; for example, HorRes 200 and VerRes 300
            ' give 300.
            userDataClass.AddData(Math.Max(horRes, verRes).ToString, "Resolution")

            Return ""
        Catch ex As BelvoRo.DocuWorksException
            ' DocuWorks errors go to DocuWorksExceptionProc, and the macro returns an empty
            ' string; no success or failure flag is recorded for this macro.
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function
End Class
