' Stores a DataClass tree in four forms: a tab-indented text format kept in labelled sections of
' one Shift_JIS file or string, a hand-written XML file, an in-memory XmlDocument, and a binary
' file. For text saving, SaveVisit walks the tree to fill mWriteBuffer. Save then rewrites the
' file from mReadBuffer and replaces only the chosen label's section. For text loading, the label
' readers put one section's lines into mReadBuffer, and LoadSub rebuilds threads and data from
' each line's tab depth. Encode and Decode keep every entry on one line, and ToHtmlEntity escapes
' XML attribute values. The buffers, mIndex and the XML fields are instance state that each call
' overwrites.
Imports System.IO
Imports System.Text
Imports System.Xml

Public Class DataSaveLoadClass

    ''' <summary>
    ''' Used by Save and Load when their vFileName is empty, so the name set through FileName or by
    ''' an earlier call is reused.
    ''' </summary>
    Private mFileName As String

    ''' <summary>
    ''' Filled by ReadFileOfLabelAnalyze: each key is a label header's text before the first tab,
    ''' such as "[!LABEL_A]", and each value is the 1-based line number of that header, as a string.
    ''' </summary>
    Private mIndex As New DataClass
    ''' <summary>
    ''' Holds the lines read from a file or string: the whole file for Save, or only one label's
    ''' body lines for Load.
    ''' </summary>
    Private mReadBuffer As New List(Of String)
    ''' <summary>
    ''' Holds the lines SaveVisit produces for the tree being saved; it is cleared before each
    ''' traversal because SaveVisit only appends.
    ''' </summary>
    Private mWriteBuffer As New List(Of String)
    ''' <summary>
    ''' Used for every text-format file read and write; the XML paths choose their own encoding.
    ''' </summary>
    Private mEncoding As Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Optional filter for LoadSub: when it has entries, loading starts only at a top-level thread
    ''' whose key Exists in it; when it is empty, everything is loaded.
    ''' </summary>
    Private mLoadOptionOfThreadKey As New DataClass
    Private mpDataMove As DataClass.DelegateVisit
    Private mpSaveXml As DataClass.DelegateVisit
    ''' <summary>
    ''' Built by ConvertXml and left in place afterwards, so XmlDoc returns the last conversion
    ''' unless a caller replaces it.
    ''' </summary>
    Private mXmlDoc As System.Xml.XmlDocument
    ''' <summary>
    ''' During ConvertXml this is the stack of open XmlElement objects, and its top is the parent
    ''' for new nodes; it is set to Nothing when conversion ends.
    ''' </summary>
    Private mCurrentElement As Stack
    ''' <summary>
    ''' The writer shared by SaveXml and SaveXmlSub; it is opened at the start of SaveXml and closed
    ''' at its end.
    ''' </summary>
    Private mFs As FileStreamClass

    Public Property FileName() As String
        Get
            Dim value As String
            value = mFileName
            Return value
        End Get
        Set(ByVal Value As String)
            mFileName = Value
        End Set
    End Property

    Public ReadOnly Property LoadOptionOfThreadKey As DataClass
        Get
            Return mLoadOptionOfThreadKey
        End Get
    End Property

    Public Property XmlDoc As XmlDocument
        Get
            Return mXmlDoc
        End Get
        Set(value As XmlDocument)
            mXmlDoc = value
        End Set
    End Property

    ''' <summary>
    ''' FileMode.Create truncates an existing file, and the Finally closes the stream even if
    ''' Serialize throws.
    ''' </summary>
    Public Shared Sub BinarySave(ByVal vData As DataClass, ByVal vFileName As String)
        Dim binFmt As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim f As New System.IO.FileStream(vFileName, FileMode.Create)
        Try
            binFmt.Serialize(f, vData)
        Finally
            f.Close()
        End Try
    End Sub

    Public Shared Sub BinaryLoad(ByRef vData As DataClass, ByVal vFileName As String)
        Dim binFmt As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        ' The binder limits which types deserialization may create; see DataClassBinder.
        binFmt.Binder = New DataClassBinder
        Dim f As New System.IO.FileStream(vFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        Try
            ' Replaces the caller's reference with the deserialized object; if the stream names a
            ' type the binder rejects, a SerializationException is thrown.
            vData = binFmt.Deserialize(f)
        Finally
            f.Close()
        End Try
    End Sub

    ' 読込める型を BinarySave が書く型（DataClass とその中身の文字列・コレクション）に限る
    Private Class DataClassBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Type.GetType returns Nothing for a name it cannot resolve, and IsDataClassType
            ' rejects Nothing, so unresolvable types also end in the exception.
            Dim lType As Type = Type.GetType(typeName & ", " & assemblyName)
            If Not IsDataClassType(lType) Then
                Throw New System.Runtime.Serialization.SerializationException("読込めない型です。" & typeName)
            End If
            Return lType
        End Function

        Private Shared Function IsDataClassType(ByVal vType As Type) As Boolean
            If vType Is Nothing Then
                Return False
            ElseIf vType Is GetType(String) OrElse vType Is GetType(DataClass) OrElse vType.DeclaringType Is GetType(DataClass) Then
                ' Types declared inside DataClass, such as eDataType and DelegateVisit, are
                ' accepted as well.
                Return True
            ElseIf vType.IsGenericType AndAlso vType.Assembly Is GetType(List(Of )).Assembly AndAlso vType.Namespace = "System.Collections.Generic" Then
                ' A generic type from List(Of T)'s assembly in System.Collections.Generic passes
                ' only if every type argument passes, checked recursively; for example, List(Of
                ' String) passes and List(Of Object) fails.
                Return vType.GetGenericArguments.All(AddressOf IsDataClassType)
            End If
            Return False
        End Function
    End Class

    Public Sub Save(ByVal vData As DataClass, Optional ByVal vFileName As String = "", Optional ByVal vLabel As String = "")
        ' データの保存

        Dim lWriter As StreamWriter
        Dim lpFunc As New DataClass.DelegateVisit(AddressOf SaveVisit)
        Dim lLine As Integer
        Dim lToLine As Integer
        Dim lText As String

        If vFileName <> "" Then
            mFileName = vFileName
        End If

        ' The old file must be read here, before the StreamWriter below opens it with append
        ' False, because that truncates it.
        ReadFileOfLabelAnalyze()

        lWriter = New StreamWriter(mFileName, False, mEncoding)
        Try
            ' 書き込みバッファー作成
            mWriteBuffer.Clear()
            ' Runs SaveVisit over the tree to fill mWriteBuffer; the header's count is then
            ' mWriteBuffer.Count, which includes thread lines.
            vData.Accept(lpFunc)
            If mIndex.Exists("[!LABEL_" & vLabel & "]") Then
                ' 指定されたラベルが存在する場合
                lLine = 1
                For Each lText In mReadBuffer
                    ' Only lines before the label's own line are copied, which drops the old
                    ' header and body.
                    If lLine >= mIndex.DataValue("[!LABEL_" & vLabel & "]") Then
                        ' 指定されたラベル部分に到達したら抜ける
                        Exit For
                    End If
                    lWriter.WriteLine(lText)
                    lLine += 1
                Next
                ' ラベルの書き込み
                lWriter.WriteLine("[!LABEL_" & vLabel & "]" & vbTab & CStr(mWriteBuffer.Count))
                ' データの書き込み
                For Each lText In mWriteBuffer
                    lWriter.WriteLine(lText)
                Next
                ' Item is used as the label's position among mIndex entries. When a later label
                ' exists, DataValueOfNumber of the next position gives that label's line number,
                ' and copying resumes there.
                If mIndex.Item("[!LABEL_" & vLabel & "]") < mIndex.Count Then
                    ' 指定されたラベルが最後のラベルではない場合
                    lToLine = mIndex.DataValueOfNumber(mIndex.Item("[!LABEL_" & vLabel & "]") + 1)
                    lLine = 1
                    For Each lText In mReadBuffer
                        ' Lines from the next label to the end of the file are kept, so sections
                        ' after this one survive.
                        If lLine >= lToLine Then
                            ' 指定されたラベル部分に到達した場合
                            lWriter.WriteLine(lText)
                        End If
                        lLine += 1
                    Next
                End If
            Else
                ' 指定されたラベルが存在しない場合
                For Each lText In mReadBuffer
                    ' A new label goes after the whole existing file; when the file does not
                    ' exist, mReadBuffer is empty and the file holds only this section.
                    lWriter.WriteLine(lText)
                Next
                ' ラベルの書き込み
                lWriter.WriteLine("[!LABEL_" & vLabel & "]" & vbTab & CStr(mWriteBuffer.Count))
                ' データの書き込み
                For Each lText In mWriteBuffer
                    lWriter.WriteLine(lText)
                Next
            End If
            ' Close flushes the writer; the Dispose in Finally still runs if a write throws first.
            lWriter.Close()
        Finally
            If Not lWriter Is Nothing Then
                DirectCast(lWriter, System.IDisposable).Dispose()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Builds the same header and body lines as Save, joined with CRLF, without reading or writing
    ''' any file; LoadString can read the result back because ReadStringOfLabelMode splits on CRLF.
    ''' </summary>
    Public Function GetSaveString(ByVal vData As DataClass, Optional ByVal vLabel As String = "") As String
        ' データの保存
        Dim lpFunc As New DataClass.DelegateVisit(AddressOf SaveVisit)
        Dim lText As String
        Dim lBuilder As New StringBuilder

        ' 書き込みバッファー作成
        mWriteBuffer.Clear()
        vData.Accept(lpFunc)
        For Each lText In mWriteBuffer
            lBuilder.Append(lText & vbCrLf)
        Next
        GetSaveString = "[!LABEL_" & vLabel & "]" & vbTab & CStr(mWriteBuffer.Count) & vbCrLf & lBuilder.ToString
    End Function

    ''' <summary>
    ''' A Nothing encoding means UTF-8 without a byte-order mark, and the encoding's WebName goes
    ''' into the declaration so readers decode with the same encoding.
    ''' </summary>
    Public Sub SaveXml(ByVal vData As DataClass, ByVal vFileName As String, ByVal vRootName As String, Optional ByVal vEncoding As Encoding = Nothing)
        If vEncoding Is Nothing Then
            vEncoding = New System.Text.UTF8Encoding(False)
        End If

        mpSaveXml = AddressOf SaveXmlSub
        mFs = New FileStreamClass(vFileName, False, vEncoding, "")

        mFs.WriteLineNow("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & vEncoding.WebName & Chr(34) & "?>")
        mFs.WriteLineNow("<" & vRootName & ">")
        ' SaveXmlSub writes each element straight to mFs and recurses through mpSaveXml.
        vData.Accept(mpSaveXml)
        mFs.WriteLineNow("</" & vRootName & ">")
        mFs.CloseWriterHandle()
    End Sub

    ''' <summary>
    ''' Data entries become &lt;d k=".." v=".." /&gt; and threads become &lt;t k=".."&gt; and
    ''' &lt;/t&gt; lines around their children, indented by LevelNo tabs. Keys and values go through
    ''' ToHtmlEntity. Thread names and Reference entries are not written, so only keys and values
    ''' come back through LoadXml.
    ''' </summary>
    Private Sub SaveXmlSub(ByVal vData As DataClass)
        With vData
            For Each lKey As String In .Key
                Dim lText As New StringBuilder
                If .DataType(lKey) = DataClass.eDataType.Data Then
                    lText.Append(New String(vbTab, vData.LevelNo))
                    lText.Append("<d k=")
                    lText.Append(Chr(34))
                    lText.Append(ToHtmlEntity(lKey))
                    lText.Append(Chr(34))
                    lText.Append(" v=")
                    lText.Append(Chr(34))
                    lText.Append(ToHtmlEntity(.DataValue(lKey)))
                    lText.Append(Chr(34))
                    lText.Append(" />")
                    mFs.WriteLineNow(lText.ToString)

                ElseIf .DataType(lKey) = DataClass.eDataType.Thread Then
                    lText.Append(New String(vbTab, vData.LevelNo))
                    lText.Append("<t k=")
                    lText.Append(Chr(34))
                    lText.Append(ToHtmlEntity(lKey))
                    lText.Append(Chr(34))
                    lText.Append(">")
                    mFs.WriteLineNow(lText.ToString)

                    ' Children are written before the closing tag, so LoadXml sees an EndElement
                    ' for each t it opened.
                    .Thread(lKey).Accept(mpSaveXml)

                    mFs.WriteLineNow(New String(vbTab, vData.LevelNo) & "</t>")
                End If
            Next
        End With
    End Sub


    ''' <summary>
    ''' The root element is named by vData.ObjectKey, or by vRootName when ObjectKey is Nothing. The
    ''' names here are uppercase (D, T, K, V), and XML names are case-sensitive, so LoadXml, which
    ''' looks for lowercase t, d, k and v, does not read this form.
    ''' </summary>
    Public Function ConvertXml(ByVal vData As DataClass, ByVal vRootName As String) As System.Xml.XmlDocument
        mpDataMove = AddressOf DataMove

        mXmlDoc = New System.Xml.XmlDocument
        mCurrentElement = New Stack
        Dim lXmlDeclaration As System.Xml.XmlDeclaration = mXmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        mXmlDoc.AppendChild(lXmlDeclaration)

        Dim lRootName As String = vData.ObjectKey
        If vData.ObjectKey Is Nothing Then
            lRootName = vRootName
        End If

        ' The root is pushed so that the first DataMove call appends to it.
        mCurrentElement.Push(mXmlDoc.CreateElement(lRootName))
        mXmlDoc.AppendChild(mCurrentElement.Peek)
        vData.Accept(mpDataMove)
        mCurrentElement = Nothing

        ConvertXml = mXmlDoc
    End Function

    ''' <summary>
    ''' Values are assigned through the attribute's Value, so the XmlDocument escapes them itself
    ''' and ToHtmlEntity is not needed here.
    ''' </summary>
    Private Sub DataMove(ByVal vData As DataClass)
        With vData
            For Each lKey As String In .Key
                If .DataType(lKey) = DataClass.eDataType.Data Then
                    Dim lNode As XmlElement = mXmlDoc.CreateElement("D")
                    Dim lAttr As XmlAttribute = mXmlDoc.CreateAttribute("K")
                    lAttr.Value = lKey
                    lNode.Attributes.Append(lAttr)

                    lAttr = mXmlDoc.CreateAttribute("V")
                    lAttr.Value = .DataValue(lKey)
                    lNode.Attributes.Append(lAttr)

                    mCurrentElement.Peek.AppendChild(lNode)

                ElseIf .DataType(lKey) = DataClass.eDataType.Thread Then
                    Dim lNode As XmlElement = mXmlDoc.CreateElement("T")
                    Dim lAttr As XmlAttribute = mXmlDoc.CreateAttribute("K")
                    lAttr.Value = lKey
                    lNode.Attributes.Append(lAttr)
                    mCurrentElement.Peek.AppendChild(lNode)

                    ' Pushing before the recursion and popping after it puts a thread's entries
                    ' under its T element and later siblings back under the parent.
                    mCurrentElement.Push(lNode)
                    .Thread(lKey).Accept(mpDataMove)
                    mCurrentElement.Pop()
                End If
            Next
        End With
    End Sub

    Public Sub Load(ByVal vData As DataClass, Optional ByVal vFileName As String = "", Optional ByVal vLabel As String = "")
        ' データの読込
        LoadSub(vData, "File", vFileName, vLabel)
    End Sub

    Public Sub LoadString(ByVal vData As DataClass, ByVal vString As String, Optional ByVal vLabel As String = "")
        ' データの読込
        LoadSub(vData, "String", vString, vLabel)
    End Sub

    ''' <summary>
    ''' A vIndex of 0 behaves like LoadString; a positive vIndex inserts top-level entries starting
    ''' at that position, in file order.
    ''' </summary>
    Public Sub InsertLoadString(ByVal vData As DataClass, ByVal vString As String, Optional ByVal vLabel As String = "", Optional ByVal vIndex As Integer = 0)
        ' データの読込、インデックス指定での読込
        LoadSub(vData, "String", vString, vLabel, vIndex)
    End Sub

    ''' <summary>
    ''' In each tab-separated line, the number of empty leading fields is the depth (lSubscript).
    ''' The next field is "[!Thread]" followed by key and name, or a key followed by its value.
    ''' lLevel holds the chain of open threads, lLevelNo is the depth of the innermost one (-1 when
    ''' none is open), and lpModify is the next insert position.
    ''' </summary>
    Private Sub LoadSub(ByVal vData As DataClass, ByVal vMode As String, Optional ByVal vFileName As String = "", Optional ByVal vLabel As String = "", Optional ByVal vIndex As Integer = 0)
        ' データの読込
        Dim lLine As String
        Dim lArray() As String
        Dim lSubscript As Short
        Dim lpModify As Integer = vIndex
        Dim lLevel As Collection
        Dim lReadFlag As Boolean = False

        ' A Nothing target loads nothing.
        If vData IsNot Nothing Then
            If vMode = "File" Then
                If vFileName <> "" Then
                    mFileName = vFileName
                End If
                ReadFileOfLabelMode(vLabel)
            Else
                ReadStringOfLabelMode(vFileName, vLabel)
            End If
            lLevel = New Collection
            Dim lLevelNo As Short = -1
            For Each lLine In mReadBuffer
                lArray = Nothing
                lArray = Split(lLine, vbTab)
                ' Lines with no tab, empty lines included, are skipped; every line SaveVisit
                ' writes has at least one tab.
                If UBound(lArray) <> 0 Then
                    For lSubscript = 0 To UBound(lArray)
                        If lArray(lSubscript) <> "" Then
                            Exit For
                        End If
                    Next
                    ' A line made only of tabs leaves lSubscript past the last field and is
                    ' skipped.
                    If lSubscript <= UBound(lArray) AndAlso lArray(lSubscript) <> "" Then
                        ' A line whose first non-empty field starts with "[!#]" is skipped.
                        If Left(lArray(lSubscript), 4) <> "[!#]" Then
                            ' Filtering: lines are skipped until a top-level "[!Thread]" line with
                            ' a listed key appears. From then on every line is read, until a
                            ' top-level thread whose key is not listed.
                            If mLoadOptionOfThreadKey.Count > 0 Then
                                If lReadFlag = False Then
                                    If lArray(0) <> "[!Thread]" Then
                                        Continue For
                                    Else
                                        If UBound(lArray) >= 1 Then
                                            If mLoadOptionOfThreadKey.Exists(lArray(1)) Then
                                                lReadFlag = True
                                            Else
                                                lReadFlag = False
                                                Continue For
                                            End If
                                        Else
                                            GoTo _READ_START
                                        End If
                                    End If
                                Else
                                    If lArray(0) = "[!Thread]" Then
                                        If UBound(lArray) >= 1 Then
                                            If mLoadOptionOfThreadKey.Exists(lArray(1)) Then
                                                lReadFlag = True
                                            Else
                                                lReadFlag = False
                                                Continue For
                                            End If
                                        End If
                                    End If
                                End If
                            End If

_READ_START:

                            With lLevel
                                ' Both halves reduce to lLevelNo >= lSubscript, so threads are
                                ' popped until the innermost one sits one level above this line.
                                ' Example: with threads open at depths 0 and 1 (lLevelNo 1), a
                                ' depth-1 line pops one and attaches to the depth-0 thread.
                                Do While (lLevelNo >= lSubscript And lSubscript = 0) Or (lLevelNo >= lSubscript And lSubscript <> 0)
                                    .Remove(.Count)
                                    lLevelNo = lLevelNo - 1
                                Loop
                            End With
                            If lArray(lSubscript) = "[!Thread]" Then
                                If lSubscript = 0 Then
                                    With DirectCast(vData, DataClass)
                                        Dim lp As DataClass
                                        If lpModify = 0 Then
                                            ' Field lSubscript + 2 is the thread name, which
                                            ' SaveVisit always writes.
                                            lp = .CreateThread(Decode(lArray(lSubscript + 1)))
                                            lp.Name = Decode(lArray(lSubscript + 2))
                                        Else
                                            ' 指定された階層にスレッドを作成
                                            Dim lObjKey As String = Decode(lArray(lSubscript + 1))
                                            Dim lno As Integer = 1
                                            ' A taken key gets the smallest free numeric suffix:
                                            ' if "A" and "A1" exist, the new thread becomes "A2".
                                            If .Exists(lObjKey) Then
                                                Do Until Not .Exists(lObjKey & lno)
                                                    lno += 1
                                                Loop
                                                lp = .InsertThread(lpModify, lObjKey & lno)
                                                lp.Name = Decode(lArray(lSubscript + 2))
                                            Else
                                                lp = .InsertThread(lpModify, lObjKey)
                                                lp.Name = Decode(lArray(lSubscript + 2))
                                            End If

                                            ' Advancing the position keeps inserted top-level
                                            ' entries in file order.
                                            lpModify += 1
                                        End If
                                        lLevel.Add(lp)
                                        lLevelNo = lLevelNo + 1
                                    End With
                                Else
                                    ' Deeper threads are created under the innermost open thread,
                                    ' which is lLevel's last item because Collection is 1-based.
                                    Dim lp As DataClass = lLevel(lLevel.Count).CreateThread(Decode(lArray(lSubscript + 1)))
                                    lp.Name = Decode(lArray(lSubscript + 2))
                                    lLevel.Add(lp)
                                    lLevelNo = lLevelNo + 1
                                End If
                            Else
                                If lSubscript = 0 Then
                                    If lpModify = 0 Then
                                        ' AddData receives the value first and the key second,
                                        ' matching the key TAB value line layout.
                                        vData.AddData(Decode(lArray(lSubscript + 1)), Decode(lArray(lSubscript)))
                                    Else
                                        vData.InsertData(lpModify, Decode(lArray(lSubscript + 1)), Decode(lArray(lSubscript)))
                                        lpModify = lpModify + 1
                                    End If
                                Else
                                    ' Nested data goes to the innermost open thread.
                                    lLevel(lLevel.Count).AddData(Decode(lArray(lSubscript + 1)), Decode(lArray(lSubscript)))
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            lLevel = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Nothing is read until an element named vRootName starts, and reading stops at its end tag,
    ''' so other content in the file is ignored. lLevel holds threads opened by t elements; d
    ''' elements add data to the top thread, or to vData when no thread is open. XmlReader unescapes
    ''' the attribute values that ToHtmlEntity wrote.
    ''' </summary>
    Public Sub LoadXml(ByVal vData As DataClass, ByVal vFileName As String, ByVal vRootName As String)
        Dim lReader As XmlReader = XmlReader.Create(vFileName)
        Dim lLevel As New Stack
        Dim lReadFlag As Boolean = False

        Try
        Do While lReader.Read()
            Select Case lReader.NodeType

                Case XmlNodeType.Element
                    If lReader.Name = vRootName Then
                        lReadFlag = True
                    End If

                    If lReadFlag Then
                        Dim lp As DataClass = vData
                        If lLevel.Count > 0 Then
                            lp = lLevel.Peek
                        End If
                        ' The new thread is pushed so that nested d and t elements attach to it.
                        If lReader.Name = "t" Then
                            If lReader.GetAttribute("k") IsNot Nothing Then
                                lLevel.Push(lp.CreateThread(lReader.GetAttribute("k")))
                            End If
                        ElseIf lReader.Name = "d" Then
                            If lReader.GetAttribute("k") IsNot Nothing And lReader.GetAttribute("v") IsNot Nothing Then
                                lp.AddData(lReader.GetAttribute("v"), lReader.GetAttribute("k"))
                            End If
                        End If
                    End If

                Case XmlNodeType.EndElement
                    If lReadFlag Then
                        If lReader.Name = "t" Then
                            ' Each </t> closes the thread pushed by its start tag.
                            lLevel.Pop()
                        ElseIf lReader.Name = vRootName Then
                            lReadFlag = False
                        End If
                    End If

            End Select
        Loop

        Finally
            ' The reader is closed even if Read throws on malformed XML.
            lReader.Close()
        End Try
    End Sub

    Private Sub ReadFile(ByVal vStartNo As Integer, ByVal vEndNo As Integer)
        Dim lLine As Integer

        mReadBuffer.Clear()
        ' A missing file leaves mReadBuffer empty.
        If File.Exists(mFileName) Then
            Dim fst As New System.IO.FileStream(mFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            Dim ts As New StreamReader(fst, mEncoding)
            Try

                If vStartNo = 0 Then
                    vStartNo = 1
                End If
                If vEndNo = 0 Then
                    vEndNo = 9999999
                End If
                lLine = 1
                Do Until ts.EndOfStream Or lLine >= vEndNo
                    Dim lText As String = ts.ReadLine
                    If lLine >= vStartNo Then
                        mReadBuffer.Add(lText)
                    End If
                    lLine = lLine + 1
                Loop

            Finally
                If Not ts Is Nothing Then
                    DirectCast(ts, System.IDisposable).Dispose()
                End If
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Collects only the body lines after vLabel's header and stops at the next header of a
    ''' different label. The header itself and everything before it are skipped. A missing file or
    ''' label leaves mReadBuffer empty.
    ''' </summary>
    Private Sub ReadFileOfLabelMode(ByVal vLabel As String)
        Dim lLine As Integer
        Dim lText As String

        mReadBuffer.Clear()
        If File.Exists(mFileName) Then

            Dim fst As New System.IO.FileStream(mFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            Dim ts As New StreamReader(fst, mEncoding)
            Try

                Dim lFlag As Boolean
                lLine = 1
                Do Until ts.EndOfStream
                    lText = ts.ReadLine
                    ' The Like pattern matches a line that starts with "[!LABEL_" and contains a
                    ' later "]"; [[] and []] match literal brackets.
                    If lText Like "[[]!LABEL_*[]]*" Then
                        ' This is a prefix test, because a header continues with a tab and its
                        ' line count.
                        If Left(lText, Len("[!LABEL_" & vLabel & "]")) = "[!LABEL_" & vLabel & "]" Then
                            lFlag = True
                        Else
                            If lFlag Then
                                ' Leaving through Exit Sub inside the Try still runs the Finally,
                                ' so the reader is disposed.
                                Exit Sub
                            End If
                        End If
                    Else
                        If lFlag Then
                            mReadBuffer.Add(lText)
                        End If
                    End If
                    lLine = lLine + 1
                Loop
            Finally
                If Not ts Is Nothing Then
                    DirectCast(ts, System.IDisposable).Dispose()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Applies the same selection as ReadFileOfLabelMode to a string split only on CRLF, so text
    ''' that uses bare LF stays one line; a Nothing string gives an empty buffer.
    ''' </summary>
    Private Sub ReadStringOfLabelMode(ByVal vString As String, ByVal vLabel As String)
        Dim lLine As Integer = 0

        mReadBuffer.Clear()
        If Not vString Is Nothing Then
            Dim lText As String
            Dim lFlag As Boolean
            For Each lText In Split(vString, vbCrLf)
                If lText Like "[[]!LABEL_*[]]*" Then
                    If Left(lText, Len("[!LABEL_" & vLabel & "]")) = "[!LABEL_" & vLabel & "]" Then
                        lFlag = True
                    Else
                        If lFlag Then
                            Exit Sub
                        End If
                    End If
                Else
                    If lFlag Then
                        mReadBuffer.Add(lText)
                    End If
                End If
                lLine = lLine + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole file, headers included, for Save to copy back, and records each header line
    ''' in mIndex.
    ''' </summary>
    Private Sub ReadFileOfLabelAnalyze()
        Dim lLine As Integer
        Dim lText As String

        mReadBuffer.Clear()
        mIndex.Clear()
        If File.Exists(mFileName) Then
            Dim fst As New System.IO.FileStream(mFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            Dim ts As New StreamReader(fst, mEncoding)

            Try
                lLine = 1
                Do Until ts.EndOfStream
                    lText = ts.ReadLine
                    If lText Like "[[]!LABEL_*[]]*" Then
                        ' The key is the text before the first tab, such as "[!LABEL_A]" from
                        ' "[!LABEL_A]<TAB>3", and the value is the current line number.
                        mIndex.AddData(CStr(lLine), lText.Split(CType(vbTab, Char))(0))
                    End If
                    mReadBuffer.Add(lText)
                    lLine = lLine + 1
                Loop
            Finally
                If Not ts Is Nothing Then
                    DirectCast(ts, System.IDisposable).Dispose()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns a header's second tab field, its line count, converted to Integer; for example,
    ''' "[!LABEL_A]&lt;TAB&gt;3" gives 3. Fewer than two fields gives 0, and a non-numeric field
    ''' throws on conversion.
    ''' </summary>
    Private Function GetLineTotal(ByVal vString As String) As Integer
        Dim lRet As Integer = 0
        If vString.Split(CType(vbTab, Char)).GetLength(0) >= 2 Then

            lRet = (vString.Split(CType(vbTab, Char))(1))
        End If
        Return lRet
    End Function

    ''' <summary>
    ''' Appends one line per entry to mWriteBuffer in .Key order, indented by LevelNo - 1 tabs so
    ''' LoadSub can rebuild the nesting from the empty leading fields. Data is written as key TAB
    ''' value, and threads as "[!Thread]" TAB key TAB name, followed at once by their children.
    ''' </summary>
    Public Sub SaveVisit(ByVal vObj As DataClass)
        Dim lFunc As New DataClass.DelegateVisit(AddressOf SaveVisit)
        Dim lKey As String

        With vObj
            For Each lKey In .Key
                If .DataType(lKey) = DataClass.eDataType.Data Then
                    mWriteBuffer.Add(New String(vbTab, .LevelNo - 1) & Encode(lKey) & vbTab & Encode(.DataValue(lKey)))
                ' Reference entries produce no line, and any other type falls to Else and is
                ' written as a thread.
                ElseIf .DataType(lKey) = DataClass.eDataType.Reference Then
                Else
                    mWriteBuffer.Add(New String(vbTab, .LevelNo - 1) & "[!Thread]" & vbTab & Encode(lKey) & vbTab & Encode(.Thread(lKey).Name))
                    .Thread(lKey).Accept(lFunc)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Turns tabs and line breaks into tokens so that an entry stays on one line. CRLF is replaced
    ''' before lone CR and LF, so "a&lt;CR&gt;&lt;LF&gt;b" becomes "a[!CrLf]b" and not two tokens.
    ''' </summary>
    Private Function Encode(ByVal vText As String) As String
        Dim lBuilder As New StringBuilder(vText)
        lBuilder.Replace(vbTab, "[!Tab]")
        lBuilder.Replace(vbCrLf, "[!CrLf]")
        lBuilder.Replace(vbCr, "[!Cr]")
        lBuilder.Replace(vbLf, "[!Lf]")
        Return lBuilder.ToString
    End Function

    ''' <summary>
    ''' Reverses Encode in the same order, so "[!CrLf]" comes back as one CRLF pair.
    ''' </summary>
    Private Function Decode(ByVal vText As String) As String
        Dim lBuilder As New StringBuilder(vText)
        lBuilder.Replace("[!Tab]", vbTab)
        lBuilder.Replace("[!CrLf]", vbCrLf)
        lBuilder.Replace("[!Cr]", vbCr)
        lBuilder.Replace("[!Lf]", vbLf)
        Return lBuilder.ToString
    End Function


    ' ********* HTML Entity への変換

#Region "HtmlEntity_Functions"
    ''' <summary>
    ''' &amp; is replaced first so the entities added afterwards are not escaped again. CR and LF
    ''' become character references because XML readers turn literal line breaks in attribute values
    ''' into spaces. Nothing also returns "", since VB compares Nothing as equal to an empty string.
    ''' </summary>
    Public Function ToHtmlEntity(ByVal vString As String) As String
        ' 半角の記号を HTML Entity へ変換します
        If vString = "" Then
            ToHtmlEntity = ""
        Else
            Dim lBuilder As New StringBuilder(vString)
            lBuilder.Replace("&", "&amp;")
            lBuilder.Replace("<", "&lt;")
            lBuilder.Replace(">", "&gt;")
            lBuilder.Replace(ControlChars.Quote, "&quot;")
            lBuilder.Replace("'", "&#39;")
            lBuilder.Replace(ControlChars.Cr, "&#xD;")
            lBuilder.Replace(ControlChars.Lf, "&#xA;")
            ToHtmlEntity = lBuilder.ToString
        End If
    End Function

    ''' <summary>
    ''' &amp;amp; is decoded last, so "&amp;amp;lt;" becomes "&amp;lt;" and not "&lt;".
    ''' </summary>
    Public Function ToText(ByVal vString As String) As String
        ' 半角の記号を HTML Entity へ逆変換します
        If vString = "" Then
            ToText = ""
        Else
            Dim lBuilder As New StringBuilder(vString)
            lBuilder.Replace("&lt;", "<")
            lBuilder.Replace("&gt;", ">")
            lBuilder.Replace("&quot;", ControlChars.Quote)
            lBuilder.Replace("&#39;", "'")
            lBuilder.Replace("&#xD;", ControlChars.Cr)
            lBuilder.Replace("&#xA;", ControlChars.Lf)
            lBuilder.Replace("&amp;", "&")
            ToText = lBuilder.ToString
        End If
    End Function

#End Region

End Class
