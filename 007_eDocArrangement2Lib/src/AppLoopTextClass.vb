' Runs the nested processing steps once for each line of a text source, found in mData under the
' name chosen in the loop settings. Exec reads the header line, data start line and split-count
' settings, then walks the reader line by line, with mLoopCount as the 1-based line number. On the
' header line of a CSV or TSV source it builds a map from column name to column number and stores
' it in mData. From the data start line on, it can apply skip rules through SkipCheck and
' SkipCheckSub before calling ExcProc for the child steps. A progress bar entry is pushed on entry
' and popped in the outer Finally.
Option Explicit On

Imports System.Printing
Imports System.Windows.Forms
Imports System.IO.Compression
Imports System.Threading
Imports BelvoRo.Data
Imports BelvoRo.DocuWorks
Imports BelvoRo.Text.Csv
Imports BelvoRo.QrUtility
Imports BelvoRo.Pdf

''' <summary>
''' テキスト行繰り返し処理
''' </summary>
Public Class AppLoopTextClass

    Inherits AppBaseFunctionClass
    Private mFileListAfterEdit As DataClass

    ''' <summary>
    ''' 繰り返し回数を表すカウンタ
    ''' </summary>
    Private mLoopCount As Integer

    ''' <summary>基本のプロセス名</summary>
    Private Const PROC_TYPE As String = "テキストの繰り返し"

    ''' <summary>
    ''' 繰り返し回数をあらわすカウンタのプロパティ(外部参照用)
    ''' </summary>
    Public ReadOnly Property LoopCount As Integer
        Get
            ' mLoopCount is the 1-based number of the line Exec is handling. It advances in the
            ' loop's Finally, so it stays aligned with the reader even when a line fails.
            Return mLoopCount
        End Get
    End Property

    ''' <summary>読み込んだテキスト行数カウンタ</summary>
    Private mCount As Integer

    ''' <summary>テキストの行数
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            ' mCount is set from TextReader.Count at the start of Exec and is also used as the
            ' progress bar maximum.
            Return mCount
        End Get
    End Property

    ''' <summary>
    '''  コンストラクタ。baseクラスのコンストラクタを呼び出す。
    ''' </summary>
    ''' <param name="vAppExec">アプリケーション固有のデータ</param>
    ''' <param name="vBatchKey">バッチのキー</param>
    ''' <param name="vCurrent">ジョブ依頼ファイルの処理番号に対応する実行部分のアクセスチェーン</param>
    ''' <param name="vData">アプリケーションデータ(相対パス)</param>
    ''' <param name="vFileList">アプリケーションデータ(相対パス)</param>
    ''' <param name="vMsg">メッセージコントロール</param>
    ''' <param name="vParent">データ検索の始点となる親テキストのオブジェクト</param>
    ''' <param name="vProcLevel">処理レベル</param>
    Public Sub New(vAppExec As AppExecClass, vBatchKey As String, vCurrent As TreeDBClass,
                       vData As AppDataManagerClass, vFileList As AppFileListClass, vMsg As MessageControlClass, vProcLevel As Integer, vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

    ''' <summary>
    ''' スキップ回数を表す定数
    ''' </summary>
    Private Enum enumQuartProcType
        NONE = 1
        FULL = 2
    End Enum

    ''' <summary>
    ''' テキスト種別の定数
    ''' </summary>
    Private Enum enumTextFileType
        ''' <summary>
        ''' Set in Exec from the cboReadTextFileType selection. Only CSV and TSV get the header map,
        ''' skip rules and split-count check.
        ''' </summary>
        CSV = 1
        TSV = 2
        PLAIN = 3
    End Enum

    ''' <summary>
    ''' テキストの行を繰り返し処理する。
    ''' </summary>
    Public Overrides Sub Exec()
        Dim TextCurrentName As String
        Dim WkReader As SvReader
        Dim TextCurrent As TreeDBClass
        Dim TextReader As AppReadTextClass
        Dim RetProcType As Integer

        Dim nameList As Hashtable

        Dim HeaderCheck As Boolean

        Dim TextFileType As enumTextFileType

        Dim ErrCatchSet As Boolean

        Dim HeaderLineText As Integer
        Dim DataLineText As Integer
        Dim SeparateCheck As Boolean
        Dim SeparateCount As Integer
        Dim SkipItemCount As Integer

        ' The reader, the settings node and the read-text object are all looked up in mData by
        ' this one name, so the source must already be registered there under it.
        TextCurrentName = mCurrent.Thread("cboLoopTextReadTextOpenReference").DataValue("SelectedValue")
        WkReader = mData.GetSvReaderByName(TextCurrentName)
        TextCurrent = mData.GetDataCurrentByName(TextCurrentName)
        TextReader = mData.GetReadTextByName(TextCurrentName)
        nameList = New Hashtable
        HeaderCheck = False
        RetProcType = 0

        HeaderLineText = "0"
        DataLineText = "1"
        SeparateCheck = False
        SeparateCount = 0
        SkipItemCount = 0

        Try
            ' ParseMacro expands the setting. Assigning its result to an Integer raises
            ' InvalidCastException for non-numeric text, which gets its own message. The reader is
            ' closed before each throw because Exec leaves here without reaching the loop.
            HeaderLineText = ParseMacro(TextCurrent.Thread("txtReadTextHeaderLine").DataValue("Text"))
        Catch ex As InvalidCastException
            WkReader.Close()
            Throw New Exception("「" & TextCurrentName & "」で指定されたヘッダ行は数字で指定してください。ヘッダ行=" &
                                 TextCurrent.Thread("txtReadTextHeaderLine").DataValue("Text"))
        Catch ex As Exception
            WkReader.Close()
            Throw New Exception("「" & TextCurrentName & "」で指定されたヘッダ行が正しくありません。" & ex.Message &
                                 "ヘッダ行=" & TextCurrent.Thread("txtReadTextHeaderLine").DataValue("Text"))
        End Try
        Try
            ' Same pattern for the data start line. Lines numbered below it are still read and
            ' counted but never processed.
            DataLineText = ParseMacro(TextCurrent.Thread("txtReadTextDataLine").DataValue("Text"))
        Catch ex As InvalidCastException
            WkReader.Close()
            Throw New Exception("「" & TextCurrentName & "」で指定されたデータ開始行は数字で指定してください。データ開始行=" &
                                 TextCurrent.Thread("txtReadTextDataLine").DataValue("Text"))
        Catch ex As Exception
            WkReader.Close()
            Throw New Exception("「" & TextCurrentName & "」で指定されたデータ開始行が正しくありません。" & ex.Message &
                                 "データ開始行=" & TextCurrent.Thread("txtReadTextDataLine").DataValue("Text"))
        End Try
        Try
            ' Only the exact string "True" turns the split-count check on.
            If TextCurrent.Thread("chkReadTextSeparateCheck").DataValue("Checked") = "True" Then
                SeparateCheck = True
            End If
        Catch ex As Exception
            WkReader.Close()
            Throw New Exception("「" & TextCurrentName & "」で指定された分割数チェックが正しくありません。" & ex.Message)
        End Try
        Try
            ' Compared with each data line's item count, but only when the check is on.
            SeparateCount = ParseMacro(TextCurrent.Thread("txtReadTextSeparateCount").DataValue("Text"))
        Catch ex As InvalidCastException
            WkReader.Close()
            Throw New Exception("「" & TextCurrentName & "」で指定された分割数は数字で指定してください。分割数=" &
                                 TextCurrent.Thread("txtReadTextSeparateCount").DataValue("Text"))
        Catch ex As Exception
            WkReader.Close()
            Throw New Exception("「" & TextCurrentName & "」で指定された分割数が正しくありません。" & ex.Message &
                                 "分割数=" & TextCurrent.Thread("txtReadTextSeparateCount").DataValue("Text"))
        End Try

        ' Each nested loop pushes a bar number one above the current top. An outer loop on bar 1
        ' and an inner loop on bar 2 therefore update separate bars, and Finally pops the entry
        ' again.
        If mMsg.ProgressBarStack.Count = 0 Then
            mMsg.ProgressBarStack.Push(1)
        Else
            mMsg.ProgressBarStack.Push(CInt(mMsg.ProgressBarStack.Peek) + 1)
        End If
        ' The read-text object's line count becomes both Count and the bar maximum.
        mCount = TextReader.Count
        With mMsg.ProgressBarStack
            mMsg.Clear("プログレスバー" & CStr(.Peek))
            mMsg.SetMax("プログレスバー" & CStr(.Peek), mCount)
        End With
        Try
            '読み込むデータのタイプを取得
            With TextCurrent.Thread("cboReadTextFileType")
                ' If no value matches, TextFileType keeps its default 0, which is neither CSV nor
                ' TSV. Every line from the data start on then runs the child steps with no header
                ' map, skip rules or split check.
                If .DataValue("SelectedValue") = "Csv" Then
                    TextFileType = enumTextFileType.CSV
                ElseIf .DataValue("SelectedValue") = "Tab" Then
                    TextFileType = enumTextFileType.TSV
                ElseIf .DataValue("SelectedValue") = "Plain" Then
                    TextFileType = enumTextFileType.PLAIN
                End If
            End With
            ' Number of skip rules. Zero means SkipCheck is never called and RetProcType stays 0.
            SkipItemCount = TextCurrent.Thread("livReadTextSkipList").Thread("ListViewItem").Count
            ' Only "True" enables error catching. The flag is handed to LoopErrProc for every
            ' failed line.
            If mCurrent.Thread("chkLoopTextErrCatch").DataValue("Checked") = "True" Then
                ErrCatchSet = True
            Else
                ErrCatchSet = False
            End If
            '中断条件
            Dim UntilCondition As String = ""
            ' The until condition is optional. An empty string disables it because of the Length
            ' check below.
            If mCurrent.Exists("txtLoopTextUntil") Then
                UntilCondition = mCurrent.Thread("txtLoopTextUntil").DataValue("Text")
            End If
            mLoopCount = 1
            ' Peek returning -1 means no more lines are left to read.
            While WkReader.Peek > -1
                Try
                    '中断条件
                    If UntilCondition.Length > 0 AndAlso ParseMacro(UntilCondition).ToLower = "true" Then
                        mMsg.MessageOut(FormatMessage("繰り返しの中断条件を満たしたため中断しました。"), "正常", "")
                        Exit While
                    End If
                    ' Cancel leaves the sub directly. The outer Finally still sets and pops the
                    ' progress bar entry.
                    If mAppExec.Cancel Then
                        mMsg.MessageOut(FormatMessage("処理をキャンセルしました。"), "SBar", "")
                        mMsg.MessageOut(FormatMessage("ユーザーによりキャンセルされました。"), "エラー", "")
                        WkReader.Close()
                        Exit Sub
                    End If
                    'ヘッダ行・データ開始行の設定チェック
                    Dim itemCount As Integer
                    ' Reading the line moves the reader forward. The GetItem calls on this pass
                    ' see this line's items, and the array length is the split count checked
                    ' below.
                    itemCount = WkReader.ReadLineSv.Length
                    ' A header line of 0 never matches because mLoopCount starts at 1. No name map
                    ' is built then, and column-name skip rules throw. If the header and data
                    ' start lines are the same, that line is also processed as data.
                    If mLoopCount = HeaderLineText Then
                        If TextFileType = enumTextFileType.CSV OrElse TextFileType = enumTextFileType.TSV Then
                            Dim ItemNo As Integer = 1
                            For Each item As String In WkReader.GetItem()
                                ' Duplicate names keep their first column while ItemNo still
                                ' advances. For example, the header A,B,A maps A to 1 and B to 2.
                                If Not nameList.Contains(item) Then
                                    nameList.Add(item, ItemNo)
                                End If
                                ItemNo += 1
                            Next
                            ' Stored in mData under the text's name as the header map for this
                            ' source. HeaderCheck then allows column-name skip rules.
                            mData.AddObjectByName(TextCurrentName, nameList, AppDataManagerClass.enumObjectTypeByName.TextItemName)
                            HeaderCheck = True
                        End If
                    End If
                    '読み込み開始行以降の場合
                    If mLoopCount >= DataLineText Then
                        If TextFileType = enumTextFileType.CSV OrElse TextFileType = enumTextFileType.TSV Then
                            If SkipItemCount > 0 Then
                                ' SkipCheck returns 1 to skip the line or 2 to run it.
                                RetProcType = SkipCheck(TextCurrent, WkReader, HeaderCheck, nameList, TextCurrentName)
                            End If
                            If SeparateCheck Then
                                If TextFileType = enumTextFileType.CSV OrElse TextFileType = enumTextFileType.TSV Then
                                    ' A mismatch throws inside the per-line Try. It therefore
                                    ' reaches LoopErrProc like any other line error, with the line
                                    ' number in the message.
                                    If itemCount <> SeparateCount Then
                                        WkReader.Close()
                                        Throw New Exception("「" & TextCurrentName & "」で読み込んだテキストの分割数が分割数チェックで指定された数と一致していません。行番号=" & mLoopCount)
                                    End If
                                End If
                            End If
                            ' 0 is the starting value when no skip rules are set, so the line
                            ' runs.
                            If RetProcType = 2 Or RetProcType = 0 Then
                                ' Runs the child steps under this loop's parent node one
                                ' processing level deeper, passing this instance as the parent
                                ' object.
                                mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)
                            End If
                        Else
                            mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)
                        End If
                    End If
                Catch ex As Exception
                    ' With error catching on, the reader is closed before LoopErrProc receives the
                    ' step name, message, flag and exception.
                    If ErrCatchSet Then
                        WkReader.Close()
                    End If
                    Me.LoopErrProc("txtLoopTextErrorProc", "テキスト行の繰り返しのエラー処理でエラー", ErrCatchSet, ex)
                Finally
                    ' Runs for processed, skipped and failed lines alike, so the count and the bar
                    ' advance once per line read.
                    mLoopCount += 1
                    With mMsg.ProgressBarStack
                        mMsg.CountUp("プログレスバー" & CStr(.Peek), 1)
                    End With
                End Try
            End While
            WkReader.Close()
        Finally
            ' Sets the bar to the full line count and pops this loop's entry, also after cancel or
            ' an error.
            If mMsg.ProgressBarStack.Count > 0 Then
                With mMsg.ProgressBarStack
                    mMsg.SetValue("プログレスバー" & CStr(.Peek), TextReader.Count)
                    .Pop()
                End With
            End If
        End Try
    End Sub

    ''' <summary>
    ''' テキストの行ごとの読み飛ばしをチェックする
    ''' </summary>
    ''' <param name="WkCurrent">ジョブ依頼ファイル</param>
    ''' <param name="SvReader">カンマ区切りリーダー</param>
    ''' <param name="HeaderFlag">ヘッダ情報が有効であることを示すフラグ</param>
    ''' <param name="WkItemName">(項目名, 項目番号)で構成されたハッシュテーブル</param>
    ''' <param name="WkKey">項目名のキー</param>
    ''' <returns>1:次の行へ進む、2:行を処理する</returns>
    Private Function SkipCheck(WkCurrent As TreeDBClass, SvReader As SvReader, HeaderFlag As Boolean, WkItemName As Hashtable, WkKey As String) As Integer
        ' Rules are taken in stored order and combined left to right through SkipCheckSub, with no
        ' operator precedence. WorkNo starts at 0, so the first rule sets the result on its own.
        Dim WorkNo As Integer

        WorkNo = 0

        'スキップ項目ごとにチェックする
        With WkCurrent.Thread("livReadTextSkipList").Thread("ListViewItem")
            For Each key As String In .Keys
                With .Thread(key).Thread("SubItem")
                    'スキップ項目のタイプが「列番号」の場合
                    If .DataValue("ItemType") = "番号" Then
                        Dim CheckItemNumber As Integer
                        Dim CheckValue As String

                        Try
                            CheckItemNumber = ParseMacro(.DataValueOfNumber(1))
                        Catch ex As InvalidCastException
                            Throw New Exception("「" & WkKey & "」の読み飛ばし設定で指定された列番号は数字で指定してください。列番号=" & .DataValueOfNumber(1))
                        Catch ex As Exception
                            Throw New Exception("「" & WkKey & "」の読み飛ばし設定で指定された列番号が正しくありません。" & ex.Message & "列番号=" & .DataValueOfNumber(1))
                        End Try
                        Try
                            CheckValue = ParseMacro(.DataValue("Value"))
                        Catch ex As Exception
                            Throw New Exception("「" & WkKey & "」で指定された値が正しくありません。" & ex.Message & "値=" & .DataValue("Value"))
                        End Try
                        Try
                            Dim WkOperation As String
                            Dim ItemString As String

                            WkOperation = .DataValue("Operation")
                            ItemString = ""
                            ' A line shorter than the requested column compares as an empty string
                            ' instead of failing.
                            If SvReader.GetItem().Length >= CheckItemNumber Then
                                ItemString = SvReader.GetItem(CheckItemNumber)
                            End If
                            ' Any Sign other than "=" is treated as not-equal.
                            If .DataValue("Sign") = "=" Then
                                WorkNo = SkipCheckSub((ItemString = CheckValue), WkOperation, WorkNo)
                            Else
                                WorkNo = SkipCheckSub((ItemString <> CheckValue), WkOperation, WorkNo)
                            End If
                        Catch ex As IndexOutOfRangeException
                            Throw New Exception("読み飛ばし条件でで指定された数値が範囲外です。番号=" & CheckItemNumber & " 値=" & CheckValue & " " & System.Environment.NewLine & ex.Message)
                        Catch ex As Exception
                            Throw ex
                        End Try
                    Else
                        'スキップ項目のタイプが「列名」の場合
                        If HeaderFlag Then
                            Dim CheckItemName As String
                            Dim ItemName As String
                            Dim WkOperation As String
                            Dim CheckValue As String

                            Try
                                CheckItemName = ParseMacro(.DataValueOfNumber(1))
                            Catch ex As Exception
                                Throw New Exception("「" & WkKey & "」の読み飛ばし設定で指定された列名が正しくありません。" & ex.Message & "列番号=" & .DataValueOfNumber(1))
                            End Try
                            Try
                                CheckValue = ParseMacro(.DataValue("Value"))
                            Catch ex As Exception
                                Throw New Exception("「" & WkKey & "」の読み飛ばし設定で指定された値が正しくありません。" & ex.Message & "値=" & .DataValue("Value"))
                            End Try
                            WkOperation = .DataValue("Operation")
                            ItemName = ""
                            ' An unknown name throws rather than treating the column as empty.
                            If Not WkItemName.Contains(CheckItemName) Then
                                Throw New Exception("「" & WkKey & "」の読み飛ばし設定で指定された列名が見つかりません。列名=" & CheckItemName)
                            End If
                            ' The stored column number is checked against this line's item count
                            ' the same way as a column-number rule.
                            If SvReader.GetItem().Length >= WkItemName.Item(CheckItemName) Then
                                ItemName = SvReader.GetItem(CInt(WkItemName.Item(CheckItemName)))
                            End If
                            If .DataValue("Sign") = "=" Then
                                WorkNo = SkipCheckSub((ItemName = CheckValue), WkOperation, WorkNo)
                            Else
                                WorkNo = SkipCheckSub((ItemName <> CheckValue), WkOperation, WorkNo)
                            End If
                        Else
                            Throw New Exception("「" & WkKey & "」で読み込んだテキストにヘッダ情報がないため読み飛ばしを行うことができません。読み飛ばしの項目タイプを数字にするかデータにヘッダを付加してください。")
                        End If
                    End If
                End With
            Next
        End With
        ' With the behavior set to Read, the rules describe lines to keep, so the result is
        ' inverted: a match (1) becomes 2 and anything else becomes 1.
        If WkCurrent.Thread("cboReadTextSkipBehavior").DataValue("SelectedValue") = "Read" Then
            If WorkNo = 1 Then
                WorkNo = 2
            Else
                WorkNo = 1
            End If
        End If
        SkipCheck = WorkNo
    End Function

    ''' <summary>
    ''' 読み飛ばし条件が満たされた場合にどのような処理を行うかを返す。
    ''' </summary>
    ''' <param name="vCondition">読み飛ばし条件が満たされていることを示すフラグ</param>
    ''' <param name="vOperation">条件つなぎ命令</param>
    ''' <param name="vSkipFlag">スキップフラグ</param>
    ''' <returns>1:次の行へ進む、2:行を処理する</returns>
    Private Function SkipCheckSub(vCondition As Boolean, vOperation As String, vSkipFlag As Integer) As Integer
        Dim WkNextFlag As Boolean  'この項目は読み飛ばしの対象とする(AND条件で使用する)
        Dim WkSkipFlag As Boolean      '行全体を読み飛ばしの対象にする
        Dim RetCode As Integer

        ' vSkipFlag carries the result so far: 0 means none yet, 1 means skip and 2 means keep.
        ' WkNextFlag is always True, so a match under AND keeps the previous result, a match under
        ' OR forces skip, a miss under AND forces keep, and a miss under OR keeps the previous
        ' result.
        WkNextFlag = True
        WkSkipFlag = False
        If vSkipFlag = 1 Then
            WkSkipFlag = True
        ElseIf vSkipFlag = 2 Then
            WkSkipFlag = False
        End If
        ' Example: rule 1 matches (0 becomes 1), rule 2 with AND does not match (1 becomes 2), and
        ' rule 3 with OR matches (2 becomes 1), so the line is skipped. Any operation other than
        ' "AND" acts as OR, and the first rule's operation is ignored.
        If vCondition Then '読み飛ばし条件に一致している場合
            If vSkipFlag = 0 Then '初期値の場合
                WkSkipFlag = WkNextFlag
            ElseIf vOperation = "AND" Then 'オペレータがANDの場合
                WkSkipFlag = WkSkipFlag And WkNextFlag
            Else                           'オペレータがOR(省略時)の場合
                WkSkipFlag = WkSkipFlag Or WkNextFlag
            End If
        Else                       '読み飛ばし条件に一致しない場合
            If vSkipFlag = 0 Then      '初期値の場合
                WkSkipFlag = False
            ElseIf vOperation = "AND" Then    'オペレータがANDの場合
                WkSkipFlag = WkSkipFlag And Not WkNextFlag
            Else                              'オペレータがOR(省略時)の場合
                WkSkipFlag = WkSkipFlag Or Not WkNextFlag
            End If
        End If
        If WkSkipFlag Then
            RetCode = 1
        Else
            RetCode = 2
        End If
        SkipCheckSub = RetCode
    End Function

End Class
