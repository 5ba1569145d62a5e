' Converts between JSON text and a DataClass tree. Parsing hands the text to StringTokenizerOfJson
' and ParseOfJsonClass, then replaces Data with the result; reading a file decodes it first and
' parses it the same way. Writing first sets the escape flags, then walks the tree with
' Data.Accept using StringifyProc as the visitor. The visitor appends to a shared StringBuilder,
' and a stack of open containers decides between "key":value and bare-value output. The finished
' text is returned, or written to the file in one piece. The escape flags, stack, indent string
' and builder are fields reset at the start of each stringify or write, so one instance must not
' run two of these at once.
Option Explicit On

Public Class JsonClass

    Private mData As DataClass
    Private mEncoding As Text.Encoding

    ''' <summary>
    ''' Stack of open containers; Peek tells StringifyProc whether the items being written belong to
    ''' a hash or an array.
    ''' </summary>
    Private mCurrentType As Stack(Of SaveJsonCurrentType)
    ''' <summary>
    ''' Offset added to each node's LevelNo when indenting: lowered by one on entering a hash or
    ''' array node and restored on leaving it.
    ''' </summary>
    Private mIndentAdjustment As Integer = 0
    ''' <summary>
    ''' Text repeated once per indent level; empty means compact output with no indentation and no
    ''' line breaks, since AppendNewLine checks it too.
    ''' </summary>
    Private mIndentString As String = ""

    ' ファイル
    Private mFs As FileStreamClass
    ' Stringify
    Private mpSaveJson As DataClass.DelegateVisit
    Private mSb As System.Text.StringBuilder
    Private mEscape As Boolean
    Private mEscapeUnicode As Boolean
    Private mEscape2ByteOverUnicode As Boolean

    ' プロパティをセット

    Property Data As DataClass
        Get
            Return mData
        End Get
        Set(value As DataClass)
            mData = value
        End Set
    End Property

    Property StringBuilder As System.Text.StringBuilder
        Get
            Return mSb
        End Get
        Set(value As System.Text.StringBuilder)
            mSb = value
        End Set
    End Property


    Property Encoding As System.Text.Encoding
        Get
            Return mEncoding
        End Get
        Set(aValue As System.Text.Encoding)
            ' Nothing is ignored, so the field keeps its last encoding; each ReadFile and
            ' WriteFile overload still overwrites it, and the shorter ones set UTF-8 without BOM.
            If aValue IsNot Nothing Then
                mEncoding = aValue
            End If
        End Set
    End Property


    Property IndentString As String
        Get
            Return mIndentString
        End Get
        Set(value As String)
            mIndentString = value
        End Set
    End Property


    ' Json書式
    Public Sub New()
        mData = New DataClass
        ' UTF-8 without a byte order mark is the default for both reading and writing.
        mEncoding = New Text.UTF8Encoding(False)
    End Sub

    Public Sub New(aData As DataClass)
        mData = aData
        mEncoding = New Text.UTF8Encoding(False)
    End Sub

    '
    ' Parse: mData にセット
    ' 


    Public Sub Parse(aString As String)
        ParseSub(aString, True)
    End Sub

    Public Sub Parse(aString As String, aDoUnEscape As Boolean)
        ParseSub(aString, aDoUnEscape)
    End Sub

    Private Sub ParseSub(aString As String, aDoUnEscape As Boolean)
        ' aDoUnEscape goes to the tokenizer, which decides whether escape sequences in values are
        ' decoded; the parsed tree replaces Data entirely rather than merging into it.
        Dim vToken As New StringTokenizerOfJson(aString, aDoUnEscape)
        Dim vParse As New ParseOfJsonClass(vToken)
        vParse.Entry()
        mData = vParse.Data
    End Sub

    '
    ' ファイル読み込み mData にセット
    ' 

    Public Sub ReadFile(aFileName As String)
        mEncoding = New Text.UTF8Encoding(False)
        ReadFileSub(aFileName, True)
    End Sub

    Public Sub ReadFile(aFileName As String, aDoUnEscape As Boolean)
        mEncoding = New Text.UTF8Encoding(False)
        ReadFileSub(aFileName, aDoUnEscape)
    End Sub

    Public Sub ReadFile(aFileName As String, aDoUnEscape As Boolean, aEncoding As System.Text.Encoding)
        mEncoding = aEncoding
        ReadFileSub(aFileName, aDoUnEscape)
    End Sub
    Private Sub ReadFileSub(aFileName As String, aDoUnEscape As Boolean)
        Dim vFs As New FileStreamClass
        vFs.Encoding = mEncoding
        vFs.ReadToEnd(aFileName)
        ' Only the first element of the reader's Data collection is parsed as the JSON text.
        Parse(vFs.Data(0), aDoUnEscape)
    End Sub

    ' write
    Public Sub WriteFile(aFileName As String)
        ' The shorter WriteFile overloads default to Basic escaping and UTF-8 without BOM; only
        ' the four-argument form keeps a caller-supplied encoding.
        SetEscapeFlag(EscapeType.Basic)
        mEncoding = New Text.UTF8Encoding(False)
        WriteFileSub(aFileName, "")
    End Sub

    Public Sub WriteFile(aFileName As String, aIndent As String)
        SetEscapeFlag(EscapeType.Basic)
        mEncoding = New Text.UTF8Encoding(False)
        WriteFileSub(aFileName, aIndent)
    End Sub

    Private Sub SetEscapeFlag(aEscapeType As EscapeType)
        mEscape = False
        mEscapeUnicode = False
        mEscape2ByteOverUnicode = False

        ' EscapeType is a bit set, so values combine with Or: Basic Or Unicode (3) turns on
        ' mEscape and mEscape2ByteOverUnicode. When UnicodeAll and Unicode are both set,
        ' AppendString applies only the UnicodeAll escaping.
        If aEscapeType <> EscapeType.None Then
            If (aEscapeType And EscapeType.Basic) = EscapeType.Basic Then
                mEscape = True
            End If
            If (aEscapeType And EscapeType.UnicodeAll) = EscapeType.UnicodeAll Then
                mEscapeUnicode = True
            End If
            If (aEscapeType And EscapeType.Unicode) = EscapeType.Unicode Then
                mEscape2ByteOverUnicode = True
            End If
        End If
    End Sub

    Public Sub WriteFile(aFileName As String, aIndent As String, aEscapeType As EscapeType)
        SetEscapeFlag(aEscapeType)
        mEncoding = New Text.UTF8Encoding(False)
        WriteFileSub(aFileName, aIndent)
    End Sub

    Public Sub WriteFile(aFileName As String, aIndent As String, aEscapeType As EscapeType, aEncoding As System.Text.Encoding)
        SetEscapeFlag(aEscapeType)
        mEncoding = aEncoding
        WriteFileSub(aFileName, aIndent)
    End Sub

    Private Sub WriteFileSub(aFileName As String, aIndent As String)
        ' The whole document is built in memory and written with one WriteNow call; the Finally
        ' closes the writer even if the walk throws.
        mpSaveJson = AddressOf StringifyProc
        mSb = New System.Text.StringBuilder

        mFs = New FileStreamClass(aFileName, False, mEncoding, "")
        Try
            ' Stack and indent are reset here so state from an earlier call cannot leak into this
            ' output.
            mCurrentType = New Stack(Of SaveJsonCurrentType)
            mIndentString = aIndent
            mData.Accept(mpSaveJson)
            mFs.WriteNow(mSb.ToString)
        Finally
            mFs.CloseWriterHandle()
        End Try
    End Sub

    ' Json書式化
    ' 文字列を返す

    Public Function Stringify(aIndent As String) As String
        SetEscapeFlag(EscapeType.Basic)
        Return StringifySub(aIndent)
    End Function

    Public Function Stringify(aIndent As String, aEscapeType As EscapeType) As String
        SetEscapeFlag(aEscapeType)
        Return StringifySub(aIndent)
    End Function


    ''' <summary>
    ''' Public, so it can be called directly, but it then uses whatever escape flags the last
    ''' Stringify or WriteFile call left set.
    ''' </summary>
    Public Function StringifySub(aIndent As String) As String
        mpSaveJson = AddressOf StringifyProc
        mSb = New System.Text.StringBuilder
        mCurrentType = New Stack(Of SaveJsonCurrentType)
        mIndentString = aIndent
        mData.Accept(mpSaveJson)
        Return mSb.ToString
    End Function


    '
    ' コールバック処理
    '

    Private Sub StringifyProc(aData As DataClass)

        ' Visitor for one node: only child entries of type Thread are emitted. A child keyed
        ' "hash" or "array" opens a container whose bracket comes from the child's Name; the
        ' visitor recurses into it and then closes it with vComma, the closing text chosen when it
        ' opened. Any other child is a member of the innermost open container. It is written as
        ' "key":value under a hash or as a bare value under an array, or recursed into when it has
        ' no "value" entry.
        Dim vComma As String = ""

        For Each vKey As String In aData.Key
            If aData.DataType(vKey) = DataClass.eDataType.None Then
                ' Thread 以外は処理しない
            ElseIf aData.DataType(vKey) <> DataClass.eDataType.Thread Then
                ' Thread 以外は処理しない
            Else
                Dim vData As DataClass = aData.Thread(vKey)

                If vKey = "hash" OrElse vKey = "array" Then
                    ' hash と array の判別
                    mIndentAdjustment -= 1

                    If vData.Name = "hash" Then
                        AppendWriteSpace(aData.LevelNo + mIndentAdjustment)
                        mSb.Append("{")
                        ' No comma follows the closing bracket when there is no grandparent, or
                        ' when the grandparent's Count equals what its Item returns for the
                        ' parent's name; every other container closes with a trailing comma.
                        If vData.Parent.Parent Is Nothing Then
                            vComma = "}"
                        Else
                            With vData.Parent.Parent
                                If .Count = .Item(aData.Thread(vKey).Parent.Name) Then
                                    vComma = "}"
                                Else
                                    vComma = "},"
                                End If
                            End With
                        End If
                        mCurrentType.Push(SaveJsonCurrentType.Hash)
                        AppendNewLine()
                    Else
                        AppendWriteSpace(aData.LevelNo + mIndentAdjustment)
                        mSb.Append("[")
                        If vData.Parent.Parent Is Nothing Then
                            vComma = "]"
                        Else
                            With vData.Parent.Parent
                                If .Count = .Item(aData.Thread(vKey).Parent.Name) Then
                                    vComma = "]"
                                Else
                                    vComma = "],"
                                End If
                            End With
                        End If
                        mCurrentType.Push(SaveJsonCurrentType.Aarray)
                        AppendNewLine()
                    End If

                    ' Recursion writes the container's members before its closing bracket; popping
                    ' only after the close keeps the stack matching the nesting.
                    vData.Accept(mpSaveJson)

                    AppendWriteSpace(aData.LevelNo + mIndentAdjustment)
                    mSb.Append(vComma)
                    AppendNewLine()

                    mIndentAdjustment += 1
                    mCurrentType.Pop()
                Else
                    ' vKey は hash か array ではなく key と値と セットアイテム

                    If mCurrentType.Peek() = SaveJsonCurrentType.Hash Then
                        ' *  Hash
                        ' アイテム
                        If vData.Exists("value") Then

                            ' *  Hash Item
                            AppendWriteSpace(aData.LevelNo + mIndentAdjustment)
                            ' A value_type of "string" is quoted and escaped; any other type is
                            ' appended raw, so numbers and literals stay bare.
                            If vData.DataValue("value_type") = "string" Then
                                ' 文字列
                                mSb.Append("""")
                                AppendString(vKey).Append(""":""")
                                AppendString(vData.DataValue("value")).Append("""")
                            Else
                                ' 数値型
                                mSb.Append("""")
                                AppendString(vKey).Append(""":")
                                mSb.Append(vData.DataValue("value"))
                            End If
                            With vData.Parent
                                ' A comma follows the item unless the parent's Count equals its
                                ' Item for this key, the same end test used for containers.
                                If .Count <> .Item(vKey) Then
                                    mSb.Append(",")
                                End If
                            End With
                            AppendNewLine()

                        Else

                            ' *  Hash Item キーのみ

                            AppendWriteSpace(aData.LevelNo + mIndentAdjustment)

                            mSb.Append("""")
                            AppendString(vKey).Append(""":")
                            AppendNewLine()
                            ' A key without a value of its own is written as "key": plus a line
                            ' break, and the nested node written by this recursion supplies the
                            ' value.
                            vData.Accept(mpSaveJson)

                        End If

                    ElseIf mCurrentType.Peek() = SaveJsonCurrentType.Aarray Then

                        ' *  Array

                        ' アイテム
                        If vData.Exists("value") Then
                            ' *  Array リストのみ

                            AppendWriteSpace(aData.LevelNo + mIndentAdjustment)
                            If vData.DataValue("value_type") = "string" Then
                                ' 文字列
                                mSb.Append("""")
                                AppendString(vData.DataValue("value")).Append("""")
                            Else
                                ' 数値型
                                mSb.Append(vData.DataValue("value"))
                            End If
                            With vData.Parent
                                If .Count <> .Item(vKey) Then
                                    mSb.Append(",")
                                End If
                            End With
                            AppendNewLine()

                        Else

                            ' * アイテム

                            vData.Accept(mpSaveJson)

                        End If


                    End If


                End If
            End If
        Next

    End Sub


    Private Sub AppendWriteSpace(aLevel As Integer)
        If mIndentString.Length = 0 Then

        Else
            ' StringBuilder.Insert with a count repeats the indent: indent "  " at level 3 gives
            ' six spaces.
            Dim s As String = New System.Text.StringBuilder().Insert(0, mIndentString, aLevel).ToString
            mSb.Append(s)
        End If
    End Sub

    Private Sub AppendNewLine()
        If mIndentString.Length = 0 Then

        Else
            mSb.Append(Environment.NewLine)
        End If
    End Sub

    Private Function AppendString(aString As String) As System.Text.StringBuilder
        Dim vString As String = aString
        If mEscape Then
            vString = EscapeString(vString)
        End If
        If mEscapeUnicode Then
            vString = EscapeStringOfUnicode(vString)
        ElseIf mEscape2ByteOverUnicode Then
            vString = EscapeStringOf2ByteOrverUnicode(vString)
        End If
        Return mSb.Append(vString)
    End Function

    ''' <summary>
    ''' None is never pushed in this class; Hash and Aarray are pushed as containers open.
    ''' </summary>
    Private Enum SaveJsonCurrentType
        None
        Hash
        Aarray
    End Enum

    '
    ' エスケープ処理
    '

    Public Function EscapeString(aString As String) As String
        Dim sb As New System.Text.StringBuilder(aString)
        ' Backslash is replaced first; otherwise the backslashes added for quotes and control
        ' characters would be doubled again, turning " into \\\" instead of \".
        sb.Replace("\", "\\")
        ' Forward slashes are escaped as well, so a/b is written as a\/b.
        sb.Replace("/", "\/")
        sb.Replace("""", "\""")
        sb.Replace(vbCr, "\r")
        sb.Replace(vbLf, "\n")
        sb.Replace(vbTab, "\t")
        sb.Replace(vbBack, "\b")
        sb.Replace(vbFormFeed, "\f")
        Return sb.ToString
    End Function

    ' UNICODE の２バイト文字のエスケープ
    Public Function EscapeStringOf2ByteOrverUnicode(aString As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim uTF8EncodingNoBom As System.Text.Encoding = New System.Text.UTF8Encoding(False)
        Dim s As New System.Globalization.StringInfo(aString)
        ' Works per text element rather than per Char and keeps only elements that encode to one
        ' UTF-8 byte; anything longer, including a surrogate pair, goes whole to
        ' EscapeStringOfUnicode.
        For vIdx As Integer = 0 To s.LengthInTextElements - 1
            Dim gStr As String = s.SubstringByTextElements(vIdx, 1)
            If uTF8EncodingNoBom.GetByteCount(gStr) = 1 Then
                sb.Append(gStr)
            Else
                sb.Append(EscapeStringOfUnicode(gStr))
            End If
        Next
        Return sb.ToString
    End Function

    ' UNICODE のエスケープ
    Public Function EscapeStringOfUnicode(aString As String) As String

        Dim vIdx = 1
        Dim a1byte As Byte
        Dim sb = New System.Text.StringBuilder
        Dim vEncoding As System.Text.Encoding = System.Text.Encoding.Unicode
        Dim vUnicodeEncoded As Byte() = vEncoding.GetBytes(aString)

        For Each vByte As Byte In vUnicodeEncoded
            If vIdx Mod 2 = 1 Then
                sb.Append("\u")
                a1byte = vByte
            Else
                sb.Append(String.Format("{0:X2}", vByte)).Append(String.Format("{0:X2}", a1byte))
            End If
            vIdx = vIdx + 1
        Next
        Return sb.ToString
    End Function

    ' エスケープフラグ
    Public Enum EscapeType
        ''' <summary>
        ''' Powers of two, so the values can be combined as flags.
        ''' </summary>
        None = 0
        Basic = 1
        Unicode = 2
        UnicodeAll = 4
    End Enum

End Class
