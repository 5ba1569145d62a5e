' Implements macros for reading and writing fields of a current record, for transactions, for
' command output and for page-split data. Each macro is a subclass of BaseMacroMethodClass. Its
' Method receives the macro's argument list and returns the text that replaces the macro call.
' Every class keeps the AppMacroClass it was built with and reaches named processing results
' through that object's DataManager: text readers (SvReader), SQLite readers and connections,
' command output and split page data. Most macros take the processing name from the first
' argument, check that it exists and is of the right kind, then act on it. Failures surface as
' AppException messages that include the macro name.
Option Explicit On 
Option Strict On


Imports BelvoRo.Text

''' <summary>
''' TFLからGetFieldValueマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目指定で値を返す</remarks>
Public Class MacroMethod_GetFieldValue
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor; every lookup goes through its DataManager, so it must be the
    ''' instance holding the processing results referred to by name.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Exactly two arguments are required: the processing name and an item number. Any other
        ' count fails before DataManager is consulted.
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        ' Removing the name from the caller's list leaves the item number at index 0. The list is
        ' the caller's own object, so the caller sees it shortened.
        aArg.RemoveAt(0)

        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' Only text readers and SQLite readers have a current record to read from. Every other
        ' kind of processing goes to the Else branch error.
        If Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) OrElse Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SQLiteDataReader) Then
            Try
                Dim vItem As Integer = 0
                ' A non-numeric item such as "A" raises AppException here. Because this is inside
                ' the Try, the general Catch below catches it and rethrows it with the generic
                ' error prefix and the original text appended.
                If Not Integer.TryParse(aArg(0).ToString(), vItem) Then
                    Throw New AppException(String.Format("{0}マクロの引数で指定された項目番号が数値ではありません。処理名=""{1}""", mMacroName, vProcName))
                End If

                If Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) Then
                    ' The number is handed to SvReader.GetItem unchanged. If the reader raises
                    ' IndexOutOfRangeException, the Catch turns it into the "item number does not
                    ' exist" message.
                    Return Me.mMacroClass.DataManager.GetSvReaderByName(vProcName).GetItem(vItem)
                ElseIf Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SQLiteDataReader) Then
                    Dim vData As String() = Me.mMacroClass.DataManager.GetRecordByName(vProcName)
                    ' The SQLite record array is zero-based while the macro argument is one-based.
                    ' So item 3 reads vData(2), and item 0 becomes -1 and is rejected by the
                    ' bounds check below.
                    vItem -= 1
                    If vItem < 0 OrElse vData.Length <= vItem Then
                        ' Raising IndexOutOfRangeException here sends both bounds failures to the
                        ' same "item number does not exist" message that the SvReader path
                        ' produces.
                        Throw New IndexOutOfRangeException()
                    End If
                    Return vData(vItem)
                End If
            Catch ex As IndexOutOfRangeException
                Throw New AppException(String.Format("{0}マクロの引数で指定された項目番号が存在しません。", mMacroName))
            Catch ex As Exception
                Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
            End Try
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。テキスト読み込み処理名かSQL実行処理名を指定してください。処理名=""{1}""", mMacroName, vProcName))
        End If

        Return ""
    End Function
End Class

''' <summary>
''' TFLからSetFieldValueマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目位置指定で項目の値を設定する</remarks>
Public Class MacroMethod_SetFieldValue
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor, used to find the text reader whose current record is written.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Exactly three arguments are required: processing name, item number and new value. After
        ' the name is removed, the number is at index 0 and the value at index 1.
        If aArg.Count <> 3 Then
            Throw New AppException(String.Format("{0}マクロの引数は3個指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        aArg.RemoveAt(0)

        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' Writing is accepted only for text readers. SQLite reader results go to the Else branch
        ' error, even though GetFieldValue can read them.
        If Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) Then
            Try
                Dim vItem As Integer = 0
                ' As in GetFieldValue, this AppException is raised inside the Try, so the general
                ' Catch rethrows it with the generic prefix.
                If Not Integer.TryParse(aArg(0).ToString(), vItem) Then
                    Throw New AppException(String.Format("{0}マクロの引数で指定された項目番号が数値ではありません。処理名=""{1}""", mMacroName, vProcName))
                End If

                If Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) Then
                    ' The new value goes into the reader found by name. How the item number maps
                    ' to a column is left to SetItem, and an IndexOutOfRangeException from it
                    ' becomes the "item number does not exist" message.
                    Me.mMacroClass.DataManager.GetSvReaderByName(vProcName).SetItem(vItem, aArg(1).ToString())
                End If
            Catch ex As IndexOutOfRangeException
                Throw New AppException(String.Format("{0}マクロの引数で指定された項目番号が存在しません。", mMacroName))
            Catch ex As Exception
                Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
            End Try
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。テキスト読み込み処理名を指定してください。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' A setter produces no text, so the macro call is replaced by an empty string.
        Return ""
    End Function
End Class

''' <summary>
''' TFLからGetFieldValuesInCsvマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目位置指定で項目の値をCSV形式で返す</remarks>
Public Class MacroMethod_GetFieldValuesInCsv
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor; the formatting work is delegated to its GetFieldValuesSub.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' At least the processing name and one item number are needed. Every argument after the
        ' name is an item number, so any number of fields can be listed.
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        aArg.RemoveAt(0)

        ' Fixed CSV settings: comma separator, escaping on, a double quote as the enclose
        ' character, and enclose-all off. Name validation and field selection happen inside
        ' GetFieldValuesSub.
        Return Me.mMacroClass.GetFieldValuesSub(vProcName, aArg, ",", True, """", False)
    End Function
End Class

''' <summary>
''' TFLからGetFieldValuesInTsvマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目位置指定で項目の値をTSV形式で返す</remarks>
Public Class MacroMethod_GetFieldValuesInTsv
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        aArg.RemoveAt(0)

        ' Same settings as the CSV macro except that fields are separated by a tab.
        Return Me.mMacroClass.GetFieldValuesSub(vProcName, aArg, vbTab, True, """", False)
    End Function
End Class

''' <summary>
''' TFLからGetFieldValuesInSvマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目位置指定で項目の値をSV形式で返す</remarks>
Public Class MacroMethod_GetFieldValuesInSv
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor; the formatting is delegated to its GetFieldValuesSub with
    ''' caller-chosen settings.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Five settings come before the item numbers: name, separator, escape flag, enclose
        ' character and enclose-all flag. At least one item number must follow, hence six.
        If aArg.Count < 6 Then
            Throw New AppException(String.Format("{0}マクロの引数は6個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        Dim vSeparator As String = aArg(1)
        Dim vEscape As Boolean
        ' Only the exact text "有" turns escaping on. Any other value, including an empty argument,
        ' leaves it off.
        If aArg(2) = "有" Then
            vEscape = True
        Else
            vEscape = False
        End If
        Dim vEncloseChar As String = aArg(3)
        Dim vEncloseAll As Boolean
        ' The enclose-all flag follows the same rule: only "有" sets it.
        If aArg(4) = "有" Then
            vEncloseAll = True
        Else
            vEncloseAll = False
        End If
        ' The five removals strip the settings so only item numbers remain. For example, arguments
        ' P, |, 有, ", 無, 1, 3 leave 1 and 3 in aArg.
        aArg.RemoveAt(0)
        aArg.RemoveAt(0)
        aArg.RemoveAt(0)
        aArg.RemoveAt(0)
        aArg.RemoveAt(0)

        ' The remaining item numbers and the parsed settings go to the same helper that the CSV
        ' and TSV macros use.
        Return Me.mMacroClass.GetFieldValuesSub(vProcName, aArg, vSeparator, vEscape, vEncloseChar, vEncloseAll)
    End Function
End Class

''' <summary>
''' TFLからGetFieldValuesInSqlValuesマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目位置指定で項目の値をSQL文の数値列の形式で返す</remarks>
Public Class MacroMethod_GetFieldValuesInSqlValues
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' At least the processing name and one item number are needed. All later arguments are
        ' item numbers.
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        aArg.RemoveAt(0)

        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' Always assigned by one of the two branches below, because the outer check admits only
        ' those two kinds.
        Dim vFieldValue() As String = Nothing
        If Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) OrElse Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SQLiteDataReader) Then
            Try
                If Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) Then
                    ' The parameterless GetItem result is passed where the SQLite branch passes
                    ' the record array. GetFieldSpecifiedColumn picks out the columns given by the
                    ' numbers in aArg.
                    vFieldValue = SvCommon.GetFieldSpecifiedColumn(Me.mMacroClass.DataManager.GetSvReaderByName(vProcName).GetItem(), aArg)
                ElseIf Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SQLiteDataReader) Then
                    ' For SQLite readers the current record comes from GetRecordByName and is
                    ' filtered by the same helper.
                    vFieldValue = SvCommon.GetFieldSpecifiedColumn(Me.mMacroClass.DataManager.GetRecordByName(vProcName), aArg)
                End If
            Catch ex As IndexOutOfRangeException
                Throw New AppException(String.Format("{0}マクロの引数で指定された項目番号が存在しません。", mMacroName))
            Catch ex As Exception
                Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
            End Try
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。テキスト読み込み処理名かSQL実行処理名を指定してください。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' An empty selection returns an empty string rather than a lone pair of quotes.
        If vFieldValue.Length = 0 Then
            Return ""
        End If

        Dim vQuoteColumn As New List(Of String)
        For Each vColumn As String In vFieldValue
            ' Doubling single quotes keeps each value a single SQL string literal. For example,
            ' O'K becomes O''K.
            vQuoteColumn.Add(vColumn.Replace("'", "''"))
        Next

        ' For example, values ab and O'K give 'ab','O''K', which can be placed inside an SQL
        ' VALUES list.
        Return "'" & String.Join("','", vQuoteColumn.ToArray()) & "'"
    End Function
End Class

''' <summary>
''' TFLからGetFieldValueByNameマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目名指定で値を返す</remarks>
Public Class MacroMethod_GetFieldValueByName
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Exactly two arguments are required: the processing name and one item name.
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        aArg.RemoveAt(0)

        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' Resolving a name needs a text reader. SQLite reader results are rejected by the Else
        ' branch.
        If Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) Then
            Try
                ' ConvertItemNameToNumber turns the item name into a position for this reader.
                ' Only the first entry of its result is used, converted back to Integer by CInt.
                Dim vListItem As List(Of String) = Me.mMacroClass.ConvertItemNameToNumber(vProcName, aArg)
                Return Me.mMacroClass.DataManager.GetSvReaderByName(vProcName).GetItem(CInt(vListItem(0)))
            Catch ex As IndexOutOfRangeException
                ' aArg(0) is the item name at this point, because the processing name was removed
                ' above.
                Throw New AppException(String.Format("{0}マクロの引数で指定された項目名が存在しません。項目名=""{1}""", mMacroName, aArg(0)))
            Catch ex As Exception
                Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
            End Try
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。テキスト読み込み処理名を指定してください。処理名=""{1}""", mMacroName, vProcName))
        End If
    End Function
End Class

''' <summary>
''' TFLからGetFieldValuesInCsvByNameマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目名で項目の値をCSV形式で返す</remarks>
Public Class MacroMethod_GetFieldValuesInCsvByName
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor; the name-based formatting is delegated to its
    ''' GetFieldValuesByNameSub.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' At least the processing name and one item name are needed. All later arguments are item
        ' names.
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        aArg.RemoveAt(0)

        ' Uses the same fixed settings as the number-based CSV macro. The conversion from names to
        ' positions happens inside AppMacroClass.GetFieldValuesByNameSub.
        Return Me.mMacroClass.GetFieldValuesByNameSub(vProcName, aArg, ",", True, """", False)
    End Function
End Class

''' <summary>
''' TFLからGetFieldValuesInTsvByNameマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目名で項目の値をTSV形式で返す</remarks>
Public Class MacroMethod_GetFieldValuesInTsvByName
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        aArg.RemoveAt(0)

        ' Same as the name-based CSV macro but with a tab separator.
        Return Me.mMacroClass.GetFieldValuesByNameSub(vProcName, aArg, vbTab, True, """", False)
    End Function
End Class

''' <summary>
''' TFLからGetFieldValuesInSvByNameマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目名で項目の値をSV形式で返す</remarks>
Public Class MacroMethod_GetFieldValuesInSvByName
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor, used by the private helper below to reach the reader and to convert
    ''' names.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Five settings plus at least one item name, in the same order as GetFieldValuesInSv.
        If aArg.Count < 6 Then
            Throw New AppException(String.Format("{0}マクロの引数は6個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        Dim vSeparator As String = aArg(1)
        Dim vEscape As Boolean
        ' Only the exact text "有" enables escaping.
        If aArg(2) = "有" Then
            vEscape = True
        Else
            vEscape = False
        End If
        Dim vEncloseChar As String = aArg(3)
        Dim vEncloseAll As Boolean
        ' Only the exact text "有" enables enclosing every field.
        If aArg(4) = "有" Then
            vEncloseAll = True
        Else
            vEncloseAll = False
        End If
        ' The five removals leave only the item names in aArg.
        aArg.RemoveAt(0)
        aArg.RemoveAt(0)
        aArg.RemoveAt(0)
        aArg.RemoveAt(0)
        aArg.RemoveAt(0)

        ' Unlike the name-based CSV and TSV macros, this calls the private helper of this class
        ' rather than the one on AppMacroClass.
        Return Me.GetFieldValuesByNameSub(vProcName, aArg, vSeparator, vEscape, vEncloseChar, vEncloseAll)
    End Function

    ''' <summary>
    ''' GetFieldValuesInSvByNameマクロを処理する
    ''' </summary>
    ''' <param name="vProcName">読み込み処理名</param>
    ''' <param name="aArg">引数リスト</param>
    ''' <param name="vSeparator">区切り文字</param>
    ''' <param name="vEscape">エスケープ処理</param>
    ''' <param name="vEnclose">囲い文字</param>
    ''' <param name="vEncloseAll">全項目囲う</param>
    ''' <returns>String マクロの結果</returns>
    Private Function GetFieldValuesByNameSub(ByVal vProcName As String, ByVal aArg As List(Of String),
            ByVal vSeparator As String, ByVal vEscape As Boolean, ByVal vEnclose As String, ByVal vEncloseAll As Boolean) As String
        ' The name check runs here in the helper, after the settings have already been parsed.
        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' Only text readers are handled. Any other kind of processing reaches the Else branch
        ' error.
        If Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) Then
            Try
                ' Names can be resolved only when header information is recorded for the reader as
                ' TextItemName. This AppException is inside the Try, so the general Catch rethrows
                ' it with the generic prefix.
                If Not Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.TextItemName) Then
                    Throw New AppException(String.Format("{0}マクロで参照するヘッダ(項目名)情報が見つかりません。テキスト読み込みの設定でヘッダ行を指定していない可能性があります。処理名=""{1}""", mMacroName, vProcName))
                End If
                ' Item names are converted to positions before the record string is built, so an
                ' unknown name fails here.
                Dim vListItem As List(Of String) = Me.mMacroClass.ConvertItemNameToNumber(vProcName, aArg)
                ' The same enclose character is passed for both enclose parameters of
                ' GetRecordStringSv. The separator and flags are passed through from Method
                ' unchanged.
                Return Me.mMacroClass.DataManager.GetSvReaderByName(vProcName).GetRecordStringSv(vListItem, vSeparator, vEscape, vEnclose, vEnclose, vEncloseAll)
            Catch ex As IndexOutOfRangeException
                Throw New AppException(String.Format("{0}マクロの引数で指定された項目番号が存在しません。", mMacroName))
            Catch ex As Exception
                Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
            End Try
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。テキスト読み込み処理名かSQL実行処理名を指定してください。処理名=""{1}""", mMacroName, vProcName))
        End If
    End Function
End Class

''' <summary>
''' TFLからGetFieldValuesInSqlValuesByNameマクロメソッド
''' </summary>
''' <remarks>処理名のカレントレコードの項目名で項目の値をSQL文の数値列の形式で返す</remarks>
Public Class MacroMethod_GetFieldValuesInSqlValuesByName
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor, used both for name conversion and for reaching the reader.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' At least the processing name and one item name are needed.
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)
        aArg.RemoveAt(0)

        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        Dim vFieldValue() As String = Nothing
        ' Only text readers are handled, because name conversion relies on them.
        If Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) Then
            Try
                ' Names are converted to positions first. The columns are then taken from the
                ' reader's current record, as in the number-based SqlValues macro.
                Dim vListItem As List(Of String) = Me.mMacroClass.ConvertItemNameToNumber(vProcName, aArg)
                vFieldValue = SvCommon.GetFieldSpecifiedColumn(Me.mMacroClass.DataManager.GetSvReaderByName(vProcName).GetItem(), vListItem)
            Catch ex As IndexOutOfRangeException
                Throw New AppException(String.Format("{0}マクロの引数で指定された項目番号が存在しません。", mMacroName))
            Catch ex As Exception
                Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
            End Try
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。テキスト読み込み処理名を指定してください。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' An empty selection gives an empty string instead of a pair of quotes.
        If vFieldValue.Length = 0 Then
            Return ""
        End If

        Dim vQuoteColumn As New List(Of String)
        For Each vColumn As String In vFieldValue
            ' Each single quote is doubled so that the value stays one SQL literal.
            vQuoteColumn.Add(vColumn.Replace("'", "''"))
        Next

        ' Values are wrapped in single quotes and joined with ','. For example, A and B give
        ' 'A','B'.
        Return "'" & String.Join("','", vQuoteColumn.ToArray()) & "'"
    End Function
End Class

''' <summary>
''' TFLからGetRecordマクロメソッド
''' </summary>
''' <remarks>指定処理名、ユーザーデータTh、SQL文を実行し、カレントデータをユーザーデータTh以下に作成する</remarks>
Public Class MacroMethod_GetRecord
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor; besides DataManager, this macro uses its FileList for the SQL text
    ''' and AppExec.UserData for the result.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' At least three arguments are needed: DB connection processing name, user-data thread
        ' name and SQL text. Any further arguments are ignored.
        If aArg.Count < 3 Then
            Throw New AppException(String.Format("{0}マクロの引数は3個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)

        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' The name must refer to a DB connection (SQLiteClass), not to a reader, because a new
        ' query is run on it.
        If Not Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SQLiteClass) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。DB接続処理名を指定してください。処理名=""{1}""", mMacroName, vProcName))
        End If

        Try
            Dim vDBClass As SQLiteClass = Me.mMacroClass.DataManager.GetSQLiteClassByName(vProcName)
            ' The SQL is stored before it runs, so the stored text reflects this query even if
            ' GetReader then fails.
            Me.mMacroClass.FileList.SQL.SQL = aArg(2)
            ' Using disposes the reader on every exit path, including the early Exit While and
            ' exceptions.
            Using m As MySQLiteDataReader = CType(vDBClass.GetReader(aArg(2)), MySQLiteDataReader)
                With m
                    While .Read()
                        ' The thread is created only when a row is read. With no rows, nothing is
                        ' created and the macro still returns an empty string.
                        Dim vData As DataClass = Me.mMacroClass.AppExec.UserData.CreateThread(aArg(1))
                        For vCount As Integer = 0 To (m.Count - 1)
                            ' Values are keyed by one-based column number. For example, a row (10,
                            ' abc) stores "1" = 10 and "2" = abc.
                            vData.AddData(m.GetValue(vCount).ToString(), CStr(vCount + 1))
                        Next
                        vData = Nothing
                        ' Leaving the loop after the first row means only the first record of the
                        ' result is copied. Later rows are ignored.
                        Exit While
                    End While
                End With
            End Using

            Return ""
        Catch ex As Exception
            ' Every failure, including SQL errors from GetReader or Read, is reported with the
            ' macro name.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try
    End Function
End Class

''' <summary>
''' TFLからGetErrorMessageマクロメソッド
''' </summary>
''' <remarks>gErrorMessageを返す</remarks>
Public Class MacroMethod_GetErrorMessage
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Kept for the common constructor signature; Method reads only gErrorMessage.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    ''' <remarks>gErrorMessageを返す</remarks>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' The only accepted argument list is a single empty entry. Any non-empty argument or any
        ' other count is rejected.
        If aArg.Count <> 1 OrElse aArg(0) <> "" Then
            Throw New AppException(String.Format("{0}マクロの引数は必要ありません。", mMacroName))
        End If

        ' The message is returned as it is; this macro does not clear it.
        Return gErrorMessage
    End Function
End Class

''' <summary>
''' TFLからBeginTransactionマクロメソッド (MySQLite用)
''' </summary>
''' <remarks>トランザクション開始マクロ</remarks>
Public Class MacroMethod_BeginTransaction
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor, used to find the DB connection by name and to output the status
    ''' message.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Only the first argument, the DB connection name, is used. Extra arguments are ignored.
        If aArg.Count < 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)

        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' Transactions are started only on DB connections, not on readers or other processing
        ' kinds.
        If Not Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SQLiteClass) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。DB接続処理名を指定してください。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' The transaction is opened on the connection object held under this name. Commit and
        ' Rollback look up their connection by name in the same way.
        Me.mMacroClass.DataManager.GetSQLiteClassByName(vProcName).BeginTransaction()
        ' The message is written only after BeginTransaction returns. A failure there propagates
        ' without the message, and because there is no Try here, without the macro-name wrapper.
        mMacroClass.OutputMessage("トランザクションを開始しました。")
        Return ""
    End Function
End Class

''' <summary>
''' TFLからCommitマクロメソッド
''' </summary>
''' <remarks>コミットマクロ</remarks>
Public Class MacroMethod_Commit
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Only the first argument, the DB connection name, is used.
        If aArg.Count < 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)

        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        If Not Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SQLiteClass) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。DB接続処理名を指定してください。処理名=""{1}""", mMacroName, vProcName))
        End If
        ' Commits on the connection held under this name. The message follows only if Commit
        ' returns normally.
        Me.mMacroClass.DataManager.GetSQLiteClassByName(vProcName).Commit()
        mMacroClass.OutputMessage("コミットしました。")
        Return ""
    End Function
End Class

''' <summary>
''' TFLからRollbackマクロメソッド
''' </summary>
''' <remarks>ロールバックマクロ</remarks>
Public Class MacroMethod_Rollback
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Only the first argument, the DB connection name, is used.
        If aArg.Count < 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個以上指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)

        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        If Not Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SQLiteClass) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。DB接続処理名を指定してください。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' Rolls back on the connection held under this name. No Try surrounds it, so a failure
        ' propagates as raised.
        Me.mMacroClass.DataManager.GetSQLiteClassByName(vProcName).Rollback()
        mMacroClass.OutputMessage("ロールバックしました。")
        Return ""
    End Function
End Class

''' <summary>
''' TFLからGetCommandOutputマクロメソッド
''' </summary>
''' <remarks>コマンド実行処理の標準出力又は標準エラー出力を返す</remarks>
Public Class MacroMethod_GetCommandOutput
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor, used to read the stored command output by processing name.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Exactly two arguments are required: the command processing name and either STD_OUT or
        ' STD_ERROR.
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim vProcName As String = aArg(0)

        If Not Me.mMacroClass.DataManager.ExistsProcName(vProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, vProcName))
        End If

        ' This check applies only when the second argument is one of the two keywords. Any other
        ' word passes here and is rejected by the Else branch below.
        If (aArg(1) = "STD_OUT" AndAlso (Not Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.StdOut))) OrElse (aArg(1) = "STD_ERROR" AndAlso (Not Me.mMacroClass.DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.StdErrOut))) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切でないか、コマンド実行処理の出力結果が存在しません。コマンド実行処理名を指定し、設定内容を確認してください。処理名=""{1}""", mMacroName, vProcName))
        End If

        Try
            If aArg(1) = "STD_OUT" Then
                ' Returns the standard output recorded for the named command processing.
                Return Me.mMacroClass.DataManager.GetStdOutNameByName(vProcName)
            ElseIf aArg(1) = "STD_ERROR" Then
                ' Returns the standard error output recorded for the named command processing.
                Return Me.mMacroClass.DataManager.GetStdErrOutNameByName(vProcName)
            Else
                ' This AppException is caught by the Catch below and rethrown with the generic
                ' prefix, so the user sees both messages.
                Throw New AppException(String.Format("{0}マクロの2番目の引数は「STD_OUT」又は「STD_ERROR」を指定してください。", mMacroName))
            End If
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try
    End Function
End Class

''' <summary>
''' TFLからGetSplitDataマクロメソッド
''' </summary>
''' <remarks>ページ分割時の分割データを取得する(Ver2.6.13)</remarks>
Public Class MacroMethod_GetSplitData
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro processor; supplies both the split page data and the name of the processing
    ''' currently running.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">AppMacroClass</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理
    ''' </summary>
    ''' <param name="aArg">引数リスト</param>
    ''' <returns>String マクロの結果</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Exactly two arguments are required: the name of the processing holding the split data
        ' and the item name to read.
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If
        Try
            Dim vProcName As String = aArg(0)
            Dim vItemName As String = aArg(1)

            ' This is checked before the page lookup. So when the named processing has no split
            ' data, the macro returns empty even outside page splitting.
            If Me.mMacroClass.DataManager.GetSplitPageData(vProcName).Count = 0 Then
                Return ""
            End If

            ' The current page is looked up for the processing that is running now (GetProcName),
            ' not for the name given in the first argument.
            Dim vPage As String = Me.mMacroClass.DataManager.GetCurrentPageOfSplitPageLoopByName(Me.mMacroClass.GetProcName())
            ' An empty page means no split loop is active for the running processing.
            If vPage = "" Then
                Throw New AppException(String.Format("{0}マクロは、文書移動・コピーのページ分割時以外で使用できません。", mMacroName))
            End If

            Dim vData As DataClass = Me.mMacroClass.DataManager.GetSplitPageData(vProcName)
            ' A page missing from the split data gives an empty string rather than an error.
            If Not vData.Exists(vPage) Then
                Return ""
            End If

            Dim vThread As DataClass = vData.Thread(vPage)
            ' A missing item on an existing page also gives an empty string.
            If Not vThread.Exists(vItemName) Then
                Return ""
            End If

            Return vThread.DataValue(vItemName)

        Catch ex As Exception
            ' Every failure, including the AppException above for use outside page splitting, is
            ' rethrown with the generic prefix.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try
    End Function
End Class
