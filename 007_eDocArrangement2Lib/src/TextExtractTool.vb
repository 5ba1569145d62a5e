''' <summary>
''' Provides two macro commands that take text straight from DocuWorks pages, without rendering
''' images or running OCR. MacroMethod_DwExtractText follows the same path as the OCR command. It
''' checks the arguments, resolves pages and region specs, and calls TextRecognizer.ExtractXdw for
''' each selected page. Each result is written through TextExtractUserDataWriterClass, the tree
''' replaces the target user-data key, and warnings are reported. MacroMethod_DwCreateTool hands the
''' work to TextExtractToolClass.CreateFromXdw and lists the output names. Non-AppException failures
''' are rewrapped with the macro name, and DocuWorksException goes to the macro class's handler.
''' </summary>
Public Class MacroMethod_DwExtractText
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass
    ''' <summary>
    ''' These two constants become the root's Source and Version entries. No Engine entry is
    ''' written, because CreateRoot is called without one.
    ''' </summary>
    Private Const TEXT_SOURCE As String = "XDW"
    Private Const TEXT_VERSION As Integer = 2


    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Takes three or four arguments; unlike the OCR command there is no options argument. A
    ''' missing region key becomes an empty string, and GetRegionData treats that as "no regions".
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String
        If aArg.Count < 3 OrElse 4 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は3～4個指定してください。", mMacroName))
        End If

        Dim lDwName As String = aArg(0)     '処理名
        Dim lPageNo As String = aArg(1)     '処理ページ
        Dim lTarget As String = aArg(2)     '抽出済データ用ユーザーデータ名（必須）
        Dim lRegion As String = If(3 < aArg.Count, aArg(3), String.Empty)       '処理領域の指定があるユーザーデータ名（任意）

        ' This check is outside the Try, so its exceptions reach the caller unwrapped.
        mMacroClass.ExistsXdwOpenProc(lDwName)

        Try
            Dim lUserData As DataClass = mMacroClass.AppMacro.UserData
            Dim lRegionData As DataClass = TextRegionReaderClass.GetRegionData(lUserData, lRegion)

            ' The target check comes after the region lookup, so a bad region key is reported
            ' first. The plain Exception thrown here is rewrapped as AppException below.
            If String.IsNullOrWhiteSpace(lTarget) Then
                Throw New Exception("抽出済データ用ユーザーデータ名を指定してください。")
            End If

            Dim lDwDoc As BelvoRo.DocuWorksDocument = mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDwName)
            Dim lPageCount As Integer = lDwDoc.Info.Pages.Value
            Dim lPageList As HashSet(Of Integer) = TextRegionReaderClass.ParseTargetPages(lPageNo, lPageCount)
            Dim lSpecs As List(Of TextRegionReaderClass.RegionSpec) = TextRegionReaderClass.ParseRegions(lRegionData, lPageCount)
            ' Any spec at all switches every selected page to the Rect layout.
            Dim lWithRegions As Boolean = 0 < lSpecs.Count
            Dim lTextClass As DataClass = TextExtractUserDataWriterClass.CreateRoot(lDwDoc.FileName, lPageCount, TEXT_SOURCE, TEXT_VERSION)

            Using lEngine As New BelvoRo.TextRecognition.TextRecognizer(Nothing)
                ' The loop runs from 1 to the page count and skips unselected pages, so output
                ' order follows page number.
                For i As Integer = 1 To lPageCount Step 1
                    If lPageList.Contains(i) Then
                        Dim lRegionList As List(Of BelvoRo.TextRecognition.TextRegion) = Nothing

                        If lWithRegions Then
                            lRegionList = TextRegionReaderClass.RegionsOfPage(lSpecs, i)

                            ' A covered page with no applicable region gets an empty Rect entry
                            ' and is not extracted.
                            If lRegionList.Count = 0 Then
                                TextExtractUserDataWriterClass.WritePage(lTextClass, i, Nothing, True)
                                Continue For
                            End If
                        End If

                        ' lRegionList stays Nothing when no specs exist, and WritePage then reads
                        ' the result's Blocks instead of its Regions.
                        Dim lPageText As BelvoRo.TextRecognition.PageText = lEngine.ExtractXdw(lDwDoc.Pages(i), lRegionList)
                        TextExtractUserDataWriterClass.WritePage(lTextClass, i, lPageText, lWithRegions)
                    End If
                Next
            End Using

            ' The previous content under the target key is dropped, so the result holds only this
            ' run.
            If lUserData.Exists(lTarget) Then
                lUserData.RemoveData(lTarget)
            End If
            lUserData.SetThread(lTarget, lTextClass)

            Dim lWarningCount As Integer = TextExtractUserDataWriterClass.WarningCount(lTextClass)
            If lWarningCount = 0 Then
                mMacroClass.OutputMessage(String.Format("テキストを抽出しました。 処理名: {0}  ページ: {1}", lDwName, lPageNo))
            Else
                mMacroClass.OutputMessage(String.Format("テキストを抽出しました。 処理名: {0}  ページ: {1}  警告: {2}件 (抽出データの Warnings。最初の警告 {3})",
                                                        lDwName, lPageNo, lWarningCount, TextExtractUserDataWriterClass.FirstWarning(lTextClass)))
            End If
        Catch ex As BelvoRo.DocuWorksException
            ' The handler's outcome decides what the caller sees; if it returns, the method
            ' returns an empty string.
            mMacroClass.DocuWorksExceptionProc(ex, "")
        Catch ex As Exception When TypeOf ex Is AppException = False
            ' AppException is let through as is; any other exception is wrapped with the macro
            ' name.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        Return String.Empty
    End Function
End Class

Public Class MacroMethod_DwCreateTool
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String
        ' Takes two or three arguments; a missing output name becomes an empty string before the
        ' call.
        If aArg.Count < 2 OrElse 3 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2～3個指定してください。", mMacroName))
        End If

        Dim lDwName As String = aArg(0)     '処理名
        Dim lPageNo As String = aArg(1)     '処理ページ
        Dim lOutFileName As String = If(2 < aArg.Count, aArg(2), String.Empty)     '出力ファイル名

        Try
            Dim lOutNames As Generic.List(Of String) = TextExtractToolClass.CreateFromXdw(lDwName, lPageNo, lOutFileName, "_P{0:0000}", Nothing)

            mMacroClass.OutputMessage(String.Format("テキスト抽出支援ツールを作成しました。 XDWファイル名: {0}  ページ: {1}  htmlファイル名: {2}",
                                                    lDwName, lPageNo, String.Join(", ", lOutNames)))
        Catch ex As BelvoRo.DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
        Catch ex As Exception When TypeOf ex Is AppException = False
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        Return String.Empty
    End Function
End Class
