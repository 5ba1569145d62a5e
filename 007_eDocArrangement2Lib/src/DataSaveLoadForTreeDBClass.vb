' Saves and loads a TreeDBClass tree in two formats: a tab-indented text format grouped into
' labeled sections, and XML. For text, Save and GetSaveString walk the tree through Accept with
' SaveVisit, which fills the shared mWriteBuffer; Save then merges that section with the file's
' other labeled sections, which it holds in mReadBuffer and indexes in mIndex. Load, LoadString
' and InsertLoadString all go through LoadSub, which first fills mReadBuffer with one label's
' lines and then rebuilds threads and data from each line's indentation depth. SaveXml and
' ConvertXml walk the tree with their own visitors, and LoadXml reads back the lowercase t/d
' elements that SaveXml writes. The buffers, the current level and the visitor fields are instance
' state, so calls on one instance must not overlap.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml

Public Class DataSaveLoadForTreeDBClass

    ''' <summary>
    ''' 保存ファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private mFileName As String
    ''' <summary>
    ''' インデックス
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Private mIndex As New DataClass
    ''' <summary>
    ''' ファイル名のプロパティ
    ''' </summary>
    Public Property FileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal value As String)
            mFileName = value
        End Set
    End Property

    ''' <summary>
    ''' 読込バッファ
    ''' </summary>
    ''' <remarks></remarks>
    Private mReadBuffer As New Collection

    ''' <summary>
    ''' 書込バッファ
    ''' </summary>
    ''' <remarks></remarks>
    Private mWriteBuffer As New Collection

    ''' <summary>
    ''' 読込の時に、指定されたスレッドのみ読み込む
    ''' 
    ''' Key --- ThreadName
    ''' </summary>
    ''' <remarks></remarks>
    Private mLoadOptionOfThreadKey As New DataClass
    ''' <summary>
    ''' Callers fill this with thread keys; while it holds any entry, LoadSub keeps only top-level
    ''' threads whose key is listed, plus the lines that follow each of them up to the next
    ''' top-level thread line.
    ''' </summary>
    Public ReadOnly Property LoadOptionOfThreadKey() As DataClass
        Get
            Return mLoadOptionOfThreadKey
        End Get
    End Property

    ''' <summary>
    ''' マッピングエンコード
    ''' </summary>
    ''' <remarks></remarks>
    Private mEncoding As Encoding = Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Returns the document built by the last ConvertXml call; a value set here is replaced by the
    ''' next ConvertXml call.
    ''' </summary>
    Public Property XmlDoc() As XmlDocument
        Get
            Return mXmlDoc
        End Get
        Set(ByVal value As XmlDocument)
            mXmlDoc = value
        End Set
    End Property

    ''' <summary>
    ''' 保存
    ''' </summary>
    ''' <param name="vData"></param>
    ''' <param name="vFileName"></param>
    ''' <remarks></remarks>
    Public Sub Save(ByVal vData As TreeDBClass, Optional ByVal vFileName As String = "", Optional ByVal vLabel As String = "")

        ' 保存関数
        Dim mpVisit As New TreeDBClass.DelegateVisit(AddressOf SaveVisit)

        ' A non-empty vFileName replaces mFileName for this call and for later calls; an empty one
        ' keeps the previous name.
        If vFileName <> "" Then
            mFileName = vFileName
        End If

        ' The whole existing file must be read into mReadBuffer, and its label headers indexed,
        ' before the writer below opens it, because a StreamWriter with append False truncates the
        ' file.
        ReadFileOfLabelAnalyze()

        ' The file is rebuilt from scratch: sections that are kept come from mReadBuffer and the
        ' new section comes from mWriteBuffer.
        Using vS As New StreamWriter(mFileName, False, mEncoding)

            '保存バッファのクリア
            mWriteBuffer.Clear()
            ' Indentation is relative to vData, as in GetSaveString.
            mCurrentLevel = vData.LevelNo
            ' SaveVisit appends one line per data entry and per thread to mWriteBuffer, depth
            ' first.
            vData.Accept(mpVisit)

            If mIndex.Exists("[!LABEL_" & vLabel & "]") Then

                Dim i = 1
                Dim vTmpString As String

                For Each vTmpString In mReadBuffer
                    ' Stops at the old header's 1-based position, so only the lines before the
                    ' section are copied; for a label on the first line nothing is copied.
                    If i >= mIndex.DataValue("[!LABEL_" & vLabel & "]") Then
                        Exit For
                    End If
                    vS.WriteLine(vTmpString)
                    i += 1
                Next


                ' Write to StringBuffer
                ' ラベル名と行数をバッファに書込む
                vS.WriteLine("[!LABEL_" & vLabel & "]" & vbTab & CStr(mWriteBuffer.Count))
                Dim vString As String
                For Each vString In mWriteBuffer
                    vS.WriteLine(vString)
                Next

                ' If the label is not the last indexed entry, the value of the following entry is
                ' the next label's position, where the old section ends. If it is the last entry,
                ' the old section runs to the end of the file and nothing after it is copied.
                If mIndex.Item("[!LABEL_" & vLabel & "]") < mIndex.Count Then

                    Dim vTmpAllCount = CInt(mIndex.DataValueOfNumber(mIndex.Item("[!LABEL_" & vLabel & "]") + 1))
                    i = 1

                    For Each vTmpString In mReadBuffer
                        ' Copies from the next label's header to the end of the old file, so later
                        ' sections keep their content and order.
                        If i >= vTmpAllCount Then
                            vS.WriteLine(vTmpString)
                        End If
                        i += 1
                    Next vTmpString
                    ' Leaving here inside Using still disposes the writer, which flushes the file.
                    Exit Sub
                End If

            Else
                ' A label that is not yet in the file is appended after a full copy of the
                ' existing content; when no file exists, only the new section is written.
                Dim vTmpString As String
                For Each vTmpString In mReadBuffer
                    vS.WriteLine(vTmpString)
                Next

                vS.WriteLine("[!LABEL_" & vLabel & "]" & vbTab & CStr(mWriteBuffer.Count))
                Dim vString As String
                For Each vString In mWriteBuffer
                    vS.WriteLine(vString)
                Next
            End If

        End Using

    End Sub

    ''' <summary>
    ''' 保存
    ''' </summary>
    ''' <param name="vData"></param>
    ''' <param name="vLabel"></param>
    ''' <remarks></remarks>
    Public Function GetSaveString(ByVal vData As TreeDBClass, Optional ByVal vLabel As String = "") As String

        ' Builds the same section text as Save, but in memory and without touching any file. The
        ' header carries no line count, which loading does not read. Lines end in CrLf, so
        ' LoadString and ReadStringOfLabelMode can split them back.
        Dim vReturnA As String

        ' 保存関数
        Dim mpVisit As New TreeDBClass.DelegateVisit(AddressOf SaveVisit)

        '保存バッファのクリア
        mWriteBuffer.Clear()

        mCurrentLevel = vData.LevelNo

        Dim vS As String
        ' Write to StringBuffer
        ' ラベル名と行数をバッファに書込む
        vReturnA = "[!LABEL_" & vLabel & "]" & vbCrLf

        vData.Accept(mpVisit)
        For Each vS In mWriteBuffer
            vReturnA = vReturnA & vS & vbCrLf
        Next

        Return vReturnA
    End Function

    ' Xml形式でDBを保存する
    Public Sub SaveXml(ByVal vData As TreeDBClass, ByVal vFileName As String, ByVal vRootName As String, Optional ByVal vEncoding As Encoding = Nothing)

        ' When no encoding is given, UTF-8 without a byte-order mark is used, and the declaration
        ' below names the same encoding through WebName.
        If vEncoding Is Nothing Then
            vEncoding = New UTF8Encoding(False)
        End If

        ' SaveXmlSub reads mpSaveXml and mFs, so both must be set here before Accept starts the
        ' walk.
        mpSaveXml = New TreeDBClass.DelegateVisit(AddressOf SaveXmlSub)

        mFs = New FileStreamClass(vFileName, False, vEncoding, "")

        mFs.WriteLineNow("<?xml version=""1.0"" encoding=""" & vEncoding.WebName & """?>")
        mFs.WriteLineNow("<" & vRootName & ">")
        vData.Accept(mpSaveXml)
        mFs.WriteLineNow("</" & vRootName & ">")
        mFs.CloseWriterHandle()

    End Sub

    Private mpSaveXml As TreeDBClass.DelegateVisit
    Private mFs As FileStreamClass

    ''' <summary>
    ''' Writes each string entry as a self-closing d element with k and v attributes, and each
    ''' thread as a t element that wraps its own entries, recursing through mpSaveXml. Lines are
    ''' indented by LevelNo tabs, and entries of any other type are not written.
    ''' </summary>
    Private Sub SaveXmlSub(ByVal vData As TreeDBClass)
        With vData
            For Each vKey As String In .Keys
                Dim vBuffer = New StringBuilder
                If .DataType(vKey) = TreeDBClass.eDataType.StringData Then

                    ' ★ XMLエスケープが必要
                    vBuffer.Append(New String(CChar(vbTab), vData.LevelNo))
                    ' Keys and values are passed through ToHtmlEntity because they sit inside
                    ' double-quoted attributes.
                    vBuffer.Append("<d k=""" & ToHtmlEntity(vKey))
                    vBuffer.Append(""" v=""" & ToHtmlEntity(.DataValue(vKey)))
                    vBuffer.Append(""" />")
                    mFs.WriteLineNow(vBuffer.ToString)

                ElseIf .DataType(vKey) = TreeDBClass.eDataType.Thread Then

                    ' ★ XMLエスケープが必要
                    vBuffer.Append(New String(CChar(vbTab), vData.LevelNo))
                    vBuffer.Append("<t k=""" & ToHtmlEntity(vKey))
                    vBuffer.Append(""">")
                    mFs.WriteLineNow(vBuffer.ToString)

                    ' The recursion writes the thread's children between the opening tag above and
                    ' the closing tag below.
                    .Thread(vKey).Accept(mpSaveXml)

                    mFs.WriteLineNow(New String(CChar(vbTab), vData.LevelNo) & "</t>")

                End If
            Next

        End With
    End Sub

    ''' <summary>
    ''' DataClassをXmlに変換する
    ''' </summary>
    ''' <param name="vData"></param>
    ''' <remarks></remarks>
    Public Function ConvertXml(ByVal vData As TreeDBClass, ByVal vRootName As String) As XmlDocument

        ' Builds an in-memory XmlDocument rather than a file. It uses the uppercase names D, T, K
        ' and V, unlike SaveXml, and leaves attribute escaping to XmlDocument.
        mXmlDoc = New XmlDocument

        ' mCurrentElement is the stack of open elements; DataMove appends new children to its top.
        mCurrentElement = New Stack

        mpDataMove = New TreeDBClass.DelegateVisit(AddressOf DataMove)

        Dim vDec = mXmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        mXmlDoc.AppendChild(vDec)

        Dim vRootStr As String

        ' 1. まずルート要素生成

        vRootStr = vData.Name
        ' The root element takes the tree's Name, or vRootName when Name is empty.
        If vData.Name = "" Then vRootStr = vRootName

        mCurrentElement.Push(mXmlDoc.CreateElement(vRootStr))
        mXmlDoc.AppendChild(mCurrentElement.Peek)

        vData.Accept(mpDataMove)

        ' The stack is dropped after the walk, while mXmlDoc stays available through XmlDoc.
        mCurrentElement = Nothing

        Return mXmlDoc
    End Function

    ' DataAccessAsStringからXmlへデータ移動するためのデリゲート
    Private mXmlDoc As XmlDocument
    Private mpDataMove As TreeDBClass.DelegateVisit
    Private mCurrentElement As Stack

    ''' <summary>
    ''' Appends each string entry to the top element as a D element with K and V attributes. A
    ''' thread becomes a T element that is pushed while its children are visited and popped
    ''' afterward.
    ''' </summary>
    Private Sub DataMove(ByVal vData As TreeDBClass)

        With vData
            For Each vKey As String In .Keys

                If .DataType(vKey) = TreeDBClass.eDataType.StringData Then
                    Dim vElem = mXmlDoc.CreateElement("D")
                    Dim vAttr = mXmlDoc.CreateAttribute("K")
                    vAttr.Value = vKey
                    vElem.Attributes.Append(vAttr)
                    vAttr = mXmlDoc.CreateAttribute("V")
                    vAttr.Value = .DataValue(vKey)
                    vElem.Attributes.Append(vAttr)
                    mCurrentElement.Peek.AppendChild(vElem)

                ElseIf .DataType(vKey) = TreeDBClass.eDataType.Thread Then
                    Dim vElem = mXmlDoc.CreateElement("T")
                    Dim vAttr = mXmlDoc.CreateAttribute("K")
                    vAttr.Value = vKey
                    vElem.Attributes.Append(vAttr)

                    mCurrentElement.Peek.AppendChild(vElem)
                    ' Pushing before the recursive Accept and popping after it keep the stack top
                    ' equal to the element of the thread being visited.
                    mCurrentElement.Push(vElem)

                    .Thread(vKey).Accept(mpDataMove)

                    mCurrentElement.Pop()
                End If

            Next

        End With
    End Sub

    ''' <summary>
    ''' Loads the section named vLabel from the file; a non-empty vFileName also becomes mFileName.
    ''' </summary>
    Public Sub Load(ByVal vData As TreeDBClass, Optional ByVal vFileName As String = "", Optional ByVal vLabel As String = "")
        LoadSub(vData, "File", vFileName, vLabel)
    End Sub

    ''' <summary>
    ''' Loads a labeled section from text such as GetSaveString returns, adding its entries to
    ''' vData.
    ''' </summary>
    Public Sub LoadString(ByVal vData As TreeDBClass, ByVal vString As String, Optional ByVal vLabel As String = "")
        LoadSub(vData, "String", vString, vLabel)
    End Sub

    ''' <summary>
    ''' 読込実行関数
    ''' </summary>
    ''' <param name="vData">読込対象</param>
    ''' <remarks></remarks>
    Public Sub InsertLoadString(ByVal vData As TreeDBClass, ByVal vString As String, Optional ByVal vLabel As String = "", Optional ByVal vIndex As Integer = 0)
        ' A non-zero vIndex inserts top-level entries from that position onward instead of
        ' appending them, and a clashing top-level thread name gets a numeric suffix; zero behaves
        ' like LoadString.
        LoadSub(vData, "String", vString, vLabel, vIndex)
    End Sub

    ''' <summary>
    ''' Parses one labeled section line by line. The number of leading tabs gives the depth.
    ''' vCurrentElement holds the open threads from the outermost one inward, and vReadLevel is the
    ''' depth of the innermost one (-1 when none is open), so vCurrentElement.Count stays vReadLevel
    ''' + 1.
    ''' </summary>
    Private Sub LoadSub(ByVal vData As TreeDBClass, ByVal vMode As String, Optional ByVal vFileName As String = "", Optional ByVal vLabel As String = "", Optional ByVal vIndex As Integer = 0)

        Dim vSplit() As String
        Dim vCount As Short
        Dim vSkipThread As Boolean
        Dim vCurrentElement As New Collection
        ' vIndexNo advances after each inserted top-level item, so inserted items keep their order
        ' from the text.
        Dim vIndexNo = vIndex

        ' A Nothing target returns before any reading, so the buffers are left as they were.
        If vData Is Nothing Then
            Exit Sub
        End If

        If vMode = "File" Then

            If vFileName <> "" Then
                mFileName = vFileName
            End If

            ' Only the lines between this label's header and the next label reach mReadBuffer; a
            ' missing file or a missing label leaves it empty, and nothing is loaded.
            ReadFileOfLabelMode(vLabel)
        Else
            ' In string mode vFileName carries the text itself, not a file name.
            ReadStringOfLabelMode(vFileName, vLabel)
        End If


        Dim vReadLevel As Short = -1

        For Each vReadBufferLine As String In mReadBuffer

            vSplit = Nothing

            ' A line with no tab splits into a single field and is skipped by the check below. The
            ' fields are the indent tabs, then either key and value, or [!Thread], key and name.
            vSplit = Split(vReadBufferLine, vbTab)

            ' 行があった場合
            If UBound(vSplit) <> 0 Then

                ' 空白じゃないキーがあるかを判定
                For vCount = 0 To CShort(UBound(vSplit))
                    ' vCount stops at the first non-empty field, which equals the number of
                    ' leading tabs; if every field is empty it ends one past UBound and the line
                    ' is skipped.
                    If vSplit(vCount) <> "" Then
                        Exit For
                    End If
                Next

                ' 空白行じゃなかったら
                If Not (vCount > UBound(vSplit) OrElse (vCount = UBound(vSplit) AndAlso vSplit(vCount) = "")) Then

                    ' Lines whose first non-empty field starts with [!#] are dropped before any
                    ' change to the depth or to the open threads.
                    If Left(vSplit(vCount), 4) <> "[!#]" Then

                        ' ロードオプションが設定されていたら
                        If mLoadOptionOfThreadKey.Count > 0 Then
                            ' 読込モード中でなかったら
                            If Not vSkipThread Then
                                ' 新しいスレッドの設定が始まった場合
                                If vSplit(0) = "[!Thread]" Then
                                    ' 正しい行のフォーマットだったら
                                    If UBound(vSplit) >= 1 Then
                                        ' DBにスレッド名が存在したら　読込モードに入る
                                        If mLoadOptionOfThreadKey.Exists(vSplit(1)) Then
                                            ' vSkipThread becomes True at a top-level [!Thread]
                                            ' line whose raw, undecoded key is in
                                            ' LoadOptionOfThreadKey; lines then load until a
                                            ' top-level thread line with an unlisted key sets it
                                            ' False again.
                                            vSkipThread = True
                                        Else
                                            vSkipThread = False
                                            ' An unlisted top-level thread line is dropped along
                                            ' with the lines under it.
                                            Continue For
                                        End If
                                    End If
                                Else
                                    ' While no listed thread is open, every line except a
                                    ' top-level thread line is dropped.
                                    Continue For
                                End If
                            Else
                                ' 新しいスレッドの設定が始まった場合
                                If vSplit(0) = "[!Thread]" Then
                                    ' 正しい行のフォーマットだったら
                                    If UBound(vSplit) >= 1 Then
                                        ' DBにスレッド名が存在したら　読込モードに入る
                                        If mLoadOptionOfThreadKey.Exists(vSplit(1)) Then
                                            ' Nested thread lines have an empty first field, so
                                            ' they never change the filter state; they load with
                                            ' their listed ancestor.
                                            vSkipThread = True
                                        Else
                                            vSkipThread = False
                                            Continue For
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' vColl refers to the same Collection as vCurrentElement. The loop below
                        ' pops threads until vReadLevel is vCount - 1, so the innermost open
                        ' thread becomes this line's parent. Example: inside thread B at depth 1
                        ' (vReadLevel 1), a line with one leading tab pops B and lands in B's
                        ' parent A.
                        Dim vColl = vCurrentElement
                        ' Skip存在のため、カレントデータがどのレベルのレベルか判定する
                        While vReadLevel >= vCount And Not (vCount = 0 And vReadLevel = -1)
                            vColl.Remove(vColl.Count)
                            ' レベル-1
                            vReadLevel -= 1
                        End While

                        ' 読込
                        If vSplit(vCount) = "[!Thread]" Then
                            ' Top-level threads go straight into vData under their decoded key;
                            ' the name in the third field is not read for any thread line.
                            If vCount = 0 Then
                                ' 直属データの場合、コレクションを使わずAddする

                                With vData
                                    Dim vNewThread As TreeDBClass
                                    If vIndexNo = 0 Then
                                        vNewThread = .CreateThread(Decode(vSplit(vCount + 1)))
                                    Else
                                        Dim vTmpThreadName = Decode(vSplit(vCount + 1))
                                        Dim vIndexNoOfLong As Long = 1
                                        ' In insert mode a clashing name is split by the two
                                        ' patterns into a base and trailing digits. The counter
                                        ' starts at those digits, or at 1 when there are none, and
                                        ' rises until base plus counter is unused. Digits too
                                        ' large for a Long make TryParse leave the counter at 0.
                                        If .Exists(vTmpThreadName) Then
                                            ' 末端の数字除去
                                            Dim vNumberString = CommonLibClass.GetStringWithRegEx(vTmpThreadName, "(\d*)$", RegexOptions.None)
                                            Dim vTmpThreadNameNoNo = CommonLibClass.GetStringWithRegEx(vTmpThreadName, "(.+?)\d*$", RegexOptions.None)

                                            If Not vNumberString.Length = 0 Then
                                                Long.TryParse(vNumberString, vIndexNoOfLong)
                                            End If

                                            Do While .Exists(vTmpThreadNameNoNo & vIndexNoOfLong)
                                                vIndexNoOfLong += 1
                                            Loop
                                            vNewThread = .InsertThread(vIndexNo, vTmpThreadNameNoNo & vIndexNoOfLong)
                                        Else
                                            vNewThread = .InsertThread(vIndexNo, vTmpThreadName)
                                        End If
                                        vIndexNo += 1
                                    End If

                                    ' 現在のデータをこのスレッドにする
                                    vCurrentElement.Add(vNewThread)

                                    ' 現在のレベルをセット
                                    vReadLevel += 1

                                End With


                            Else
                                ' スレッドを作る
                                ' そして要素をすり替える
                                Dim vTmpThread As TreeDBClass = vColl(vColl.Count).CreateThread(Decode(vSplit(vCount + 1)))
                                ' Pushing the new thread makes it the parent of the deeper lines
                                ' that follow.
                                vCurrentElement.Add(vTmpThread)

                                ' 現在のデータの深さのレベル+1
                                vReadLevel += 1

                            End If
                        Else
                            If vCount = 0 Then

                                With vData
                                    If vIndexNo = 0 Then
                                        ' AddData receives the decoded value first and the decoded
                                        ' key second.
                                        .AddData(Decode(vSplit(vCount + 1)), Decode(vSplit(vCount)))
                                    Else
                                        ' Inserted data lands at vIndexNo, just after the item
                                        ' inserted before it.
                                        .InsertData(vIndexNo, Decode(vSplit(vCount + 1)), Decode(vSplit(vCount)))
                                        vIndexNo += 1
                                    End If
                                End With

                            Else
                                ' コレクションにデータを追加する
                                vCurrentElement(vCurrentElement.Count).AddData(Decode(vSplit(vCount + 1)), Decode(vSplit(vCount)))

                            End If
                        End If
                    End If

                End If

            End If

        Next

        vCurrentElement = Nothing

    End Sub

    ' Xmlを読込んでデータセットを返す
    Public Sub LoadXml(ByVal vData As TreeDBClass, ByVal vFileName As String, ByVal vRootName As String)

        ' Streams the XML and copies only content inside elements named vRootName. Within them, t
        ' elements with a k attribute become threads and d elements with k and v become data;
        ' XmlReader has already resolved the entities that SaveXml wrote.
        Using vReader As XmlReader = XmlReader.Create(vFileName)
        ' vCurrentElem holds the threads opened by t elements; its top, or vData when it is empty,
        ' receives new entries.
        Dim vCurrentElem As Stack = New Stack
        Dim vFoundRoot = False

        While vReader.Read()
            Select Case vReader.NodeType

                ' 開始タグ
                ' 1. Rootを見つける
                ' 2. Rootの下の深さ優先にデータ数を数える
                Case XmlNodeType.Element
                    If vReader.Name = vRootName Then
                        vFoundRoot = True
                    End If

                    If vFoundRoot Then
                        Dim vCurrentData = vData
                        If vCurrentElem.Count > 0 Then
                            vCurrentData = vCurrentElem.Peek
                        End If

                        If vReader.Name = "t" Then
                            If vReader.GetAttribute("k") IsNot Nothing Then
                                ' The new thread is pushed, so its children attach to it until the
                                ' matching t end tag pops it.
                                vCurrentElem.Push(vCurrentData.CreateThread(vReader.GetAttribute("k")))
                            End If
                        ElseIf vReader.Name = "d" Then
                            If vReader.GetAttribute("k") IsNot Nothing And vReader.GetAttribute("v") IsNot Nothing Then
                                ' The value goes first and the key second, the same argument order
                                ' LoadSub uses with AddData.
                                vCurrentData.AddData(vReader.GetAttribute("v"), vReader.GetAttribute("k"))
                            End If
                        End If
                    End If

                    ' 終了タグ
                Case XmlNodeType.EndElement
                    If vFoundRoot Then
                        If vReader.Name = "t" Then
                            vCurrentElem.Pop()
                        ElseIf vReader.Name = vRootName Then
                            ' Leaving the root stops copying; later elements are ignored unless
                            ' another vRootName element begins.
                            vFoundRoot = False
                        End If
                    End If
            End Select

        End While
        vReader.Close()
        End Using

    End Sub

    Private Sub ReadFile(ByVal vStartNo As Integer, ByVal vEndNo As Integer)
        Dim i As Integer
        Dim vReadString As String

        ' The buffer is cleared before the existence check, so a missing file leaves it empty.
        mReadBuffer.Clear()

        If File.Exists(mFileName) Then

            'ファイルストリームを用いて、
            Dim vFS As New FileStream(mFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using sr As StreamReader = New StreamReader(vFS, mEncoding)

                If vStartNo = 0 Then
                    vStartNo = 1
                End If
                If vEndNo = 0 Then
                    vEndNo = 9999999
                End If

                i = 1
                While sr.EndOfStream = False And i < vEndNo
                    vReadString = sr.ReadLine
                    If i >= vStartNo Then
                        mReadBuffer.Add(vReadString, CStr(i))
                    End If
                    i += 1
                End While
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Keeps the lines after the first header that begins with [!LABEL_, vLabel and ], up to the
    ''' next header with any other label; a repeated header of the same label continues the section.
    ''' The closing bracket in the prefix keeps label A from matching [!LABEL_AB].
    ''' </summary>
    Private Sub ReadFileOfLabelMode(ByVal vLabel As String)

        Dim vReadString As String
        Dim vStartLabelFind As Boolean
        Dim vReadNo As Integer = 1

        mReadBuffer.Clear()

        If File.Exists(mFileName) Then

            ' ファイルストリームを用いて、
            Dim vFileStream As New FileStream(mFileName, FileMode.Open, FileAccess.Read, FileShare.Read)

            Using vReader As StreamReader = New StreamReader(vFileStream, mEncoding)

                Do While vReader.EndOfStream = False

                    vReadString = vReader.ReadLine()

                    ' In Like, [[] and []] match literal brackets, so this picks lines that start
                    ' with [!LABEL_ and contain a later ].
                    If vReadString Like "[[]!LABEL_*[]]*" Then
                        If Left(vReadString, Len("[!LABEL_" & vLabel & "]")) = "[!LABEL_" & vLabel & "]" Then
                            vStartLabelFind = True
                        ElseIf vStartLabelFind Then
                            Exit Do
                        End If
                    Else
                        If vStartLabelFind Then
                            mReadBuffer.Add(vReadString, CStr(vReadNo))
                        End If
                    End If

                    vReadNo += 1

                Loop

            End Using

        End If
    End Sub


    ''' <summary>
    ''' Extracts a section the same way as ReadFileOfLabelMode, but from text split only on CrLf.
    ''' Keys start at 0 here, and Nothing text leaves the buffer empty.
    ''' </summary>
    Private Sub ReadStringOfLabelMode(ByVal vString As String, ByVal vLabel As String)

        Dim vReadString As String
        Dim vStartLabelFind As Boolean
        Dim vReadNo As Integer = 0

        mReadBuffer.Clear()

        If vString IsNot Nothing Then
            Dim vSplitReturn() = Split(vString, vbCrLf)
            Dim i As Integer

            For i = 0 To vSplitReturn.Length - 1

                vReadString = vSplitReturn(i)

                If vReadString Like "[[]!LABEL_*[]]*" Then
                    If Left(vReadString, Len("[!LABEL_" & vLabel & "]")) = "[!LABEL_" & vLabel & "]" Then
                        vStartLabelFind = True
                    ElseIf vStartLabelFind Then
                        Exit For
                    End If
                Else
                    If vStartLabelFind Then
                        mReadBuffer.Add(vReadString, CStr(vReadNo))
                    End If
                End If

                vReadNo += 1
            Next

        End If

    End Sub

    ''' <summary>
    ''' Reads the whole file into mReadBuffer, keyed by each line's 1-based position, and indexes
    ''' every label header in mIndex, using the text before its first tab as key and its position as
    ''' value; Save relies on both.
    ''' </summary>
    Private Sub ReadFileOfLabelAnalyze()
        Dim vReadString As String
        Dim vReadNo As Integer = 1

        mReadBuffer.Clear()
        mIndex.Clear()

        If File.Exists(mFileName) Then
            'ファイルストリームを用いて、
            Dim vFileStream As New FileStream(mFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using vReader As StreamReader = New StreamReader(vFileStream, mEncoding)
                While vReader.EndOfStream = False
                    vReadString = vReader.ReadLine()

                    If vReadString Like "[[]!LABEL_*[]]*" Then
                        mIndex.AddData(CStr(vReadNo), vReadString.Split(vbTab)(0))
                    End If

                    mReadBuffer.Add(vReadString, CStr(vReadNo))

                    vReadNo += 1
                End While
            End Using
        End If
    End Sub

    ' 行数を得る
    Private Function GetLineTotal(ByVal vString As String) As Integer
        ' Returns the number in the second tab field of a header such as [!LABEL_A], a tab, then
        ' 3, the count Save writes for a section.
        Dim vReturn = 0

        If vString.Split(vbTab).GetLength(0) >= 1 Then
            vReturn = CInt(vString.Split(vbTab)(1))
        End If

        Return vReturn

    End Function


    ' 書込バッファに書くための関数
    ' Name	Encode(Data)
    ' Name	Encode(Thread.Name)
    ' Name	Encode(AddData)
    ' Name  Encode(Thread.Edit)
    Private mCurrentLevel As Integer

    ''' <summary>
    ''' Depends on Save or GetSaveString to clear mWriteBuffer and set mCurrentLevel before the
    ''' walk; each thread is visited through a new delegate to this same method.
    ''' </summary>
    Public Sub SaveVisit(ByVal vObj As TreeDBClass)

        ' 自身を登録
        Dim mpVisit As New TreeDBClass.DelegateVisit(AddressOf SaveVisit)

        With vObj

            For Each vKey As String In .Keys

                If .DataType(vKey) = TreeDBClass.eDataType.StringData Then
                    ' The indent is vObj.LevelNo - (mCurrentLevel - 1) - 1, which equals LevelNo -
                    ' mCurrentLevel. Example: with vData at level 2, vData's own entries get 0
                    ' tabs and the entries of a level-3 node get 1.
                    mWriteBuffer.Add(New String(CChar(vbTab), vObj.LevelNo - (mCurrentLevel - 1) - 1) & Encode(vKey) & vbTab & Encode(.DataValue(vKey)))
                Else
                    ' Every entry that is not string data is written as a thread line of
                    ' [!Thread], key and the thread's Name, all encoded. Its children follow
                    ' directly, so the file order is depth first.
                    mWriteBuffer.Add(New String(CChar(vbTab), vObj.LevelNo - (mCurrentLevel - 1) - 1) & "[!Thread]" & vbTab & Encode(vKey) & vbTab & Encode(.Thread(vKey).Name))
                    .Thread(vKey).Accept(mpVisit)
                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Replaces tabs and line breaks with markers, so each key or value stays on one line and in
    ''' one tab field. CrLf is replaced before Cr and Lf, so a pair becomes one [!CrLf] rather than
    ''' [!Cr][!Lf].
    ''' </summary>
    Private Function Encode(ByVal vText As String) As String
        Return New StringBuilder(vText).Replace(vbTab, "[!Tab]").Replace(vbCrLf, "[!CrLf]").Replace(vbCr, "[!Cr]").Replace(vbLf, "[!Lf]").ToString
    End Function

    ''' <summary>
    ''' Reverses Encode marker by marker; LoadSub applies it to every key, value and thread key it
    ''' reads.
    ''' </summary>
    Private Function Decode(ByVal vText As String) As String
        Return New StringBuilder(vText).Replace("[!Tab]", vbTab).Replace("[!CrLf]", vbCrLf).Replace("[!Cr]", vbCr).Replace("[!Lf]", vbLf).ToString
    End Function

    ''' <summary>
    ''' htmlエンティティに変換する
    ''' （機能としてはvbTab-->&#x9;も可能だが、使い難い）
    ''' </summary>
    ''' <param name="vString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToHtmlEntity(ByVal vString As String) As String
        ' Empty text or Nothing returns an empty string, since VB treats Nothing as equal to the
        ' empty string.
        If vString = "" Then
            Return ""
        End If
        Dim vBuffer As New StringBuilder(vString)
        ' & is replaced first, so the & at the start of each entity added later is not escaped
        ' again.
        vBuffer.Replace("&", "&amp;")
        vBuffer.Replace("<", "&lt;")
        vBuffer.Replace(">", "&gt;")
        vBuffer.Replace("""", "&quot;")
        vBuffer.Replace("'", "&#39;")
        ' CR and LF become character references because an XML parser turns literal line breaks
        ' inside attribute values into spaces, while references come back as the original
        ' characters.
        vBuffer.Replace(vbCr, "&#xD;")
        vBuffer.Replace(vbLf, "&#xA;")
        Return vBuffer.ToString()
    End Function

    ''' <summary>
    ''' htmlエンティティを元に戻す
    ''' </summary>
    ''' <param name="vString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToText(ByVal vString As String) As String
        ' Undoes ToHtmlEntity. &amp; is handled last so that escaped entity text stays literal.
        ' Example: the text &lt; is escaped to &amp;lt;, which no earlier step matches, and the
        ' last step turns it back into &lt;.
        If vString = "" Then
            Return ""
        End If
        Dim vBuffer As New StringBuilder(vString)
        vBuffer.Replace("&lt;", "<")
        vBuffer.Replace("&gt;", ">")
        vBuffer.Replace("&quot;", """")
        vBuffer.Replace("&#39;", "'")
        vBuffer.Replace("&#xD;", vbCr)
        vBuffer.Replace("&#xA;", vbLf)
        vBuffer.Replace("&amp;", "&")
        Return vBuffer.ToString()
    End Function
End Class
