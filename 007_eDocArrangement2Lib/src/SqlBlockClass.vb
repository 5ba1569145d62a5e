''' <summary>
''' SqlCreateClass.Block で作る where 句の条件のまとまり。条件を LogicalOperator（and / or）でつなぐ。
''' </summary>
Public Class SqlBlockClass

    Private mSqlCreate As SqlCreateClass
    Private mConditions As New List(Of String)

    ''' <summary>条件をつなぐ演算子（and / or）</summary>
    Public Property LogicalOperator As String = "and"
    ''' <summary>まとまりの後に付ける文字列</summary>
    Public Property OptionValue As String = ""

    Public Sub New(ByVal aSqlCreate As SqlCreateClass)
        mSqlCreate = aSqlCreate
    End Sub

    ''' <summary>
    ''' 「項目 演算子 値」の条件を加える。値はデータタイプに応じてエスケープする。aOption は条件の後に付ける文字列。
    ''' </summary>
    Public Sub AddOperator(ByVal aItem As String, ByVal aOperator As String, ByVal aValue As String,
                           Optional ByVal aDataType As SqlCreateClass.enumDataType = SqlCreateClass.enumDataType.T_STRING,
                           Optional ByVal aOption As String = "")
        Dim value As String
        Select Case aDataType
            Case SqlCreateClass.enumDataType.T_NUMERIC
                value = mSqlCreate.SqlModule.EscapeNumeric(aValue)
            Case SqlCreateClass.enumDataType.T_DATE
                value = mSqlCreate.SqlModule.EscapeDateTime(aValue)
            Case Else
                value = mSqlCreate.SqlModule.EscapeString(aValue)
        End Select
        mConditions.Add(aItem & " " & aOperator & " " & value & If(aOption = "", "", " " & aOption))
    End Sub

    ''' <summary>
    ''' 条件をつないだ where 句（条件がなければ空文字）。
    ''' </summary>
    Public Function CreateWhere() As String
        If mConditions.Count = 0 Then Return ""
        Return "(" & String.Join(" " & LogicalOperator & " ", mConditions) & ")" & If(OptionValue = "", "", " " & OptionValue)
    End Function

End Class
