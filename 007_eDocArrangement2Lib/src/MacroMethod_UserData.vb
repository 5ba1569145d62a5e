''' <summary>
''' SetUserData マクロメソッドクラス
''' </summary>
Public Class MacroMethod_SetUserData
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    ''' <summary>
    ''' The macro name goes to the base constructor. The error messages below format mMacroName,
    ''' which this class does not declare itself.
    ''' </summary>
    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Arguments are the user data name, zero or more classification keys, the data key and the
        ' value, so three is the minimum. Example: ("U","a","b","k","v") has Count 5, so the loop
        ' runs i = 1 to 2 over "a" and "b", the key is "k" and the value "v". With Count 3 the
        ' loop bound 1 To 0 runs nothing, and the pair goes directly under "U".
        If aArg.Count < 3 Then
            Throw New AppException(String.Format("{0}マクロの引数は3個以上指定してください。", mMacroName))
        End If

        '   第１引数のユーザーデータ
        Dim lUserData As DataClass = mMacroClass.UserData.CreateThread(aArg(0).ToString)
        '   第２引数から（かつ、最後の２つの引数を除いた全ての引数）が、分類キー
        For i As Integer = 1 To aArg.Count - 3
            ' Unlike the Get methods, this walk goes through CreateThread, and each result becomes
            ' the current node for the next key.
            Dim lKey As String = aArg(i).ToString
            ' A key that already holds a value cannot serve as a classification level, so the call
            ' stops with an error. Levels already passed through CreateThread in earlier
            ' iterations are not undone here.
            If lUserData.Exists(lKey) Then
                If lUserData.DataType(lKey) <> DataClass.eDataType.Thread Then
                    '   キーが既に登録されており、かつ分類キーではない場合
                    Throw New AppException(String.Format("{0}マクロは、値が登録されているキーに対して分類キーは登録できません。", mMacroName))
                End If
            End If
            '   分類キーを追加
            lUserData = lUserData.CreateThread(lKey)
        Next

        '   キー
        Dim lDataKey As String = aArg(aArg.Count - 2).ToString
        '   データ
        Dim lData As String = aArg(aArg.Count - 1).ToString

        ' The reverse rule applies to the final key: an existing entry must be a plain string
        ' value, so this macro never puts a value where a classification level is registered.
        If lUserData.Exists(lDataKey) Then
            If lUserData.DataType(lDataKey) <> DataClass.eDataType.StringData Then
                '   既に登録されており、かつデータではない場合
                Throw New AppException(String.Format("{0}マクロは、分類キーが登録されているキーに対して値は登録できません。", mMacroName))
            End If
        End If

        '   データの追加
        lUserData.AddData(lData, lDataKey)

        ' Returns an empty string on success; failures are reported only by exceptions.
        Return ""

    End Function

End Class

''' <summary>
''' AddUserData マクロメソッドクラス
''' </summary>
Public Class MacroMethod_AddUserData
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Arguments are the user data name, optional classification keys and a value, with no data
        ' key. Example: ("U","a","v") gives Count 3, the loop covers only i = 1 ("a"), and "v" is
        ' added under U→a with an empty string as its key.
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        '   第１引数のユーザーデータ
        Dim lUserData As DataClass = mMacroClass.UserData.CreateThread(aArg(0).ToString)
        '   第２引数から（かつ、最後の引数を除いた全ての引数）が、分類キー
        For i As Integer = 1 To aArg.Count - 2
            ' Same path rule as SetUserData: levels come from CreateThread, but a key that already
            ' holds a value cannot become a level.
            Dim lKey As String = aArg(i).ToString
            If lUserData.Exists(lKey) Then
                If lUserData.DataType(lKey) <> DataClass.eDataType.Thread Then
                    '   キーが既に登録されており、かつ分類キーではない場合
                    Throw New AppException(String.Format("{0}マクロは、値が登録されているキーに対して分類キーは登録できません。", mMacroName))
                End If
            End If
            '   分類キーを追加
            lUserData = lUserData.CreateThread(lKey)
        Next

        '   データの追加（Key値を空として追加）
        lUserData.AddData(aArg(aArg.Count - 1).ToString, "")

        Return ""

    End Function

End Class

''' <summary>
''' GetUserData マクロメソッドクラス
''' </summary>
Public Class MacroMethod_GetUserData
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Here every argument but the last is a classification key, starting with the first, so
        ' the user data name is simply the top level of the path. The last argument is the data
        ' key. Example: ("U","a","k") walks U, then a, and reads key "k".
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        '   ユーザーデータ
        Dim lUserData As DataClass = mMacroClass.UserData
        '   第１引数から（かつ、最後の引数を除いた全ての引数）が、分類キー
        For i As Integer = 0 To aArg.Count - 2
            ' Reading never goes through CreateThread: the walk only follows existing levels with
            ' Thread.
            Dim lKey As String = aArg(i).ToString
            ' A missing level, or a key holding a value instead of children, ends the lookup with
            ' "" rather than an exception. Absent data and an empty value therefore look the same
            ' to the caller.
            If lUserData.Exists(lKey) AndAlso lUserData.DataType(lKey) = DataClass.eDataType.Thread Then
                lUserData = lUserData.Thread(lKey)
            Else
                Return ""
            End If
        Next

        '   データの取得
        Return lUserData.DataValue(aArg(aArg.Count - 1).ToString)

    End Function

End Class

''' <summary>
''' GetUserDataByNumber マクロメソッドクラス
''' </summary>
Public Class MacroMethod_GetUserDataByNumber
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' The last argument is a 1-based position, so at least one path key plus the number is
        ' required.
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        '   最終引数は、番号を指定（１から）
        Dim lNumber As Integer
        Dim sNumber As String = aArg(aArg.Count - 1)
        ' TryParse rejects non-numeric text and values outside Integer range, and the second test
        ' rejects zero and negatives. "3" passes, while "0", "-1" and "x" all raise the error.
        If Not Integer.TryParse(sNumber, lNumber) OrElse lNumber <= 0 Then
            Throw New AppException(String.Format("{0}マクロの引数(番号)は1以上の整数を指定してください。", mMacroName))
        End If

        '   ユーザーデータ
        Dim lUserData As DataClass = mMacroClass.UserData
        '   第１引数から（かつ、最後の引数を除いた全ての引数）が、分類キー
        For i As Integer = 0 To aArg.Count - 2
            ' The loop stops at Count - 2, which keeps the number out of the path. ("U","a","2")
            ' walks U and a, then asks for the second entry.
            Dim lKey As String = aArg(i).ToString
            If lUserData.Exists(lKey) AndAlso lUserData.DataType(lKey) = DataClass.eDataType.Thread Then
                lUserData = lUserData.Thread(lKey)
            Else
                ' A missing path yields "" rather than an error, as in GetUserData.
                Return ""
            End If
        Next

        '   データの取得
        Return lUserData.DataValueOfNumber(lNumber)

    End Function

End Class

''' <summary>
''' GetUserDataKeyByNumber マクロメソッドクラス
''' </summary>
Public Class MacroMethod_GetUserDataKeyByNumber
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Same argument layout as GetUserDataByNumber, but the result is the key at that position
        ' instead of its value.
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        '   最終引数は、番号を指定（１から）
        Dim lNumber As Integer
        Dim sNumber As String = aArg(aArg.Count - 1)
        ' Validation happens before the walk, so a bad number fails even when the path does not
        ' exist.
        If Not Integer.TryParse(sNumber, lNumber) OrElse lNumber <= 0 Then
            Throw New AppException(String.Format("{0}マクロの引数(番号)は1以上の整数を指定してください。", mMacroName))
        End If

        '   ユーザーデータ
        Dim lUserData As DataClass = mMacroClass.UserData
        '   第１引数から（かつ、最後の引数を除いた全ての引数）が、分類キー
        For i As Integer = 0 To aArg.Count - 2
            Dim lKey As String = aArg(i).ToString
            If lUserData.Exists(lKey) AndAlso lUserData.DataType(lKey) = DataClass.eDataType.Thread Then
                lUserData = lUserData.Thread(lKey)
            Else
                Return ""
            End If
        Next

        '   指定番号のキーを返す
        Return lUserData.DataKeyOfNumber(lNumber)

    End Function

End Class

''' <summary>
''' GetUserDataCount マクロメソッドクラス
''' </summary>
Public Class MacroMethod_GetUserDataCount
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Unlike the getters, every argument is a path key and nothing is looked up at the end;
        ' the result is the count of the node the path reaches. ("U") counts U's direct entries,
        ' and ("U","a") counts those of U→a.
        If aArg.Count < 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個以上指定してください。", mMacroName))
        End If

        '   ユーザーデータ
        Dim lUserData As DataClass = mMacroClass.UserData
        '   全ての引数が、分類キー
        For i As Integer = 0 To aArg.Count - 1
            Dim lKey As String = aArg(i).ToString
            If lUserData.Exists(lKey) AndAlso lUserData.DataType(lKey) = DataClass.eDataType.Thread Then
                lUserData = lUserData.Thread(lKey)
            Else
                ' A path that does not exist counts as "0" rather than failing, so callers need no
                ' prior existence check.
                Return "0"
            End If
        Next

        '   データの個数
        Return lUserData.DataCount

    End Function

End Class

''' <summary>
''' GetUserDataKeyCount マクロメソッドクラス
''' </summary>
Public Class MacroMethod_GetUserDataKeyCount
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Same path walk as GetUserDataCount; only the way the final node's entries are counted
        ' differs.
        If aArg.Count < 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個以上指定してください。", mMacroName))
        End If

        '   ユーザーデータ
        Dim lUserData As DataClass = mMacroClass.UserData
        '   全ての引数が、分類キー
        For i As Integer = 0 To aArg.Count - 1
            Dim lKey As String = aArg(i).ToString
            If lUserData.Exists(lKey) AndAlso lUserData.DataType(lKey) = DataClass.eDataType.Thread Then
                lUserData = lUserData.Thread(lKey)
            Else
                Return "0"
            End If
        Next

        '   データの個数    （値としてデータをもっているものを計算）
        Dim lCount As Integer = 0
        ' Counts each key of the reached node whose type is Thread or StringData; entries of any
        ' other eDataType value are left out.
        For Each lKey As String In lUserData.Key
            Select Case lUserData.DataType(lKey)
                Case DataClass.eDataType.Thread, DataClass.eDataType.StringData
                    lCount += 1
            End Select
        Next
        ' The Integer count is returned through the function's String result type.
        Return lCount

    End Function

End Class

''' <summary>
''' ExistsUserData マクロメソッドクラス
''' </summary>
Public Class MacroMethod_ExistsUserData
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' With one argument, the loop bound 0 To -1 runs nothing and a top-level name is checked.
        ' With more arguments, all but the last form the path and the last is tested. Results are
        ' the literal strings "True" and "False".
        If aArg.Count < 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個以上指定してください。", mMacroName))
        End If

        '   ユーザーデータ
        Dim lUserData As DataClass = mMacroClass.UserData
        '   第１引数から（かつ、最後の引数を除いた全ての引数）が、分類キー
        For i As Integer = 0 To aArg.Count - 2
            Dim lKey As String = aArg(i).ToString
            ' A broken path answers "False" at once rather than raising an error.
            If lUserData.Exists(lKey) AndAlso lUserData.DataType(lKey) = DataClass.eDataType.Thread Then
                lUserData = lUserData.Thread(lKey)
            Else
                Return "False"
            End If
        Next

        '   指定されたユーザーデータが存在するか？
        Dim lResult As Boolean = lUserData.Exists(aArg(aArg.Count - 1).ToString)
        ' Exists is checked before DataType elsewhere in this file for both values and
        ' classification levels, so either kind of entry reports "True" here.
        If lResult Then
            Return "True"
        End If
        Return "False"

    End Function

End Class

''' <summary>
''' DeleteUserData マクロメソッドクラス
''' </summary>
Public Class MacroMethod_DeleteUserData
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' One argument deletes a top-level entry. With more, all but the last form the path, and
        ' the last is the key removed from the reached node.
        If aArg.Count < 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個以上指定してください。", mMacroName))
        End If

        '   ユーザーデータ
        Dim lUserData As DataClass = mMacroClass.UserData
        '   第１引数から（かつ、最後の引数を除いた全ての引数）が、分類キー
        For i As Integer = 0 To aArg.Count - 2
            Dim lKey As String = aArg(i).ToString
            If lUserData.Exists(lKey) AndAlso lUserData.DataType(lKey) = DataClass.eDataType.Thread Then
                lUserData = lUserData.Thread(lKey)
            Else
                ' A missing path is a silent no-op, with the same "" return as a successful
                ' delete.
                Return ""
            End If
        Next

        '   指定されたユーザーデータを削除
        lUserData.RemoveData(aArg(aArg.Count - 1))
        Return ""

    End Function

End Class

''' <summary>
''' SortUserData マクロメソッドクラス
''' </summary>
Public Class MacroMethod_SortUserData
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Exactly four arguments: user data name, order (asc/ascending or desc/descending), target
        ' (key or value) and sort type (natural, str/string, int/integer). Each token is matched
        ' after ToLower, so "ASC" and "Key" are accepted.
        If aArg.Count <> 4 Then
            Throw New AppException(String.Format("{0}マクロの引数は4個指定してください。", mMacroName))
        End If

        ' Only a top-level name is accepted, and Sort is applied to that node.
        Dim lUserDataName As String = aArg(0)
        ' The Try separates expected errors from unexpected ones. AppException raised inside
        ' propagates unchanged, while anything else, such as a failure inside Sort, is wrapped
        ' with the macro name.
        Try
            '   ユーザーデータが存在するか
            If Not mMacroClass.UserData.Exists(lUserDataName) Then
                Throw New AppException(String.Format("{0}マクロで指定されたユーザーデータは存在しません。 {1}", mMacroName, lUserDataName))
            End If

            '   並び順
            Dim lSortOrder As DataClass.eSortOrder = DataClass.eSortOrder.Ascending
            ' The Ascending initial value is either replaced or the call fails, since Case Else
            ' throws; the same holds for the two selections below.
            Select Case aArg(1).ToLower
                Case "asc",
                            "ascending"
                    lSortOrder = DataClass.eSortOrder.Ascending
                Case "desc",
                            "descending"
                    lSortOrder = DataClass.eSortOrder.Descending
                Case Else
                    Throw New AppException(String.Format("{0}マクロで指定された並び順は使用できません。 {1}", mMacroName, aArg(1)))
            End Select

            '   対象
            Dim lItem As DataClass.eItemType = DataClass.eItemType.Data
            Select Case aArg(2).ToLower
                Case "key"
                    lItem = DataClass.eItemType.Key
                Case "value"
                    lItem = DataClass.eItemType.Data
                Case Else
                    Throw New AppException(String.Format("{0}マクロで指定された対象は使用できません。 {1}", mMacroName, aArg(2)))
            End Select

            '   ソートタイプ
            Dim lSortType As DataClass.eSortType = DataClass.eSortType.Natural
            Select Case aArg(3).ToLower
                Case "natural"
                    lSortType = DataClass.eSortType.Natural
                Case "str",
                            "string"
                    lSortType = DataClass.eSortType.String
                Case "int",
                            "integer"
                    lSortType = DataClass.eSortType.Numeric
                Case Else
                    Throw New AppException(String.Format("{0}マクロで指定されたソートタイプは使用できません。 {1}", mMacroName, aArg(3)))
            End Select

            '   ユーザーデータをソートする
            mMacroClass.UserData.Thread(lUserDataName).Sort(lSortOrder, lItem, lSortType)

        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""

    End Function

End Class

''' <summary>
''' SaveUserData マクロメソッドクラス
''' </summary>
Public Class MacroMethod_SaveUserData
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Arguments are the file path, the user data name and an optional encoding name, which
        ' defaults to "SJIS"; a fourth argument is rejected.
        If aArg.Count < 2 OrElse 3 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2～3個指定してください。", mMacroName))
        End If

        Dim lFilePath As String = aArg(0).ToString
        Dim lUserDataName As String = aArg(1).ToString
        Dim lEncoding As String = If(2 < aArg.Count, aArg(2), "SJIS")

        '   指定されたユーザーデータが存在するか？
        If Not mMacroClass.UserData.Exists(lUserDataName) Then
            ' A missing name returns "False" before FileStreamClass is constructed, so the target
            ' file is not touched in that case.
            Return "False"
        End If

        Try
            Dim lEnc As Text.Encoding = Nothing
            ' "自動" or "auto" (any case) detects the encoding from the file already at the target
            ' path; any other text is looked up as an encoding name.
            Select Case lEncoding.ToLower
                Case "自動",
                    "auto"
                    lEnc = BelvoRo.Text.Ude.DetectEncoding(lFilePath)
                Case Else
                    lEnc = BelvoRo.Text.Encoding.GetEncoding(lEncoding)
            End Select
            ' A Nothing result from either lookup falls back to Text.Encoding.Default rather than
            ' failing.
            If (lEnc Is Nothing) Then
                lEnc = Text.Encoding.Default
            End If
            Using lWriter As New FileStreamClass(lFilePath, False, lEnc, "")

                ' Declared before it is assigned so that the lambda can call itself for nested
                ' levels.
                Dim lWriteData As Action(Of DataClass, String)
                ' Writes one line per entry. A value is written as indent, key, tab, value; a
                ' level as indent and key alone, followed by its children with one more tab of
                ' indent. Keys and values pass through StringEncode, which the loader reverses
                ' with StringDecode. Example: U holding k=v and a level a with x=y writes
                ' "k<TAB>v", "a", "<TAB>x<TAB>y". The name U itself is not written.
                lWriteData = Sub(thread As DataClass, indent As String)
                                 For Each lKey As String In thread.Key
                                     Select Case thread.DataType(lKey)
                                         Case DataClass.eDataType.StringData
                                             lWriter.WriteLineNow(String.Format("{0}{1}{2}{3}", indent, mMacroClass.StringEncode(lKey), vbTab, mMacroClass.StringEncode(thread.DataValue(lKey))))
                                         Case DataClass.eDataType.Thread
                                             lWriter.WriteLineNow(String.Format("{0}{1}", indent, mMacroClass.StringEncode(lKey)))
                                             lWriteData(thread.Thread(lKey), indent & vbTab)
                                     End Select
                                 Next
                             End Sub

                '   ユーザーデータの２層目からの内容を出力
                lWriteData.Invoke(mMacroClass.UserData.Thread(lUserDataName), "")

            End Using
        Catch ex As Exception
            ' Any failure, including encoding lookup or write errors, is rethrown as AppException
            ' carrying the macro name and the original message.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return "True"

    End Function

End Class

''' <summary>
''' LoadUserData マクロメソッドクラス
''' </summary>
Public Class MacroMethod_LoadUserData
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Arguments are the file path, the user data name, an optional delete flag and an optional
        ' encoding (default "SJIS"). The flag must equal "Delete" exactly; any other text,
        ' including "delete", keeps the file. An encoding can only be given with something in the
        ' third position.
        If aArg.Count < 2 OrElse 4 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2～4個指定してください。", mMacroName))
        End If

        Dim lFilePath As String = aArg(0).ToString
        Dim lUserDataName As String = aArg(1).ToString
        Dim lDelete As Boolean = If(2 < aArg.Count, (aArg(2) = "Delete"), False)
        Dim lEncoding As String = If(3 < aArg.Count, aArg(3), "SJIS")


        ' A missing file returns "False" and leaves any existing user data of that name unchanged.
        If Not System.IO.File.Exists(lFilePath) Then
            Return "False"
        End If
        Try
            Dim lEnc As Text.Encoding = Nothing
            Select Case lEncoding.ToLower
                Case "自動",
                    "auto"
                    lEnc = BelvoRo.Text.Ude.DetectEncoding(lFilePath)
                Case Else
                    lEnc = BelvoRo.Text.Encoding.GetEncoding(lEncoding)
            End Select
            If (lEnc Is Nothing) Then
                lEnc = Text.Encoding.Default
            End If

            ' Read is called before the existing user data is removed, so if reading throws, the
            ' removal below is never reached.
            Using lReader As New FileStreamClass
                lReader.Encoding = lEnc
                lReader.Read(lFilePath)

                ' Removing first makes the load replace the earlier contents rather than merge
                ' with them.
                If mMacroClass.UserData.Exists(lUserDataName) Then
                    '   既に同じ名前のユーザーデータがある場合は一旦削除
                    mMacroClass.UserData.RemoveData(lUserDataName)
                End If
                '   ユーザーデータ追加
                Dim lData As DataClass = mMacroClass.UserData.CreateThread(lUserDataName)
                '   データを１行ずつ読み込み処理
                Dim lThreadList As New List(Of DataClass)
                ' lThreadList is a stack of parent levels, and its Count is the current depth;
                ' lData is the level receiving entries. A line must start with as many tabs as the
                ' depth, otherwise levels are popped until it does. Example: for lines "a",
                ' "<TAB>x<TAB>y", "b", the line "a" has one field, so the root is pushed and lData
                ' becomes a. The next line matches "^\t{1}", loses one tab and adds y under key x
                ' in a. "b" fails that test, so the stack pops back to the root at depth 0 and b
                ' is created there.
                For Each s As String In lReader.Data
                    While 0 < lThreadList.Count
                        ' At depth 2 the pattern becomes "^\t{2}", because the doubled braces in
                        ' the format string produce literal braces. The test needs at least that
                        ' many tabs, so extra leading tabs survive into the split.
                        If Text.RegularExpressions.Regex.IsMatch(s, String.Format("^\t{{{0}}}", lThreadList.Count)) Then
                            Exit While
                        End If
                        lData = lThreadList(lThreadList.Count - 1)
                        lThreadList.RemoveAt(lThreadList.Count - 1)
                    End While
                    '   先頭のタブを除去してから分割
                    Dim sp() As String = s.Substring(lThreadList.Count).Split(vbTab)
                    ' A line with no tab after the indent, including an empty line, becomes a
                    ' classification level and is pushed. Two or more fields become a value, with
                    ' the first field as key and the second as data; any further fields are
                    ' ignored.
                    Select Case sp.Length
                        Case 1
                            '   分類キー（スレッドの作成）
                            lThreadList.Add(lData)
                            lData = lData.CreateThread(mMacroClass.StringDecode(sp(0)))
                        Case Else
                            '   Key値、データ
                            lData.AddData(mMacroClass.StringDecode(sp(1)), mMacroClass.StringDecode(sp(0)))
                    End Select
                Next
            End Using
            '   読み込み後削除
            If lDelete Then
                ' Deletion runs only after the Using block has released the reader, and only if
                ' parsing finished; a failure here is also wrapped below.
                FileSystemClass.DeleteFile(lFilePath, 5)
            End If
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
        Return "True"

    End Function

End Class

''' <summary>
''' GetUserDataInCsv マクロメソッドクラス
''' </summary>
Public Class MacroMethod_GetUserDataInCsv
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Takes exactly one argument, a top-level user data name. A missing name is an error here,
        ' unlike the path getters, which return "".
        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        Dim lArgs As New List(Of String)
        Dim lUserData As DataClass = mMacroClass.UserData
        If lUserData.Exists(aArg(0).ToString) Then
            With lUserData.Thread(aArg(0).ToString)
                ' Collects the value of each direct key of that node, in the order Key enumerates
                ' them; the keys themselves are not output.
                For Each lKey As String In .Key
                    lArgs.Add(.DataValue(lKey))
                Next
            End With
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定されたユーザーデータ名が存在しません。ユーザーデータ名=""{1}""", mMacroName, aArg(0).ToString))
        End If

        ' An empty node gives "" without calling CreateSv.
        If lArgs.Count = 0 Then
            Return ""
        End If
        ' Values are joined with commas, double quotes are passed as both quote arguments, and the
        ' three Boolean options are passed as False.
        Return SvCommon.CreateSv(lArgs.ToArray, ",", False, """", """", False)

    End Function

End Class

''' <summary>
''' GetUserDataInTsv マクロメソッドクラス
''' </summary>
Public Class MacroMethod_GetUserDataInTsv
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Same as GetUserDataInCsv, except that the separator is a tab.
        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        Dim lArgs As New List(Of String)
        Dim lUserData As DataClass = mMacroClass.UserData
        If lUserData.Exists(aArg(0).ToString) Then
            With lUserData.Thread(aArg(0).ToString)
                For Each lKey As String In .Key
                    lArgs.Add(.DataValue(lKey))
                Next
            End With
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定されたユーザーデータ名が存在しません。ユーザーデータ名=""{1}""", mMacroName, aArg(0).ToString))
        End If

        If lArgs.Count = 0 Then
            Return ""
        End If
        Return SvCommon.CreateSv(lArgs.ToArray, vbTab, False, """", """", False)

    End Function

End Class

''' <summary>
''' GetUserDataInSv マクロメソッドクラス
''' </summary>
Public Class MacroMethod_GetUserDataInSv
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Five arguments: user data name, separator, a flag, quote text and another flag. Each
        ' flag is True only when its argument is exactly "有", and the quote text is passed twice
        ' to CreateSv.
        If aArg.Count <> 5 Then
            Throw New AppException(String.Format("{0}マクロの引数は5個指定してください。", mMacroName))
        End If

        Dim lArgs As New List(Of String)
        Dim lUserData As DataClass = mMacroClass.UserData
        If lUserData.Exists(aArg(0).ToString) Then
            With lUserData.Thread(aArg(0).ToString)
                For Each lKey As String In .Key
                    lArgs.Add(.DataValue(lKey))
                Next
            End With
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定されたユーザーデータ名が存在しません。ユーザーデータ名=""{1}""", mMacroName, aArg(0).ToString))
        End If

        If lArgs.Count = 0 Then
            Return ""
        End If
        Return SvCommon.CreateSv(lArgs.ToArray, aArg(1).ToString, (aArg(2) = "有"), aArg(3), aArg(3), (aArg(4) = "有"))

    End Function

End Class

''' <summary>
''' GetUserDataInSqlValues マクロメソッドクラス
''' </summary>
Public Class MacroMethod_GetUserDataInSqlValues
    Inherits BaseMacroMethodClass

    Private mMacroClass As UserDataMacroClass

    Public Sub New(ByVal aMacroClass As UserDataMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド本体
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Same collection step as GetUserDataInCsv, but the output is a list of SQL string
        ' literals.
        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        Dim lArgs As New List(Of String)
        Dim lUserData As DataClass = mMacroClass.UserData
        If lUserData.Exists(aArg(0).ToString) Then
            With lUserData.Thread(aArg(0).ToString)
                For Each lKey As String In .Key
                    lArgs.Add(.DataValue(lKey))
                Next
            End With
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定されたユーザーデータ名が存在しません。ユーザーデータ名=""{1}""", mMacroName, aArg(0).ToString))
        End If

        If lArgs.Count = 0 Then
            Return ""
        Else
            ' Each value has its single quotes doubled and is wrapped in single quotes, and the
            ' results are joined by commas: the values "it's" and "b" give 'it''s','b'.
            Dim lNewArgs As New List(Of String)
            For Each s As String In lArgs
                lNewArgs.Add(s.Replace("'", "''"))
            Next
            Return "'" & String.Join("','", lNewArgs.ToArray) & "'"
        End If


    End Function

End Class
