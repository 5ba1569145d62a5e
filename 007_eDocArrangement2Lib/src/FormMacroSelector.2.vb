' Builds the macro picker window: a category list, a macro list filtered by category and by a
' search box, and the saved window layout. On load, AddMacroListDynamic removes the categories it
' rebuilds from the shared macro list mMacroList. It then appends entries taken from the settings
' tree and the current node: global data keys, sequential-number settings, and QR, OCR and
' annotation batch names. AddCategory fills the category list, and AddMacroList binds the entries
' of one category to lstMacro, keyed by their position in mMacroList. Each entry is a list of
' strings: element 0 is the category, element 1 is the display text that is shown and searched,
' and element 2 is the macro text alone.
Option Explicit On

Imports System.Text

Partial Public Class FormMacroSelector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Settings tree that AddMacroListDynamic reads for global data keys and the sequential-number
    ''' list. It is dereferenced unconditionally there, so SettingData must be set before the form
    ''' loads.
    ''' </summary>
    Private mSettingData As TreeDBClass
    ''' <summary>
    ''' Owner form whose caption decides whether sequential-number macros are offered. Its Text is
    ''' read unconditionally on load, so it must be set first.
    ''' </summary>
    Private mForm As Form
    ''' <summary>
    ''' Node whose batch and loop-file types are enumerated. It may be left Nothing, and then every
    ''' node-dependent macro is skipped.
    ''' </summary>
    Private mNode As TreeNode

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lstCategory As System.Windows.Forms.ListBox
    Friend WithEvents lstMacro As System.Windows.Forms.ListBox
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Save/load helper for the control layout. It is created on Load and reused by both
    ''' LoadFormSetting and SaveFormSetting.
    ''' </summary>
    Private WithEvents mCtrl As CtrlSaveLoadForTreeDBClass
    ''' <summary>
    ''' Tree helper that enumerates names under a node. It is needed whenever mNode is set or the
    ''' sequential-number branch runs.
    ''' </summary>
    Private WithEvents mTreeCtrl As TreeAndPanelContorlForTreeDBClass

    ''' <summary>
    ''' The four write-only properties only store their value. Callers must set them before the form
    ''' is shown, because the Load handler uses them at once.
    ''' </summary>
    Public WriteOnly Property SettingData As TreeDBClass
        Set(value As TreeDBClass)
            mSettingData = value
        End Set
    End Property
    Public WriteOnly Property Form As Form
        Set(value As Form)
            mForm = value
        End Set
    End Property
    Public WriteOnly Property TreeCtrl As TreeAndPanelContorlForTreeDBClass
        Set(value As TreeAndPanelContorlForTreeDBClass)
            mTreeCtrl = value
        End Set
    End Property
    Public WriteOnly Property Node As TreeNode
        Set(value As TreeNode)
            mNode = value
        End Set
    End Property


    Private Sub FormMacroSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Created first because LoadFormSetting reuses this instance in place of the one it builds
        ' itself.
        mCtrl = New CtrlSaveLoadForTreeDBClass(Me)

        ' Macro entries are rebuilt before the categories are added, so the list is already
        ' complete when the first category is selected.
        AddMacroListDynamic()
        AddCategory()

        ' A failure while restoring the saved layout is reported through ErrorMessage and does not
        ' stop the window from opening.
        Try
            LoadFormSetting()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Each category name must equal element 0 of the matching entries exactly, because
    ''' AddMacroList compares them with =. The first item is the one AddMacroList treats as matching
    ''' every entry, and it is preselected.
    ''' </summary>
    Private Sub AddCategory()

        With lstCategory
            .Items.Add("全て")
            .Items.Add("日付書式")
            .Items.Add("処理中ファイル書式")
            .Items.Add("状態取得書式")
            .Items.Add("グローバルデータ書式")
            .Items.Add("ローカルデータ書式")
            .Items.Add("設定フォルダデータ書式")
            .Items.Add("ユーザーデータ書式")
            .Items.Add("QRコード読み取り文字")
            .Items.Add("OCR読み取り文字")
            .Items.Add("DWアノテーション取得文字")
            .Items.Add("連番")
            .Items.Add("文字列書式")
            .Items.Add("数学書式")
            .Items.Add("制御書式")
            .Items.Add("ファイルシステム書式")
            .Items.Add("テキストファイル書式")
            .Items.Add("データベース書式")
            .Items.Add("プロセス書式")
            .Items.Add("Web書式")
            .Items.Add("DocuWorks書式")
            .Items.Add("DocuWorks書式 (アノテーション関連)")
            .Items.Add("PDF書式")
            .Items.Add("Excel書式")
            .Items.Add("画像処理書式")
            .Items.Add("AI書式")
            .Items.Add("その他の書式")

            .SelectedItem = "全て"
        End With
    End Sub


    ''' <summary>
    ''' Rebuilds the entries whose content depends on the current settings and node. Each appended
    ''' entry holds the category, the display text with the macro, and the macro alone.
    ''' </summary>
    Private Sub AddMacroListDynamic()
        Dim lMacro As List(Of String)
        Dim lMacroName As Generic.Dictionary(Of String, Boolean)

        lMacro = New List(Of String)
        lMacroName = New Generic.Dictionary(Of String, Boolean)

        ' Every category filled below is listed here. If mMacroList keeps its entries between
        ' runs, a category filled below but missing from this dictionary would gain a second copy
        ' of its entries on each run.
        lMacroName("グローバルデータ書式") = True
        lMacroName("連番") = True
        lMacroName("QRコード読み取り文字") = True
        lMacroName("OCR読み取り文字") = True
        lMacroName("DWアノテーション取得文字") = True
        ' Removes the entries of these categories first, so the entries appended below replace the
        ' earlier ones instead of piling up.
        RemoveCategoryFromMacroList(lMacroName)


        ' Global data macros are offered only when Home\HomeType exists. Each key under
        ' livGlobalDataList\ListViewItem yields two entries.
        If mSettingData.Exists("Home") Then
            With mSettingData.Thread("Home")
                If .Exists("HomeType") Then


                    With .Thread("HomeType")
                        'グローバルデータ項目 前半
                        With .Thread("livGlobalDataList").Thread("ListViewItem")

                            ' The first pass uses the long form: a key Total gives
                            ' {%GET_GLOBAL_DATA(Total)}. The second loop adds {%GET_G(Total)} for
                            ' the same keys, so all long forms come before all short forms.
                            For Each lTag In .Keys()
                                lMacro = New Generic.List(Of String)
                                lMacro.Add("グローバルデータ書式")
                                lMacro.Add(String.Concat("グローバルデータ取得 {%GET_GLOBAL_DATA(", lTag, ")}"))
                                lMacro.Add(String.Concat("{%GET_GLOBAL_DATA(", lTag, ")}"))
                                mMacroList.Add(lMacro)
                            Next

                            For Each lTag In .Keys()
                                lMacro = New Generic.List(Of String)
                                lMacro.Add("グローバルデータ書式")
                                lMacro.Add(String.Concat("グローバルデータ取得 {%GET_G(", lTag, ")}"))
                                lMacro.Add(String.Concat("{%GET_G(", lTag, ")}"))
                                mMacroList.Add(lMacro)
                            Next

                        End With


                    End With


                End If
            End With
        End If


        Dim lSeqNoNameList As ArrayList
        Dim lLoopFileTypeNameList As ArrayList
        lSeqNoNameList = New ArrayList
        Dim lLoopFileTypeName As String
        Dim lSeqNoName As String

        ' Sequential-number macros appear only when the owner caption equals the settings window
        ' title exactly and the \Home\SequentialNumberList\ path exists. Otherwise nothing in this
        ' block is added, not even the generic templates.
        If mForm.Text = "eDocArrangement2 設定" AndAlso mSettingData.ExistsOfPath("\Home\SequentialNumberList\") Then
          ' Collects into lSeqNoNameList the names of the SequentialNumberType nodes below the
          ' list node. If none are found, the generic templates are still added.
          mTreeCtrl.FindTagEnumerateNamesFromTopToDown("SequentialNumberType", mTreeCtrl.GetNode("\Home\SequentialNumberList"), lSeqNoNameList)
          '連番取得取得
          lMacro = New Generic.List(Of String)
          lMacro.Add("連番")
          lMacro.Add("連番取得とカウントアップ {%GET_SEQ_NO_AND_COUNT_UP(連番設定名[,リセット判定日時処理名])}")
          lMacro.Add("{%GET_SEQ_NO_AND_COUNT_UP(連番設定名[,リセット判定日時処理名])}")
          mMacroList.Add(lMacro)

          ' The per-name GET_SEQ_NO_AND_COUNT_UP entries depend on this Home check. The
          ' GET_LAST_SEQ_NO entries below do not.
          If mSettingData.Exists("Home") Then
            lLoopFileTypeNameList = New ArrayList

            ' Loop file types come from mNode. Without a node this list stays empty, and only the
            ' single-argument entry per setting name is added.
            If mNode IsNot Nothing Then
              mTreeCtrl.FindTagEnumerateNames("LoopFileType", mNode, lLoopFileTypeNameList)
            End If

            '連番取得取得 (連番設定名指定)
            For Each lSeqNoName In lSeqNoNameList
              ' For each setting name, one entry takes just the name, followed by one entry per
              ' loop file type. With 2 names and 3 types this gives 2 + 6 = 8 entries, grouped
              ' name by name.
              lMacro = New Generic.List(Of String)
              lMacro.Add("連番")
              lMacro.Add("連番取得とカウントアップ {%GET_SEQ_NO_AND_COUNT_UP(" & lSeqNoName & ")}")
              lMacro.Add("{%GET_SEQ_NO_AND_COUNT_UP(" & lSeqNoName & ")}")
              mMacroList.Add(lMacro)

              '連番取得取得 (連番設定名、処理中ファイル種別名指定)
              For Each lLoopFileTypeName In lLoopFileTypeNameList
                lMacro = New Generic.List(Of String)
                lMacro.Add("連番")
                lMacro.Add("連番取得とカウントアップ {%GET_SEQ_NO_AND_COUNT_UP(" & lSeqNoName & "," & lLoopFileTypeName & ")}")
                lMacro.Add("{%GET_SEQ_NO_AND_COUNT_UP(" & lSeqNoName & "," & lLoopFileTypeName & ")}")
                mMacroList.Add(lMacro)
              Next
            Next
          End If

          '最後の連番取得
          lMacro = New Generic.List(Of String)
          ' The generic template with a placeholder argument comes first, then one concrete entry
          ' for each collected setting name.
          lMacro.Add("連番")
          lMacro.Add("最後の連番取得 {%GET_LAST_SEQ_NO(連番設定名)}")
          lMacro.Add("{%GET_LAST_SEQ_NO(連番設定名)}")
          mMacroList.Add(lMacro)
          For Each lSeqNoName In lSeqNoNameList
            lMacro = New Generic.List(Of String)
            lMacro.Add("連番")
            lMacro.Add("最後の連番取得 {%GET_LAST_SEQ_NO(" & lSeqNoName & ")}")
            lMacro.Add("{%GET_LAST_SEQ_NO(" & lSeqNoName & ")}")
            mMacroList.Add(lMacro)
          Next

          '連番設定存在チェック
          mMacroList.Add(New Generic.List(Of String) From {"連番", "連番設定存在チェック {%EXISTS_SEQ_NO_SETTING(連番設定名)}",
                         "{%EXISTS_SEQ_NO_SETTING(連番設定名)}"})

          '連番最終リセット日取得
          mMacroList.Add(New Generic.List(Of String) From {"連番", "連番最終リセット日取得 {%GET_SEQ_NO_LAST_RESET_DATE(連番設定名)}",
                         "{%GET_SEQ_NO_LAST_RESET_DATE(連番設定名)}"})

          '連番初期化
          mMacroList.Add(New Generic.List(Of String) From {"連番", "連番初期化 {%RESET_SEQ_NO(連番設定名[,番号])}",
                         "{%RESET_SEQ_NO(連番設定名[,番号])}"})


          '連番設定作成
          mMacroList.Add(New Generic.List(Of String) From {"連番", "連番設定作成 {%CREATE_SEQ_NO_SETTING(連番設定名[,基本項目ユーザーデータ名][,リセット項目ユーザーデータ名])}",
                         "#連番設定 基本項目" & vbCrLf &
                         "{%SET_U(基本,番号,1)}" & vbCrLf &
                         "{%SET_U(基本,増分,1)}" & vbCrLf &
                         "{%SET_U(基本,初期値,1)}" & vbCrLf &
                         "{%SET_U(基本,上限値,)}" & vbCrLf &
                         "{%SET_U(基本,桁数,5)}" & vbCrLf &
                         "{%SET_U(基本,連番共有ファイル,C:\eDocArrangement\連番管理\連番.db)}" & vbCrLf & vbCrLf &
                         "#毎年リセット" & vbCrLf &
                         "{%SET_U(リセット,1,単位,年毎)}" & vbCrLf &
                         "{%SET_U(リセット,1,タイミング,1月)}" & vbCrLf & vbCrLf &
                         "{%SET_U(リセット,最終リセット日,)}" & vbCrLf & vbCrLf &
                         "{%CREATE_SEQ_NO_SETTING(製造番号_A001,基本,リセット)}" & vbCrLf & vbCrLf &
                         "----------------------------------------------------------------" & vbCrLf &
                         "以下、リセットの指定例" & vbCrLf & vbCrLf &
                         "#毎月1日" & vbCrLf &
                         "{%SET_U(リセット,1,単位,月毎)}" & vbCrLf &
                         "{%SET_U(リセット,1,タイミング,1)}" & vbCrLf & vbCrLf &
                         "#毎日" & vbCrLf &
                         "{%SET_U(リセット,1,単位,日毎)}" & vbCrLf & vbCrLf &
                         "#2023/08/01" & vbCrLf &
                         "{%SET_U(リセット,1,単位,指定日)}" & vbCrLf &
                         "{%SET_U(リセット,1,タイミング,2023/08/01)}"
                         })

          '連番設定削除
          mMacroList.Add(New Generic.List(Of String) From {"連番", "連番設定削除 {%DELETE_SEQ_NO_SETTING(連番設定名)}",
                         "{%DELETE_SEQ_NO_SETTING(連番設定名)}"})

          '連番設定ファイル設定
          mMacroList.Add(New Generic.List(Of String) From {"連番", "連番設定ファイル設定 {%SET_SEQ_NO_SETTING_FILE([連番設定ファイル名])}",
                         "{%SET_SEQ_NO_SETTING_FILE([連番設定ファイル名])}"})

          '連番設定リスト取得
          mMacroList.Add(New Generic.List(Of String) From {"連番", "連番設定リスト取得 {%GET_SEQ_NO_SETTING_LIST(格納用ユーザーデータ)}",
                         "{%GET_SEQ_NO_SETTING_LIST(格納用ユーザーデータ)}"})

          '連番設定取得
          mMacroList.Add(New Generic.List(Of String) From {"連番", "連番設定取得 {%GET_SEQ_NO_SETTING(連番設定(基本)格納用ユーザーデータ[,連番設定(リセット)格納用ユーザーデータ][,連番設定名])}",
                         "{%GET_SEQ_NO_SETTING(連番設定(基本)格納用ユーザーデータ[,連番設定(リセット)格納用ユーザーデータ][,連番設定名])}"})
        End If


        ' The blocks below share one pattern. GetTextListMatchesTag returns a list of names for
        ' the BatchType tag and a type tag under mNode, and each name becomes a GET_U macro, e.g.
        ' a name Q1 gives {%GET_U(Q1,1,Data)}.
        If mNode IsNot Nothing Then
          Dim lDecodeQrTypeNameList As Generic.List(Of String)
          lDecodeQrTypeNameList = mTreeCtrl.GetTextListMatchesTag("BatchType", mNode, "DecodeQrType")
          If lDecodeQrTypeNameList.Count > 0 Then
            For Each lDecodeQrTypeName In lDecodeQrTypeNameList
              lMacro = New Generic.List(Of String)
              lMacro.Add("QRコード読み取り文字")
              lMacro.Add("QRコード読み取り文字取得 {%GET_U(" & lDecodeQrTypeName & ",1,Data)}")
              lMacro.Add("{%GET_U(" & lDecodeQrTypeName & ",1,Data)}")
              mMacroList.Add(lMacro)
            Next
          End If

        End If

        If mNode IsNot Nothing Then
          Dim lDecodeQr2TypeNameList As Generic.List(Of String)
          ' The second QR variant reads the Text field instead of Data, under the same category.
          lDecodeQr2TypeNameList = mTreeCtrl.GetTextListMatchesTag("BatchType", mNode, "DecodeQr2Type")
          If lDecodeQr2TypeNameList.Count > 0 Then
            For Each lDecodeQr2TypeName In lDecodeQr2TypeNameList
              lMacro = New Generic.List(Of String)
              lMacro.Add("QRコード読み取り文字")
              lMacro.Add("QRコード読み取り(v2)文字取得 {%GET_U(" & lDecodeQr2TypeName & ",1,Text)}")
              lMacro.Add("{%GET_U(" & lDecodeQr2TypeName & ",1,Text)}")
              mMacroList.Add(lMacro)
            Next
          End If
        End If

        If mNode IsNot Nothing Then
          Dim lOcrTypeNameList As Generic.List(Of String)
          lOcrTypeNameList = mTreeCtrl.GetTextListMatchesTag("BatchType", mNode, "OcrType")
          If lOcrTypeNameList.Count > 0 Then
            ' Each OCR name yields two entries, {%GET_U(name,1)} and the global-match form
            ' {%GET_U(name,1,1)}.
            For Each lOcrTypeName In lOcrTypeNameList
              lMacro = New Generic.List(Of String)
              lMacro.Add("OCR読み取り文字")
              lMacro.Add("OCR読み取り文字取得 {%GET_U(" & lOcrTypeName & ",1)}")
              lMacro.Add("{%GET_U(" & lOcrTypeName & ",1)}")
              mMacroList.Add(lMacro)

              lMacro = New Generic.List(Of String)
              lMacro.Add("OCR読み取り文字")
              lMacro.Add("OCR読み取り文字取得(グローバルマッチの場合) {%GET_U(" & lOcrTypeName & ",1,1)}")
              lMacro.Add("{%GET_U(" & lOcrTypeName & ",1,1)}")
              mMacroList.Add(lMacro)
            Next
          End If
        End If

        'DWアノテーション文字列 DocuWorksBatchType XdwGetAnnotationType
        If mNode IsNot Nothing Then
          Dim lDwAnnotationCollectionTypeNameList As Generic.List(Of String)
          ' Each annotation batch name yields one entry that reads its Text field, under the
          ' annotation category.
          lDwAnnotationCollectionTypeNameList = mTreeCtrl.GetTextListMatchesTag("BatchType", mNode, "XdwGetAnnotationType")
          If lDwAnnotationCollectionTypeNameList.Count > 0 Then
            For Each lxdwGetAnnotationTypeName In lDwAnnotationCollectionTypeNameList
              lMacro = New Generic.List(Of String)
              lMacro.Add("DWアノテーション取得文字")
              lMacro.Add("DWアノテーション取得文字 {%GET_U(" & lxdwGetAnnotationTypeName & ",1,Text)}")
              lMacro.Add("{%GET_U(" & lxdwGetAnnotationTypeName & ",1,Text)}")
              mMacroList.Add(lMacro)

            Next
          End If
        End If

    End Sub

    ''' <summary>
    ''' Walks from the end so that RemoveAt does not shift the indices still to be visited. Walking
    ''' forward would skip the entry after each removal. Entries are matched on element 0, the
    ''' category.
    ''' </summary>
    Private Sub RemoveCategoryFromMacroList(aName As Generic.Dictionary(Of String, Boolean))
      Dim i As Integer

      For i = mMacroList.Count - 1 To 0 Step -1
        If aName.ContainsKey(mMacroList(i)(0)) Then
          mMacroList.RemoveAt(i)
        End If
      Next
    End Sub


    ''' <summary>
    ''' Rebuilds lstMacro for one category and also filters by txtSearch, using a case-insensitive
    ''' ordinal substring match on the display text. An empty search keeps every entry of the
    ''' category.
    ''' </summary>
    Private Sub AddMacroList(aCategory As String)
      Dim lmacrolist As System.ComponentModel.BindingList(Of Generic.KeyValuePair(Of String, String))
      Dim lIdx As Integer

      ' A fresh BindingList is built on each call, so the previous filter result is discarded.
      lmacrolist = New System.ComponentModel.BindingList(Of Generic.KeyValuePair(Of String, String))
      lIdx = 0

      ' lIdx counts every entry, shown or not, so each Key is that entry's position in mMacroList.
      ' If only the third entry matches, the list shows one item with Key "2".
      For Each lMacro In mMacroList
        ' The all category skips the category test. Both branches apply the same search filter.
        If aCategory = "全て" Then
          If txtSearch.Text.Length = 0 Then
            lmacrolist.Add(New Generic.KeyValuePair(Of String, String)(CStr(lIdx), lMacro(1)))
          Else
            If lMacro(1).IndexOf(txtSearch.Text, StringComparison.OrdinalIgnoreCase) <> -1 Then
              lmacrolist.Add(New Generic.KeyValuePair(Of String, String)(CStr(lIdx), lMacro(1)))
            End If
          End If

        ElseIf aCategory = lMacro(0) Then
          If txtSearch.Text.Length = 0 Then
            lmacrolist.Add(New Generic.KeyValuePair(Of String, String)(CStr(lIdx), lMacro(1)))
          Else
            If lMacro(1).IndexOf(txtSearch.Text, StringComparison.OrdinalIgnoreCase) <> -1 Then
              lmacrolist.Add(New Generic.KeyValuePair(Of String, String)(CStr(lIdx), lMacro(1)))
            End If
          End If
        End If

        lIdx += 1

      Next

      With lstMacro
        ' Unbinds first so that DisplayMember and ValueMember are set before the new source is
        ' attached.
        .DataSource = Nothing
        .DisplayMember = "Value"
        .ValueMember = "Key"
        .DataSource = lmacrolist
      End With


    End Sub

    ''' <summary>
    ''' Writes the layout state of the form, SplitContainer1 and lstCategory to gConfigInfo inside a
    ''' transaction and commits after Save.
    ''' </summary>
    Private Sub SaveFormSetting()
      Dim lCtrlSl As CtrlSaveLoadForTreeDBClass
      Dim lGroup As CtrlSaveLoadGroupClass

      lCtrlSl = New CtrlSaveLoadForTreeDBClass(Me)
      ' The name is forced because it serves both as the group key and as the key the settings are
      ' stored under. LoadFormSetting must use the same value to find them.
      Me.Name = "MacroSelectorForm"
      lCtrlSl = mCtrl


      ' Registers the controls that belong to this group. The list must match the one in
      ' LoadFormSetting so that saved values return to the same controls.
      lGroup = lCtrlSl.Group(Me.Name)
      lGroup.AddControlName(Me.Name)
      lGroup.AddControlName("SplitContainer1")
      lGroup.AddControlName("lstCategory")


      gConfigInfo.BeginTransaction()
      lCtrlSl.Save(gConfigInfo, Me.Name, Me.Controls)
      gConfigInfo.Commit()


    End Sub

    ''' <summary>
    ''' Mirror of SaveFormSetting: it uses the same name, group and controls, and reads without a
    ''' transaction.
    ''' </summary>
    Private Sub LoadFormSetting()
      Dim lCtrlSl As CtrlSaveLoadForTreeDBClass
      Dim lGroup As CtrlSaveLoadGroupClass

      lCtrlSl = New CtrlSaveLoadForTreeDBClass(Me)
      Me.Name = "MacroSelectorForm"
      lCtrlSl = mCtrl

      lGroup = lCtrlSl.Group(Me.Name)
      lGroup.AddControlName(Me.Name)
      lGroup.AddControlName("SplitContainer1")
      lGroup.AddControlName("lstCategory")


      ' Called from Load inside a Try, so an exception here is shown through ErrorMessage.
      lCtrlSl.Load(gConfigInfo, Me.Name, Me.Controls)


    End Sub

    Private Sub FormMacroSelector_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' Shows the exception message, a blank line and the stack trace in an exclamation box.
    ''' </summary>
    Public Sub ErrorMessage(ByVal ex As Exception)
      MsgBox(ex.Message & Environment.NewLine & Environment.NewLine & ex.StackTrace.ToString(), MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>
    ''' Returns a block of GET_U lines, one per DocInfo field, with every line ending in CRLF, the
    ''' last one included.
    ''' </summary>
    Private Shared Function GetMacroStringOfGetDocumentInfo() As String
      Dim XDWGetDocumentInfoMacro As String

      XDWGetDocumentInfoMacro =
      "{%GET_U(DocInfo,Pages)}" & vbCrLf &
      "{%GET_U(DocInfo,Version)}" & vbCrLf &
      "{%GET_U(DocInfo,OriginalData)}" & vbCrLf &
      "{%GET_U(DocInfo,DocType)}" & vbCrLf &
      "{%GET_U(DocInfo,Permission)}" & vbCrLf &
      "{%GET_U(DocInfo,ShowAnnotations)}" & vbCrLf &
      "{%GET_U(DocInfo,Documents)}" & vbCrLf &
      "{%GET_U(DocInfo,BinderColor)}" & vbCrLf &
      "{%GET_U(DocInfo,BinderSize)}" & vbCrLf

      Return XDWGetDocumentInfoMacro

    End Function

    ''' <summary>
    ''' Binder form of the document-info block. Every line carries the index 1 before the field
    ''' name, DocumentName is added first, and SerialPageNumber at the end is the only field with a
    ''' further argument.
    ''' </summary>
    Private Shared Function GetMacroStringOfGetDocumentInfoInBinder() As String
      Dim XDWGetDocumentInfoMacro As New StringBuilder()


      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,DocumentName)}" & vbCrLf)
      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,Pages)}" & vbCrLf)
      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,Version)}" & vbCrLf)
      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,OriginalData)}" & vbCrLf)
      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,DocType)}" & vbCrLf)
      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,Permission)}" & vbCrLf)
      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,ShowAnnotations)}" & vbCrLf)
      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,Documents)}" & vbCrLf)
      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,BinderColor)}" & vbCrLf)
      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,BinderSize)}" & vbCrLf)

      XDWGetDocumentInfoMacro.Append("{%GET_U(DocInfo,1,SerialPageNumber,1)}" & vbCrLf)
      Return XDWGetDocumentInfoMacro.ToString()

    End Function


    ''' <summary>
    ''' Page-info block of GET_U lines, one per field, each ending in CRLF.
    ''' </summary>
    Private Shared Function GetMacroStringOfGetPageInfo() As String
      Dim lStr As String

      lStr =
      "{%GET_U(PageInfo,Width)}" & vbCrLf &
      "{%GET_U(PageInfo,Height)}" & vbCrLf &
      "{%GET_U(PageInfo,PageType)}" & vbCrLf &
      "{%GET_U(PageInfo,HorRes)}" & vbCrLf &
      "{%GET_U(PageInfo,VerRes)}" & vbCrLf &
      "{%GET_U(PageInfo,CompressType)}" & vbCrLf &
      "{%GET_U(PageInfo,Annotations)}" & vbCrLf &
      "{%GET_U(PageInfo,Degree)}" & vbCrLf &
      "{%GET_U(PageInfo,OrgWidth)}" & vbCrLf &
      "{%GET_U(PageInfo,OrgHeight)}" & vbCrLf &
      "{%GET_U(PageInfo,OrgHorRes)}" & vbCrLf &
      "{%GET_U(PageInfo,OrgVerRes)}" & vbCrLf &
      "{%GET_U(PageInfo,ImageWidth)}" & vbCrLf &
      "{%GET_U(PageInfo,ImageHeight)}" & vbCrLf

      Return lStr
    End Function

    ''' <summary>
    ''' Two-line block that reads the page color fields.
    ''' </summary>
    Private Shared Function GetMacroStringOfGetPageColorInfo() As String
      Dim lStr As String
      lStr =
      "{%GET_U(PageColorInfo,Color)}" & vbCrLf &
      "{%GET_U(PageColorInfo,ImageDepth)}" & vbCrLf
      Return lStr
    End Function

    ''' <summary>
    ''' Builds a template of SET_U lines for text annotation attributes, each ending with
    ''' Environment.NewLine through AppendLine. Values joined by | list the alternatives for an
    ''' attribute, and single values are defaults, such as 12 for FontSize.
    ''' </summary>
    Private Shared Function GetMacroStringOfSetTextAnnotationAttribute() As String
      Dim lSb As StringBuilder
      lSb = New StringBuilder

      lSb.AppendLine("{%SET_U(TextAnnoSet,Text,テキスト)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,HorPos,0)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,VerPos,0)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,FontName,ＭＳ 明朝)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,FontStyle,無し|イタリック|ボールド|下線|打ち消し線)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,FontSize,12)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,ForeColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,BackColor,無し|黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,WordWrap,折り返さない|折り返す)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,TextDirection,横書き|縦書き)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,TextOrientation,0)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,LineSpace,10)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,TextSpacing,0)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,TextTopMargin,17)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,TextLeftMargin,17)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,TextBottomMargin,17)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,TextRightMargin,17)}")
      lSb.AppendLine("{%SET_U(TextAnnoSet,TextAutoResizeHeight,する|しない)}")
      Return lSb.ToString()

    End Function

    ''' <summary>
    ''' DateStampAnnoSet template in the same style. Fields such as TopField or StampDate end with
    ''' an empty value after the comma, so they carry no default.
    ''' </summary>
    Private Shared Function GetMacroStringOfSetDateStampAnnotationAttribute() As String
      Dim lSb As StringBuilder
      lSb = New StringBuilder

      lSb.AppendLine("{%SET_U(DateStampAnnoSet,HorPos,0)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,VerPos,0)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,Width,50)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,BorderColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")

      lSb.AppendLine("{%SET_U(DateStampAnnoSet,TopField,)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,BottomField,)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,DateStyle,自動|手動)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,BasisYearStyle,する|しない)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,BasisYear,)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,DateField_FirstChar,)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,YearField,)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,MonthField,)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,DayField,)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,DateFormat,yy.mm.dd|yy.m.d|dd.mmm.yy|dd.mmm.yyyy)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,DateOrder,年月日|日月年)}")
      lSb.AppendLine("{%SET_U(DateStampAnnoSet,StampDate,)}")

      Return lSb.ToString()

    End Function

    ''' <summary>
    ''' FusenAnnoSet template: position and size default to 0, and FillColorFusen and AutoResize
    ''' list their choices.
    ''' </summary>
    Private Shared Function GetMacroStringOfSetFusenAnnotationAttribute() As String
      Dim lSb As StringBuilder
      lSb = New StringBuilder

      lSb.AppendLine("{%SET_U(FusenAnnoSet,HorPos,0)}")
      lSb.AppendLine("{%SET_U(FusenAnnoSet,VerPos,0)}")
      lSb.AppendLine("{%SET_U(FusenAnnoSet,Width,0)}")
      lSb.AppendLine("{%SET_U(FusenAnnoSet,Height,0)}")
      lSb.AppendLine("{%SET_U(FusenAnnoSet,FillColorFusen,赤|青|黄|緑|淡赤|淡青|淡黄|淡緑|白)}")
      lSb.AppendLine("{%SET_U(FusenAnnoSet,AutoResize,する|しない)}")
      Return lSb.ToString()

    End Function

    ''' <summary>
    ''' RectAnnoSet template. Its attributes and defaults are the same as those of the ArcAnnoSet
    ''' template below; only the prefix differs.
    ''' </summary>
    Private Shared Function GetMacroStringOfSetRectAnnotationAttribute() As String
      Dim lSb As StringBuilder
      lSb = New StringBuilder

      lSb.AppendLine("{%SET_U(RectAnnoSet,HorPos,0)}")
      lSb.AppendLine("{%SET_U(RectAnnoSet,VerPos,0)}")
      lSb.AppendLine("{%SET_U(RectAnnoSet,Width,10)}")
      lSb.AppendLine("{%SET_U(RectAnnoSet,Height,10)}")
      lSb.AppendLine("{%SET_U(RectAnnoSet,BorderStyle,する|しない)}")
      lSb.AppendLine("{%SET_U(RectAnnoSet,BorderWidth,1)}")
      lSb.AppendLine("{%SET_U(RectAnnoSet,BorderColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
      lSb.AppendLine("{%SET_U(RectAnnoSet,FillStyle,する|しない)}")
      lSb.AppendLine("{%SET_U(RectAnnoSet,FillColor,無し|黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
      lSb.AppendLine("{%SET_U(RectAnnoSet,FillTransparent,する|しない)}")
      Return lSb.ToString()

    End Function

    ''' <summary>
    ''' ArcAnnoSet template, the same as the RectAnnoSet one in attributes and defaults.
    ''' </summary>
    Private Shared Function GetMacroStringOfSetArcAnnotationAttribute() As String
      Dim lSb As StringBuilder
      lSb = New StringBuilder

      lSb.AppendLine("{%SET_U(ArcAnnoSet,HorPos,0)}")
      lSb.AppendLine("{%SET_U(ArcAnnoSet,VerPos,0)}")
      lSb.AppendLine("{%SET_U(ArcAnnoSet,Width,10)}")
      lSb.AppendLine("{%SET_U(ArcAnnoSet,Height,10)}")
      lSb.AppendLine("{%SET_U(ArcAnnoSet,BorderStyle,する|しない)}")
      lSb.AppendLine("{%SET_U(ArcAnnoSet,BorderWidth,1)}")
      lSb.AppendLine("{%SET_U(ArcAnnoSet,BorderColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
      lSb.AppendLine("{%SET_U(ArcAnnoSet,FillStyle,する|しない)}")
      lSb.AppendLine("{%SET_U(ArcAnnoSet,FillColor,無し|黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
      lSb.AppendLine("{%SET_U(ArcAnnoSet,FillTransparent,する|しない)}")
      Return lSb.ToString()

    End Function

    ''' <summary>
    ''' LineAnnoSet template: a start position plus HorVec and VerVec offsets in place of width and
    ''' height, with choice lists for arrowheads and line type.
    ''' </summary>
    Private Shared Function GetMacroStringOfSetLineAnnotationAttribute() As String
      Dim lSb As StringBuilder
      lSb = New StringBuilder

      lSb.AppendLine("{%SET_U(LineAnnoSet,HorPos,0)}")
      lSb.AppendLine("{%SET_U(LineAnnoSet,VerPos,0)}")
      lSb.AppendLine("{%SET_U(LineAnnoSet,HorVec,10)}")
      lSb.AppendLine("{%SET_U(LineAnnoSet,VerVec,10)}")
      lSb.AppendLine("{%SET_U(LineAnnoSet,BorderWidth,1)}")
      lSb.AppendLine("{%SET_U(LineAnnoSet,BorderColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
      lSb.AppendLine("{%SET_U(LineAnnoSet,BorderTransparent,する|しない)}")
      lSb.AppendLine("{%SET_U(LineAnnoSet,ArrowheadType,なし|始点のみ|終点のみ|両方)}")
      lSb.AppendLine("{%SET_U(LineAnnoSet,ArrowheadStyle,広いかさ|かさ|塗りつぶし)}")
      lSb.AppendLine("{%SET_U(LineAnnoSet,BorderType,実線|点線|破線|一点鎖線|二重線)}")

      Return lSb.ToString()

    End Function

End Class
