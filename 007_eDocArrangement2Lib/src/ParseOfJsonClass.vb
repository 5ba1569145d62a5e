Imports TokenDef = eDocArrangement2Lib.StringTokenizerOfJson.TokenDef

''' <summary>
''' StringTokenizerOfJson のトークンから JSON を解析し DataClass に入れる。
''' オブジェクトは "hash"、配列は "array" スレッドになり、その中の各要素はキー名（配列は連番）のスレッドになる。
''' 値は "value" に、型は "value_type"（string, number, bool, null）に入る。
''' </summary>
Public Class ParseOfJsonClass

    Private mToken As StringTokenizerOfJson
    Private mData As DataClass

    Public Sub New(ByVal aToken As StringTokenizerOfJson)
        mToken = aToken
    End Sub

    Public ReadOnly Property Data As DataClass
        Get
            Return mData
        End Get
    End Property

    Public Sub Entry()
        mData = New DataClass
        mToken.MoveNext()
        ParseValue(mData)
        mToken.MoveNext()
        If mToken.Current.Def <> TokenDef.eEOF Then
            Throw New Exception(GetErrorString("JSONの終わりの後に文字があります。"))
        End If
    End Sub

    Private Sub ParseValue(ByVal aData As DataClass)
        With mToken.Current
            Select Case .Def
                Case TokenDef.eBRACE_L
                    ParseObject(aData.CreateThread("hash"))
                Case TokenDef.eBRACKET_L
                    ParseArray(aData.CreateThread("array"))
                Case TokenDef.eSTRING
                    SetValue(aData, .Str, "string")
                Case TokenDef.eNUMBER
                    Dim number As Double
                    If Not Double.TryParse(.Str, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then
                        Throw New Exception(GetErrorString("値が正しくありません。"))
                    End If
                    SetValue(aData, .Str, "number")
                Case TokenDef.eTRUE
                    SetValue(aData, "true", "bool")
                Case TokenDef.eFALSE
                    SetValue(aData, "false", "bool")
                Case TokenDef.eNULL
                    SetValue(aData, "null", "null")
                Case Else
                    Throw New Exception(GetErrorString("値がありません。"))
            End Select
        End With
    End Sub

    Private Sub SetValue(ByVal aData As DataClass, ByVal aValue As String, ByVal aType As String)
        aData.AddData(aValue, "value")
        aData.AddData(aType, "value_type")
    End Sub

    Private Sub ParseObject(ByVal aHash As DataClass)
        mToken.MoveNext()
        If mToken.Current.Def = TokenDef.eBRACE_R Then Return
        Do
            If mToken.Current.Def <> TokenDef.eSTRING Then
                Throw New Exception(GetErrorString("キーは文字列で指定してください。"))
            End If
            Dim key As String = mToken.Current.Str
            mToken.MoveNext()
            If mToken.Current.Def <> TokenDef.eCOLON Then
                Throw New Exception(GetErrorString(": がありません。"))
            End If
            mToken.MoveNext()
            ParseValue(aHash.CreateThread(key))
            mToken.MoveNext()
            Select Case mToken.Current.Def
                Case TokenDef.eCOMMA
                    mToken.MoveNext()
                Case TokenDef.eBRACE_R
                    Return
                Case Else
                    Throw New Exception(GetErrorString("} がありません。"))
            End Select
        Loop
    End Sub

    Private Sub ParseArray(ByVal aArray As DataClass)
        mToken.MoveNext()
        If mToken.Current.Def = TokenDef.eBRACKET_R Then Return
        Do
            ParseValue(aArray.CreateThread(""))
            mToken.MoveNext()
            Select Case mToken.Current.Def
                Case TokenDef.eCOMMA
                    mToken.MoveNext()
                Case TokenDef.eBRACKET_R
                    Return
                Case Else
                    Throw New Exception(GetErrorString("] がありません。"))
            End Select
        Loop
    End Sub

    Private Function GetErrorString(ByVal aMessage As String) As String
        With mToken.Current
            Return "文法エラー:" & aMessage & "対象:" & Left(.Str, 200) & " 行:" & .LineCount & " 列:" & .ColumnCount
        End With
    End Function

End Class
