' Supplies the user-data macro keywords to the macro engine. A shared dictionary maps each
' keyword, including the short aliases SET_U, ADD_U and GET_U, to a delegate that casts the
' engine's BaseMacroClass argument back to UserDataMacroClass and calls one private shared
' wrapper. Each wrapper builds a new MacroMethod_* object from this instance and the macro name,
' and returns the string from its Execute call with the macro's arguments. The constructor gives
' the dictionary to BaseMacroClass, appends it to the tokenizer's ReservedWordList and keeps the
' DataClass that UserData exposes. StringEncode and StringDecode convert tab and line-break
' characters to and from bracketed markers.
Imports eDocQRUty2

''' <summary>
''' ユーザーデータマクロ実行クラス
''' </summary>
Public Class UserDataMacroClass
    Inherits BaseMacroClass


    ''' <summary>
    ''' メンバー変数
    ''' </summary>
    Private mUserData As DataClass

#Region "予約語クラス"
    ''' <summary>
    ''' 各マクロ　定数
    ''' </summary>

    Private Shared mReservedWord As System.Collections.Generic.Dictionary(Of String, System.Func(Of BaseMacroClass, String, System.Collections.Generic.List(Of String), String)) =
                    New System.Collections.Generic.Dictionary(Of String, System.Func(Of BaseMacroClass, String, List(Of String), String)) From {
            {"SET_USER_DATA", Function(a0, a1, a2) SetUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"SET_U", Function(a0, a1, a2) SetUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"ADD_USER_DATA", Function(a0, a1, a2) AddUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"ADD_U", Function(a0, a1, a2) AddUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"GET_USER_DATA", Function(a0, a1, a2) GetUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"GET_U", Function(a0, a1, a2) GetUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"GET_USER_DATA_BY_NUMBER", Function(a0, a1, a2) GetUserDataByNumber(CType(a0, UserDataMacroClass), a1, a2)},
            {"GET_USER_DATA_KEY_BY_NUMBER", Function(a0, a1, a2) GetUserDataKeyByNumber(CType(a0, UserDataMacroClass), a1, a2)},
            {"GET_USER_DATA_COUNT", Function(a0, a1, a2) GetUserDataCount(CType(a0, UserDataMacroClass), a1, a2)},
            {"GET_USER_DATA_KEY_COUNT", Function(a0, a1, a2) GetUserDataKeyCount(CType(a0, UserDataMacroClass), a1, a2)},
            {"EXISTS_USER_DATA", Function(a0, a1, a2) ExistsUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"DELETE_USER_DATA", Function(a0, a1, a2) DeleteUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"SORT_USER_DATA", Function(a0, a1, a2) SortUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"SAVE_USER_DATA", Function(a0, a1, a2) SaveUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"LOAD_USER_DATA", Function(a0, a1, a2) LoadUserData(CType(a0, UserDataMacroClass), a1, a2)},
            {"GET_USER_DATA_IN_CSV", Function(a0, a1, a2) GetUserDataInCsv(CType(a0, UserDataMacroClass), a1, a2)},
            {"GET_USER_DATA_IN_TSV", Function(a0, a1, a2) GetUserDataInTsv(CType(a0, UserDataMacroClass), a1, a2)},
            {"GET_USER_DATA_IN_SV", Function(a0, a1, a2) GetUserDataInSv(CType(a0, UserDataMacroClass), a1, a2)},
            {"GET_USER_DATA_IN_SQL_VALUES", Function(a0, a1, a2) GetUserDataInSqlValues(CType(a0, UserDataMacroClass), a1, a2)}
                    }

    ''' <summary>
    ''' 各マクロ　予約語定数辞書
    ''' </summary>
    Public ReadOnly Property ReservedWord As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))
        Get
            ' The dictionary is Shared, so every instance returns and registers the same object.
            ' It is built without a comparer, so keyword lookup in it is ordinal and
            ' case-sensitive. Each delegate's CType throws InvalidCastException if it is handed a
            ' BaseMacroClass that is not a UserDataMacroClass.
            Return mReservedWord
        End Get
    End Property
#End Region

    ''' <summary>
    ''' プロパティ　ユーザーデータ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UserData As DataClass
        Get
            ' Returns the object given to the constructor; mUserData is assigned nowhere else in
            ' this class.
            Return mUserData
        End Get
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aStringTokens">StringTokenizerOfeDocArrangementClassのオブジェクト</param>
    ''' <param name="aMsg">メッセージクラスのオブジェクト</param>
    ''' <param name="aServiceMode">サービスモード</param>
    ''' <param name="aUserData">ユーザーデータクラスのオブジェクト</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal aStringTokens As StringTokenizerOfeDocArrangementClass,
                   ByVal aMsg As MessageControlClass,
                   ByVal aServiceMode As Boolean, ByVal aUserData As DataClass)
        ' The same shared dictionary goes both to the base constructor and, next, into the
        ' tokenizer's ReservedWordList, so these keywords are registered in both places for each
        ' new instance.
        MyBase.New(aStringTokens, aMsg, aServiceMode, mReservedWord)
        mUserData = aUserData

        '予約語定数辞書を設定
        mStringTokenizer.ReservedWordList.Add(mReservedWord)

    End Sub

    ''' <summary>
    ''' 制御文字をエンコードする
    ''' </summary>
    ''' <param name="vText">マクロ付きの文字列</param>
    ''' <returns></returns>
    Public Function StringEncode(ByVal vText As String) As String
        ' vbCrLf is replaced before vbCr and vbLf; in the opposite order a CR LF pair would become
        ' "[!Cr][!Lf]". For example, "a" & vbTab & "b" & vbCrLf becomes "a[!Tab]b[!CrLf]", and a
        ' lone vbLf becomes "[!Lf]".
        Dim wText As String = Replace(Replace(Replace(Replace(vText,
                             vbTab, "[!Tab]"),
                             vbCrLf, "[!CrLf]"),
                             vbCr, "[!Cr]"),
                             vbLf, "[!Lf]")
        Return wText
    End Function

    ''' <summary>
    ''' 制御文字をデコードする
    ''' </summary>
    ''' <param name="vText">マクロ付きの文字列</param>
    ''' <returns></returns>
    Public Function StringDecode(ByVal vText As String) As String
        ' Reverses StringEncode marker by marker, so "a[!Tab]b[!CrLf]" returns to "a" & vbTab &
        ' "b" & vbCrLf. No marker is contained in another, so the order of these replacements does
        ' not change the result.
        Dim wText As String = Replace(Replace(Replace(Replace(vText,
                                      "[!Tab]", vbTab),
                                      "[!CrLf]", vbCrLf),
                                      "[!Cr]", vbCr),
                                      "[!Lf]", vbLf)
        Return wText
    End Function

#Region "マクロメソッド"

#Region "マクロ メソッド"

    ''' <summary>
    ''' マクロ　SET_USER_DATA
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function SetUserData(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' Both SET_USER_DATA and SET_U reach this wrapper, and aMacroName is forwarded as
        ' received, so the two keywords share one implementation.
        Dim wSetUserDataMacro As New MacroMethod_SetUserData(aUserDataMacro, aMacroName)
        wRet = wSetUserDataMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　ADD_USER_DATA
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function AddUserData(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' Both ADD_USER_DATA and ADD_U land here and build the same MacroMethod_AddUserData.
        Dim wAddUserDataMacro As New MacroMethod_AddUserData(aUserDataMacro, aMacroName)
        wRet = wAddUserDataMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　GET_USER_DATA
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function GetUserData(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' GET_USER_DATA and its alias GET_U both route to this single wrapper.
        Dim wGetUserDataMacro As New MacroMethod_GetUserData(aUserDataMacro, aMacroName)
        wRet = wGetUserDataMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　GET_USER_DATA_BY_NUMBER
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function GetUserDataByNumber(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' A fresh MacroMethod object is built on every call, so nothing carries over between
        ' invocations through it; only the UserDataMacroClass instance is shared.
        Dim wGetUserDataByNumberMacro As New MacroMethod_GetUserDataByNumber(aUserDataMacro, aMacroName)
        wRet = wGetUserDataByNumberMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　GET_USER_DATA_KEY_BY_NUMBER
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function GetUserDataKeyByNumber(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' wRet's initial "" is always overwritten, so the macro's result is exactly what Execute
        ' returns.
        Dim wGetUserDataKeyByNumberMacro As New MacroMethod_GetUserDataKeyByNumber(aUserDataMacro, aMacroName)
        wRet = wGetUserDataKeyByNumberMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　GET_USER_DATA_COUNT
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function GetUserDataCount(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' There is no Try here, so any exception from Execute passes straight back to the caller
        ' of the dictionary delegate.
        Dim wGetUserDataCountMacro As New MacroMethod_GetUserDataCount(aUserDataMacro, aMacroName)
        wRet = wGetUserDataCountMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　GET_USER_DATA_KEY_COUNT
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function GetUserDataKeyCount(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' Only the constructed type differs from the other wrappers, so changing this keyword's
        ' behaviour means editing MacroMethod_GetUserDataKeyCount, not this method.
        Dim wGetUserDataKeyCountMacro As New MacroMethod_GetUserDataKeyCount(aUserDataMacro, aMacroName)
        wRet = wGetUserDataKeyCountMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　EXISTS_USER_DATA
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function ExistsUserData(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' The existence answer comes back as a string, since every dictionary entry must have the
        ' Func signature that returns String.
        Dim wExistsUserDataMacro As New MacroMethod_ExistsUserData(aUserDataMacro, aMacroName)
        wRet = wExistsUserDataMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　DELETE_USER_DATA
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function DeleteUserData(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' aArg is passed through without any check here, including when it is empty.
        Dim wDeleteUserDataMacro As New MacroMethod_DeleteUserData(aUserDataMacro, aMacroName)
        wRet = wDeleteUserDataMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　SORT_USER_DATA
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function SortUserData(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' aUserDataMacro gives the MacroMethod object this instance, including the DataClass
        ' exposed by UserData.
        Dim wSortUserDataMacro As New MacroMethod_SortUserData(aUserDataMacro, aMacroName)
        wRet = wSortUserDataMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　SAVE_USER_DATA
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function SaveUserData(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' SAVE_USER_DATA has its own dictionary entry, wrapper and MacroMethod type, separate from
        ' LOAD_USER_DATA.
        Dim wSaveUserDataMacro As New MacroMethod_SaveUserData(aUserDataMacro, aMacroName)
        wRet = wSaveUserDataMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　LOAD_USER_DATA
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function LoadUserData(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' LOAD_USER_DATA is dispatched separately from SAVE_USER_DATA through its own MacroMethod
        ' type.
        Dim wLoadUserDataMacro As New MacroMethod_LoadUserData(aUserDataMacro, aMacroName)
        wRet = wLoadUserDataMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　GET_USER_DATA_IN_CSV
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function GetUserDataInCsv(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' The CSV, TSV and SV keywords map to three separate MacroMethod types rather than one
        ' call with a separator argument.
        Dim wGetUserDataInCsvMacro As New MacroMethod_GetUserDataInCsv(aUserDataMacro, aMacroName)
        wRet = wGetUserDataInCsvMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　GET_USER_DATA_IN_TSV
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function GetUserDataInTsv(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' Tab-separated output is handled entirely by MacroMethod_GetUserDataInTsv; this wrapper
        ' only forwards the macro name and arguments.
        Dim wGetUserDataInTsvMacro As New MacroMethod_GetUserDataInTsv(aUserDataMacro, aMacroName)
        wRet = wGetUserDataInTsvMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　GET_USER_DATA_IN_SV
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function GetUserDataInSv(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' GET_USER_DATA_IN_SV gets its own MacroMethod type, distinct from the CSV and TSV
        ' variants.
        Dim wGetUserDataInSvMacro As New MacroMethod_GetUserDataInSv(aUserDataMacro, aMacroName)
        wRet = wGetUserDataInSvMacro.Execute(aArg)
        Return wRet
    End Function

    ''' <summary>
    ''' マクロ　GET_USER_DATA_IN_SQL_VALUES
    ''' </summary>
    ''' <param name="aUserDataMacro">ユーザーデータマクロクラスオブジェクト</param>
    ''' <param name="aMacroName">マクロ名</param>
    ''' <param name="aArg">引数</param>
    ''' <returns></returns>
    Private Shared Function GetUserDataInSqlValues(ByVal aUserDataMacro As UserDataMacroClass,
                             ByVal aMacroName As String,
                             ByVal aArg As System.Collections.Generic.List(Of String)) As String
        Dim wRet As String = ""
        ' The local is named wGetUserDataInSvMacro but holds a MacroMethod_GetUserDataInSqlValues,
        ' the type registered for GET_USER_DATA_IN_SQL_VALUES.
        Dim wGetUserDataInSvMacro As New MacroMethod_GetUserDataInSqlValues(aUserDataMacro, aMacroName)
        wRet = wGetUserDataInSvMacro.Execute(aArg)
        Return wRet
    End Function
#End Region
#End Region

End Class
