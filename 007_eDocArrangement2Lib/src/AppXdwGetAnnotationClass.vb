' Runs one workflow step that searches a single page of an opened DocuWorks document for
' annotations and publishes what it finds. Exec turns the step's settings tree (mCurrent) into a
' list of search conditions and runs the search. It stores the result collection in mData under
' the step name and hands it to SetUserData, which flattens each hit into mUserData as a tree of
' strings keyed by step name and 1-based hit number. After a successful search the step records a
' True result and runs the child steps of its parent node one level deeper. Any failure records a
' False result and is rethrown as an AppException.
Imports BelvoRo
Imports BelvoRo.DocuWorks
Imports BelvoRo.Standard

Public Class AppXdwGetAnnotationClass
    Inherits AppBaseXdwFunctionClass

    ''' <summary>
    ''' Becomes mProcType, which appears in the error title built in the last Catch, in the form
    ''' "{type} ({name}) でエラー".
    ''' </summary>
    Private Const PROC_TYPE As String = "DWアノテーション取得"

    Public Sub New(ByVal vAppExec As AppExecClass, ByVal vBatchKey As String, ByVal vCurrent As TreeDBClass,
                   ByVal vData As AppDataManagerClass, ByVal vFileList As AppFileListClass, ByVal vMsg As MessageControlClass,
                   ByVal vProcLevel As Integer, ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

    Public Overrides Sub Exec()
        Try
            ' The open-document reference and the page text both pass through ParseMacro before
            ' use. The same openName selects the document from xdw.Documents for both the search
            ' and the split-page registration.
            Dim openName As String = ParseMacro(mCurrent.Thread("cboXdwGetAnnotationOpenReference").DataValue("SelectedValue"))
            Dim page As String = ParseMacro(mCurrent.Thread("txtXdwGetAnnotationPage").DataValue("Text"))
            Dim pageNo As Integer
            ' The page must parse as an Integer. For example, "3" searches page 3, while "3a"
            ' throws, and the message includes the reference name and the value that was given.
            If Integer.TryParse(page, pageNo) = False Then
                Throw New Exception(String.Concat("DWアノテーション取得(", openName, ") : ページには数字を指定してください。指定された値:", page))
            End If
            Dim xdw As BelvoRo.DocuWorks = GetDocuWorks(openName)

            Dim conditions As New List(Of AnnotationSearchCondition)
            ' The annotation type is passed to the conditions as stored, without ParseMacro,
            ' unlike the page and the per-row Value.
            Dim annotationType As String = mCurrent.Thread("cboXdwGetAnnotationType").DataValue("SelectedValue")

            Dim targetsList As New List(Of String)

            If mCurrent.Thread("chkXdwGetAnnotationPage").DataValue("Checked") = "True" Then

                targetsList.Add("ページ")

            End If

            If mCurrent.Thread("chkXdwGetAnnotationFusen").DataValue("Checked") = "True" Then

                targetsList.Add("付箋")

            End If

            If mCurrent.Thread("chkXdwGetAnnotationGroup").DataValue("Checked") = "True" Then

                targetsList.Add("グループ")

            End If

            If mCurrent.Thread("chkXdwGetAnnotationCustom").DataValue("Checked") = "True" Then

                targetsList.Add("カスタム")

            End If

            ' The checked target categories are joined with "|". For example, checking the page
            ' and group boxes gives "ページ|グループ", and this one string goes into every condition
            ' built below.
            Dim targets As String = String.Join("|", targetsList.ToArray())

            Dim annotList As TreeDBClass = mCurrent.Thread("livXdwGetAnnotationList").Thread("ListViewItem")
            ' With no rows in the list view, a single condition is built from the targets and the
            ' type only, with all four attribute arguments Nothing.
            If annotList.Count = 0 Then
                conditions.Add(New AnnotationSearchCondition(targets, annotationType, Nothing, Nothing, Nothing, Nothing))
            Else
                ' Each list-view row adds exactly one condition, in the order of annotList.Keys.
                For Each Key As String In annotList.Keys
                    Dim subInList As TreeDBClass = annotList.Thread(Key)
                    Dim subText As String = subInList.DataValue("Text")
                    Dim subColumns As TreeDBClass = subInList.Thread("SubItem")
                    ' The sign checkbox is the same for every row. When it is off, each row still
                    ' adds a condition with no attribute filter, so three rows give three
                    ' identical unfiltered conditions.
                    If mCurrent.Thread("chkXdwGetAnnotationSignEnabled").DataValue("Checked") = "True" Then
                        ' With the sign option on, the row's Text is the third argument and the
                        ' Sign and Operation sub-items go in as stored. Only the Value sub-item is
                        ' expanded by ParseMacro.
                        conditions.Add(New AnnotationSearchCondition(targets, annotationType, subText,
                                                                     subColumns.DataValue("Sign"),
                                                                     ParseMacro(subColumns.DataValue("Value")),
                                                                     subColumns.DataValue("Operation")))
                    Else
                        conditions.Add(New AnnotationSearchCondition(targets, annotationType, Nothing, Nothing, Nothing, Nothing))
                    End If

                    subColumns = Nothing
                Next
            End If
            annotList = Nothing

            ' All collected conditions go to one Search call on the page chosen by pageNo, in the
            ' document named by openName.
            Dim annotations = xdw.Documents(openName).Pages(pageNo).Annotations.Search(conditions)

            ' The result collection is stored under the step name, so later steps can fetch it by
            ' name; SetUserData then mirrors it as plain strings.
            mData.AddObjectByName(mProcName, annotations, AppDataManagerClass.enumObjectTypeByName.DwAnnotationSearchResultCollection)
            SetUserData(annotations)
            ' Split-page data is registered only when at least one annotation was found and the
            ' split-mark box is checked. It is keyed by the document's file name, the page number
            ' and the step name, and it carries the macro-expanded split text.
            If 0 < annotations.Count AndAlso mCurrent.Thread("chkXdwGetAnnotationSplitMark").DataValue("Checked") = "True" Then
                Dim splitData As String = ParseMacro(mCurrent.Thread("txtXdwGetAnnotationSplitData").DataValue("Text"))
                mData.AddSplitPageData(xdw.Documents(openName).FileName, pageNo, mProcName, splitData)
            End If

            mMsg.MessageOut(FormatMessage(""), MessageControlClass.MSG_STATUS_NORMAL, "")
            ' The True result is recorded before the nested steps run. Because ExcProc runs inside
            ' this Try, an exception from a nested step reaches the Catch blocks below, and they
            ' also record False for this step.
            mData.AddBooleanByName(Me.ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)

        Catch de As DocuWorksException
            ' A library error keeps its situation text as the message and carries the raw API
            ' message in DwApi.
            mData.AddObjectByName(mProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(de.ErrorMessageSituation) With {
                .DwApi = de.ErrorMessage
            }
        Catch ae As AppException
            ' An AppException that is already formed, including one raised by a nested step, keeps
            ' its own content; only this step's False result is added.
            mData.AddObjectByName(mProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ae
        Catch ex As Exception
            ' Any other exception becomes an AppException whose title names this step's type and
            ' name.
            mData.AddObjectByName(mProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) _
                  With {.TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, mProcName)}
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the user-data branch for this step from the search result, one child per hit. Each
    ''' child holds common geometry fields, captured texts, custom attributes and a set of fields
    ''' that depends on the annotation type.
    ''' </summary>
    Private Sub SetUserData(ByVal annotations As DocuWorksAnnotationSearchResultCollection)
        ' Clears what an earlier run stored under the step name. Otherwise, for example, hits 3 to
        ' 5 from an earlier run could stay beside this run's two hits.
        mUserData.RemoveData(ProcName)
        ' The result collection is read 1-based, from annotations(1) to annotations(Count), and
        ' each hit's child key is that number as a string: "1", "2" and so on.
        For annotIndex As Integer = 1 To annotations.Count
            Dim annotation As BelvoRo.DocuWorksAnnotation = annotations(annotIndex)
            Dim annotData = mUserData.CreateThread(ProcName).CreateThread(CStr(annotIndex))
            ' Attribute values are stored in their .Ja display form. The child-annotation count is
            ' stored as a string as well.
            annotData.AddData(annotation.Info.AnnotationType.Ja, "AnnotationType")
            annotData.AddData(annotation.Key, "AnnotationKey")
            annotData.AddData(CStr(annotation.Annotations.Count), "ChildAnnotationCount")
            annotData.AddData(annotation.Attributes.HorPosPageBased.Ja, "HorPosPageBased")
            annotData.AddData(annotation.Attributes.VerPosPageBased.Ja, "VerPosPageBased")
            annotData.AddData(annotation.Attributes.HorPos.Ja, "HorPos")
            annotData.AddData(annotation.Attributes.VerPos.Ja, "VerPos")
            annotData.AddData(annotation.Attributes.Width.Ja, "Width")
            annotData.AddData(annotation.Attributes.Height.Ja, "Height")
            ' A hit without a parent annotation gets "" for ParentAnnotationKey, so the key is
            ' always present.
            annotData.AddData(If(annotation.ParentAnnotations.ParentAnnotation Is Nothing, "",
                                 annotation.ParentAnnotations.ParentAnnotation.Key), "ParentAnnotationKey")

            ' The CapturedTexts child is created for every hit, so it exists even when the
            ' annotation has no captured texts.
            Dim capText = annotData.CreateThread("CapturedTexts")
            If annotation.CapturedTexts IsNot Nothing Then
                ' Enumerate yields each captured entry with a 0-based Index, which selects the
                ' matching entry in CapturedTypes. The stored child key is Index+1, so the first
                ' captured entry is "1".
                For Each text As Object In Enumerate(annotation.CapturedTexts, 0)
                    Dim typeIndex As Integer = text.Index
                    Dim textValue = text.Value
                    ' Only the String and StringArray captured types are stored. An entry of any
                    ' other type produces no child.
                    Select Case annotation.CapturedTypes(typeIndex)
                        Case DocuWorksAnnotation.CAPTURED_TYPE.String
                            Dim subDate = capText.CreateThread((typeIndex + 1).ToString())
                            ' For a String entry, only the first element of textValue is read. Its
                            ' element 0 is skipped, and the rest are stored under their own
                            ' indexes. For example, {"x","y","z"} gives "1"="y" and "2"="z". If
                            ' textValue is empty, the child is still created but stays empty.
                            If 0 < textValue.Length Then
                                For Each value In Enumerate(Of String)(textValue(0), 0)
                                    Dim index As Integer = value.Index
                                    Dim data As String = value.Value
                                    If 0 < index Then
                                        subDate.AddData(data, index.ToString())
                                    End If
                                Next
                            End If
                            subDate = Nothing

                        Case DocuWorksAnnotation.CAPTURED_TYPE.StringArray
                            Dim subDate = capText.CreateThread((typeIndex + 1).ToString())
                            ' For a StringArray entry, each inner array gets its own child
                            ' numbered from 1, and the same skip-element-0 rule applies. For
                            ' example, a second array {"h","p","q"} becomes child "2" with "1"="p"
                            ' and "2"="q".
                            For Each value In Enumerate(Of String())(textValue, 0)
                                Dim index As Integer = value.Index
                                Dim data As String() = value.Value
                                Dim subSubData = subDate.CreateThread((index + 1).ToString())
                                For Each value2 In Enumerate(data, 0)
                                    Dim index2 As Integer = value2.Index
                                    Dim data2 As String = value2.Value
                                    If 0 < index2 Then
                                        subSubData.AddData(data2, index2.ToString())
                                    End If
                                Next
                                subSubData = Nothing
                            Next
                            subDate = Nothing
                    End Select
                Next
            End If
            capText = Nothing

            Dim attributesData = annotData.CreateThread("Attributes")
            ' Maps the library's English attribute type names to the names stored in user data.
            Dim ft As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
                    {"INT", "Integer"},
                    {"STRING", "String"},
                    {"DATE", "Date"},
                    {"BOOL", "Bool"}
                }
            For Each prop In annotation.CustomAttributes
                Dim propName As String = prop.Key
                Dim propType As String = prop.Value.Type.En.ToString()
                Dim propValue As String = prop.Value.Value
                ' Any type name not in the map is stored as "String".
                propType = If(ft.ContainsKey(propType), ft(propType), "String")
                ' Each custom attribute becomes a child named by its key, holding Type and Value.
                Dim attributesValue = attributesData.CreateThread(propName)
                attributesValue.AddData(propType, "Type")
                attributesValue.AddData(propValue, "Value")
            Next
            attributesData = Nothing

            ' Type-specific fields are chosen by comparing the Japanese type name. Each block is a
            ' separate If on the same string, so at most one block matches a hit. Types not listed
            ' get only the common fields stored above. Text annotations add their text, font,
            ' direction, spacing and margin fields here.
            If annotation.Info.AnnotationType.Ja = "テキスト" Then
                annotData.AddData(annotation.Attributes.Text.Value, "Text")
                annotData.AddData(annotation.Attributes.FontName.Ja, "FontName")
                annotData.AddData(annotation.Attributes.FontStyle.Ja, "FontStyle")
                annotData.AddData(annotation.Attributes.FontStyleItalic.Ja, "FontStyleItalic")
                annotData.AddData(annotation.Attributes.FontStyleBold.Ja, "FontStyleBold")
                annotData.AddData(annotation.Attributes.FontStyleUnderline.Ja, "FontStyleUnderline")
                annotData.AddData(annotation.Attributes.FontStyleStrikeOut.Ja, "FontStyleStrikeOut")
                annotData.AddData(annotation.Attributes.FontSize.Ja, "FontSize")
                annotData.AddData(annotation.Attributes.ForeColor.Ja, "ForeColor")
                annotData.AddData(annotation.Attributes.BackColor.Ja, "BackColor")
                annotData.AddData(annotation.Attributes.WordWrap.Ja, "WordWrap")
                annotData.AddData(annotation.Attributes.TextDirection.Ja, "TextDirection")
                annotData.AddData(annotation.Attributes.TextOrientation.Ja, "TextOrientation")
                annotData.AddData(annotation.Attributes.LineSpace.Ja, "LineSpace")
                annotData.AddData(annotation.Attributes.TextSpacing.Ja, "TextSpacing")
                annotData.AddData(annotation.Attributes.TextTopMargin.Ja, "TextTopMargin")
                annotData.AddData(annotation.Attributes.TextLeftMargin.Ja, "TextLeftMargin")
                annotData.AddData(annotation.Attributes.TextBottomMargin.Ja, "TextBottomMargin")
                annotData.AddData(annotation.Attributes.TextRightMargin.Ja, "TextRightMargin")
                annotData.AddData(annotation.Attributes.TextAutoResizeHeight.Ja, "TextAutoResizeHeight")

            End If

            ' Date-stamp annotations add their border colour, field and date-format settings.
            If annotation.Info.AnnotationType.Ja = "日付印" Then
                annotData.AddData(annotation.Attributes.BorderColor.Ja, "BorderColor")
                annotData.AddData(annotation.Attributes.TopField.Ja, "TopField")
                annotData.AddData(annotation.Attributes.BottomField.Ja, "BottomField")
                annotData.AddData(annotation.Attributes.DateStyle.Ja, "DateStyle")
                annotData.AddData(annotation.Attributes.BasisYearStyle.Ja, "BasisYearStyle")
                annotData.AddData(annotation.Attributes.BasisYear.Ja, "BasisYear")
                annotData.AddData(annotation.Attributes.DateField_FirstChar.Ja, "DateField_FirstChar")
                annotData.AddData(annotation.Attributes.YearField.Ja, "YearField")
                annotData.AddData(annotation.Attributes.MonthField.Ja, "MonthField")
                annotData.AddData(annotation.Attributes.DayField.Ja, "DayField")
                annotData.AddData(annotation.Attributes.DateFormat.Ja, "DateFormat")
                annotData.AddData(annotation.Attributes.DateOrder.Ja, "DateOrder")
                annotData.AddData(annotation.Attributes.StampDate.Ja, "StampDate")
            End If

            ' Link annotations add the caption, link target (URL, document path, page, file path
            ' or mail address) and font fields.
            If annotation.Info.AnnotationType.Ja = "リンク" Then
                annotData.AddData(annotation.Attributes.Caption.Ja, "Caption")
                annotData.AddData(annotation.Attributes.ShowIcon.Ja, "ShowIcon")
                annotData.AddData(annotation.Attributes.Invisible.Ja, "Invisible")
                annotData.AddData(annotation.Attributes.AutoResize.Ja, "AutoResize")
                annotData.AddData(annotation.Attributes.Tooltip.Ja, "Tooltip")
                annotData.AddData(annotation.Attributes.Tooltip_String.Ja, "Tooltip_String")
                annotData.AddData(annotation.Attributes.LinkType.Ja, "LinkType")
                annotData.AddData(annotation.Attributes.Url.Ja, "Url")
                annotData.AddData(annotation.Attributes.XdwPath.Ja, "XdwPath")
                annotData.AddData(annotation.Attributes.XdwPath_Relative.Ja, "XdwPath_Relative")
                annotData.AddData(annotation.Attributes.XdwLink.Ja, "XdwLink")
                annotData.AddData(annotation.Attributes.PageFrom.Ja, "PageFrom")
                annotData.AddData(annotation.Attributes.XdwNameInXbd.Ja, "XdwNameInXbd")
                annotData.AddData(annotation.Attributes.XdwPage.Ja, "XdwPage")
                annotData.AddData(annotation.Attributes.LinkAtn_Title.Ja, "LinkAtn_Title")
                annotData.AddData(annotation.Attributes.OtherFilePath.Ja, "OtherFilePath")
                annotData.AddData(annotation.Attributes.OtherFilePath_Relative.Ja, "OtherFilePath_Relative")
                annotData.AddData(annotation.Attributes.MailAddress.Ja, "MailAddress")
                annotData.AddData(annotation.Attributes.FontName.Ja, "FontName")
                annotData.AddData(annotation.Attributes.FontStyleItalic.Ja, "FontStyleItalic")
                annotData.AddData(annotation.Attributes.FontStyleBold.Ja, "FontStyleBold")
                annotData.AddData(annotation.Attributes.FontStyleUnderline.Ja, "FontStyleUnderline")
                annotData.AddData(annotation.Attributes.FontStyleStrikeOut.Ja, "FontStyleStrikeOut")
                annotData.AddData(annotation.Attributes.FontSize.Ja, "FontSize")
                annotData.AddData(annotation.Attributes.ForeColor.Ja, "ForeColor")
            End If

            ' Sticky-note annotations add only their fill colour and auto-resize setting.
            If annotation.Info.AnnotationType.Ja = "付箋" Then
                annotData.AddData(annotation.Attributes.FillColorFusen.Ja, "FillColorFusen")
                annotData.AddData(annotation.Attributes.AutoResize.Ja, "AutoResize")
            End If

            ' Straight-line annotations add border and arrowhead settings plus the horizontal and
            ' vertical vectors.
            If annotation.Info.AnnotationType.Ja = "直線" Then
                annotData.AddData(annotation.Attributes.BorderWidth.Ja, "BorderWidth")
                annotData.AddData(annotation.Attributes.BorderColor.Ja, "BorderColor")
                annotData.AddData(annotation.Attributes.BorderTransparent.Ja, "BorderTransparent")
                annotData.AddData(annotation.Attributes.ArrowheadType.Ja, "ArrowheadType")
                annotData.AddData(annotation.Attributes.ArrowheadStyle.Ja, "ArrowheadStyle")
                annotData.AddData(annotation.Attributes.BorderType.Ja, "BorderType")
                annotData.AddData(annotation.Attributes.HorVec.Ja, "HorVec")
                annotData.AddData(annotation.Attributes.VerVec.Ja, "VerVec")
            End If

            ' Rectangle and ellipse annotations store the same six border and fill fields.
            If annotation.Info.AnnotationType.Ja = "矩形" Then
                annotData.AddData(annotation.Attributes.BorderStyle.Ja, "BorderStyle")
                annotData.AddData(annotation.Attributes.BorderWidth.Ja, "BorderWidth")
                annotData.AddData(annotation.Attributes.BorderColor.Ja, "BorderColor")
                annotData.AddData(annotation.Attributes.FillStyle.Ja, "FillStyle")
                annotData.AddData(annotation.Attributes.FillColor.Ja, "FillColor")
                annotData.AddData(annotation.Attributes.FillTransparent.Ja, "FillTransparent")
            End If

            If annotation.Info.AnnotationType.Ja = "楕円" Then
                annotData.AddData(annotation.Attributes.BorderStyle.Ja, "BorderStyle")
                annotData.AddData(annotation.Attributes.BorderWidth.Ja, "BorderWidth")
                annotData.AddData(annotation.Attributes.BorderColor.Ja, "BorderColor")
                annotData.AddData(annotation.Attributes.FillStyle.Ja, "FillStyle")
                annotData.AddData(annotation.Attributes.FillColor.Ja, "FillColor")
                annotData.AddData(annotation.Attributes.FillTransparent.Ja, "FillTransparent")
            End If

            ' Marker annotations store colour, width and transparency only.
            If annotation.Info.AnnotationType.Ja = "マーカー" Then
                annotData.AddData(annotation.Attributes.BorderColor.Ja, "BorderColor")
                annotData.AddData(annotation.Attributes.BorderWidth.Ja, "BorderWidth")
                annotData.AddData(annotation.Attributes.BorderTransparent.Ja, "BorderTransparent")
            End If

            ' Polygon annotations combine the border and fill fields with the Close flag and the
            ' arrowhead settings.
            If annotation.Info.AnnotationType.Ja = "多角形" Then
                annotData.AddData(annotation.Attributes.BorderStyle.Ja, "BorderStyle")
                annotData.AddData(annotation.Attributes.BorderWidth.Ja, "BorderWidth")
                annotData.AddData(annotation.Attributes.BorderColor.Ja, "BorderColor")
                annotData.AddData(annotation.Attributes.Close.Ja, "Close")
                annotData.AddData(annotation.Attributes.FillStyle.Ja, "FillStyle")
                annotData.AddData(annotation.Attributes.FillColor.Ja, "FillColor")
                annotData.AddData(annotation.Attributes.FillTransparent.Ja, "FillTransparent")
                annotData.AddData(annotation.Attributes.ArrowheadType.Ja, "ArrowheadType")
                annotData.AddData(annotation.Attributes.ArrowheadStyle.Ja, "ArrowheadStyle")
            End If

            annotData = Nothing
        Next

    End Sub

End Class
