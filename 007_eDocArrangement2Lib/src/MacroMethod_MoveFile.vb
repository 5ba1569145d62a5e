''' <summary>
''' MoveFile マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_MoveFile

    Inherits BaseMacroMethodClass

    '-----------------------------------------------------------------------
    ' メンバー変数群
    '-----------------------------------------------------------------------

    ''' <summary>
    ''' マクロクラスです。
    ''' </summary>
    Private mMacroClass As BasicMacroClass

    '-----------------------------------------------------------------------
    ' 関数名 : New
    ' 機能 : コンストラクタ
    ' 引数 : aMacroClass     I - マクロクラスのオブジェクト
    '        aMacroName      I - マクロ名
    ' 返り値 : なし
    ' 機能説明 : 
    ' 備考 : 
    '-----------------------------------------------------------------------
    Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
        ' The base class keeps the name, used as mMacroName in error text.
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    '-----------------------------------------------------------------------
    ' 関数名 : Method
    ' 機能 : マクロメソッドの実装を行う。
    ' 引数 : aArg I - マクロの引数
    ' 返り値 : マクロの実行結果
    ' 機能説明 : 
    ' 備考 : 
    '-----------------------------------------------------------------------
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' 引数のチェック
        If aArg.Count < 2 OrElse aArg.Count > 5 Then
            ' Two to five arguments: source, destination, prompt name, prompt message and history
            ' key, where the last three are optional.
            Throw New AppException(
                String.Format("{0}マクロの引数は2～5個指定してください。", mMacroName))
        End If

        Dim src As String = aArg(0)
        Dim dest As String = aArg(1)
        ' Omitted optional arguments become empty strings. For example, with four arguments
        ' historyKey is "".
        Dim promptName As String = If(2 < aArg.Count, aArg(2), "")
        Dim promptMessage As String = If(3 < aArg.Count, aArg(3), "")
        Dim historyKey As String = If(4 < aArg.Count, aArg(4), "")

        Try
            ' FileSystem2.MoveFile receives all five values and returns the message and
            ' destination file name used below.
            Dim result = FileSystem2.MoveFile(src, dest, promptName, promptMessage, historyKey)

            ' Output happens only when the move produced a non-empty message.
            If 0 < result.Message.Length Then
                '--- メッセージを出力する
                mMacroClass.OutputMessage(result.Message)
            End If

            '--- 処理したファイル名を返す
            Return result.DestinationFileName
        Catch ex As Exception
            ' Any exception from the move, including an AppException, is rewrapped with the macro
            ' name as prefix.
            Throw New AppException(
                    String.Format("{0}マクロ: {1}", mMacroName, ex.Message))
        End Try
    End Function

End Class
