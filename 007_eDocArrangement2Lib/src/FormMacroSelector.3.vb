' Holds the macro picker dialog's result state and event handling. Choosing a category or typing
' search text refills the macro list through AddMacroList. Select, whether from the button, a
' double-click or Enter, stores the third element of the chosen mMacroList entry in Result, saves
' the form settings and hides the form. Because the form is hidden rather than closed, the caller
' reads MyDialogResult and Result from the same instance afterwards. A right-click over an item
' selects it and shows a freshly built context menu that copies that same macro text to the
' clipboard.
Imports eDocQRUty2

Partial Public Class FormMacroSelector
    Inherits System.Windows.Forms.Form

    Public Enum enumDialogResult
        OK
        Cancel
    End Enum
    ''' <summary>
    ''' Macro text picked by the user; stays Nothing until Select runs, and becomes an empty string
    ''' when Select runs with nothing selected.
    ''' </summary>
    Private mResult As String
    ''' <summary>
    ''' Defaults to OK, the first enum member with value 0, and only the Select and Cancel handlers
    ''' here assign it, so a reused instance keeps its previous outcome.
    ''' </summary>
    Private mDialogResult As enumDialogResult
    ''' <summary>
    ''' Rebuilt on every right-click over an item, so it always reflects a new menu instance.
    ''' </summary>
    Private mMacroSelectorContextMenu As AppMacroSelectorMenuClass
    Public ReadOnly Property MyDialogResult As enumDialogResult
        Get
            Return mDialogResult
        End Get
    End Property
    Public ReadOnly Property Result As String
        Get
            Return mResult
        End Get
    End Property

    ''' <summary>
    ''' Builds one SET_U line per link annotation attribute; several lines list alternative values
    ''' separated by "|" in place of a single value, and AppendLine leaves every line, including the
    ''' last, ending in a newline.
    ''' </summary>
    Private Shared Function GetMacroStringOfSetLinkAnnotationAttribute() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("{%SET_U(LinkAnnoSet,Caption,タイトル)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,HorPos,0)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,VerPos,0)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,ShowIcon,する|しない)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,Invisible,する|しない)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,AutoResize,する|しない)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,Tooltip,する|しない)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,Tooltip_String,ツールチップ)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,LinkType,このファイル|他のDocuWorksファイル|URL|他のファイル|メールアドレス)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,Url,https://)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,XdwPath,)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,XdwPath_Relative,絶対|相対)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,XdwLink,ページ|リンクアノテーション)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,PageFrom,DocuWorks文書|バインダー通し|内部DocuWorks文書)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,XdwNameInXbd,)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,XdwPage,1)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,LinkAtn_Title,)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,OtherFilePath,)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,OtherFilePath_Relative,絶対|相対)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,MailAddress,)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,FontName,ＭＳ 明朝)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,FontStyle,無し|イタリック|ボールド|下線|打ち消し線)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,FontSize,12)}")
        sb.AppendLine("{%SET_U(LinkAnnoSet,ForeColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Same two position lines as GetMacroStringOfSetBitmapAnnotationAttribute plus an ImagePath
    ''' line holding a sample path.
    ''' </summary>
    Private Shared Function GetMacroStringOfSetBitmapAnnotationAttributeInitialData() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("{%SET_U(BitmapAnnoSet,HorPos,0)}")
        sb.AppendLine("{%SET_U(BitmapAnnoSet,VerPos,0)}")
        sb.AppendLine("{%SET_U(BitmapAnnoSet,ImagePath,C:\image.bmp)}")
        Return sb.ToString()
    End Function

    Private Shared Function GetMacroStringOfSetBitmapAnnotationAttribute() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("{%SET_U(BitmapAnnoSet,HorPos,0)}")
        sb.AppendLine("{%SET_U(BitmapAnnoSet,VerPos,0)}")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Emits 17 GET_U lines that share the same first two arguments and differ only in the field
    ''' name read.
    ''' </summary>
    Private Shared Function GetMacroStringOfGetQrResult() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,Data)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,DegreeForRotatePage)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,Dgree)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,Level)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,Version)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,LeftTopX)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,LeftTopY)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,LeftBottomX)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,LeftBottomY)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,RightTopX)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,RightTopY)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,RightBottomX)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,RightBottomY)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,SequenceNumber)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,TotalNumber)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,CheckDigit)}")
        sb.AppendLine("{%GET_U(QRコード読み取り1,1,Dpi)}")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Passes the current category so the list is rebuilt for it.
    ''' </summary>
    Private Sub lstCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCategory.SelectedIndexChanged
        AddMacroList(lstCategory.SelectedItem)
    End Sub

    ''' <summary>
    ''' Search text changes re-run the same rebuild with the current category, so the filter and the
    ''' category are applied together.
    ''' </summary>
    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        AddMacroList(lstCategory.SelectedItem)
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) _
    Handles btnSelect.Click, lstMacro.MouseDoubleClick
        Try
            mDialogResult = enumDialogResult.OK
            ' With no item selected the dialog still reports OK, but with an empty Result.
            If lstMacro.SelectedIndex <> -1 Then
                ' The list item's Key looks up the mMacroList entry, and its element at index 2 is
                ' the macro text returned.
                mResult = mMacroList(CType(lstMacro.Items(lstMacro.SelectedIndex), KeyValuePair(Of String, String)).Key)(2)
            Else
                mResult = ""
            End If
            ' Settings are saved only on this path; Cancel hides without saving.
            SaveFormSetting()
            ' Hide keeps the instance alive so the caller can still read Result and
            ' MyDialogResult.
            Hide()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        mDialogResult = enumDialogResult.Cancel
        Hide()
    End Sub

    ''' <summary>
    ''' Enter reuses the Select logic; passing Nothing is harmless because btnSelect_Click ignores
    ''' its arguments.
    ''' </summary>
    Private Sub lstMacro_KeyUp(sender As Object, e As KeyEventArgs) Handles lstMacro.KeyUp
        If e.KeyCode = Keys.Enter Then
            btnSelect_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub CreateMacroSelectorContext()
        Dim menuClick As New BaseContextMenuClass.dClick(AddressOf MacroSelectorContextMenu_Click)
        mMacroSelectorContextMenu = New AppMacroSelectorMenuClass(Me)
        With mMacroSelectorContextMenu
            ' Clears existing items before adding the macro-list entries so they are not
            ' duplicated.
            .MenuItemClear()
            .AddCustomMenuOfMacroList(menuClick)
        End With
    End Sub

    Private Sub MacroSelectorContextMenu_Click(sender As Object, e As EventArgs)

        Try
            ' Late-bound access to Tag; the menu item's tag decides the action.
            Select Case sender.tag
                Case "CopyMessage"
                    ' Copies the same text Select would return; with no selection the index lookup
                    ' throws and ErrorMessage reports it.
                    Clipboard.SetText(mMacroList(CType(lstMacro.Items(lstMacro.SelectedIndex), KeyValuePair(Of String, String)).Key)(2))
            End Select
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub lstMacro_MouseUp(sender As Object, e As MouseEventArgs) Handles lstMacro.MouseUp
        Try
            If e.Button = MouseButtons.Right Then
                Dim i As Integer
                ' IndexFromPoint returns -1 when the click is not over an item, so the menu only
                ' opens over an item.
                i = lstMacro.IndexFromPoint(e.Location)
                If i >= 0 Then
                    ' Clearing first leaves exactly one item selected, the one under the cursor,
                    ' which the copy action then reads.
                    lstMacro.ClearSelected()
                    lstMacro.SelectedIndex = i
                    CreateMacroSelectorContext()
                    mMacroSelectorContextMenu.ContextMenuStrip.Show(lstMacro,
                        New Point(e.X, e.Y))
                End If
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
End Class
