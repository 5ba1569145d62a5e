''' <summary>
''' CopyFile マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_CopyFile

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
        ' The macro name goes to the base class and reappears as mMacroName in error text.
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
        If aArg.Count < 2 OrElse aArg.Count > 4 Then
            ' Two to four arguments: source, destination, and optionally a prompt name and a
            ' prompt message.
            Throw New AppException(
                String.Format("{0}マクロの引数は2～4個指定してください。", mMacroName))
        End If

        Dim src As String = aArg(0)
        Dim dest As String = aArg(1)
        ' Missing optional arguments become empty strings. For example, with three arguments
        ' promptName is aArg(2) and promptMessage is "".
        Dim promptName As String = If(2 < aArg.Count, aArg(2), "")
        Dim promptMessage As String = If(3 < aArg.Count, aArg(3), "")

        Try
            ' FileSystem2.CopyFile does the work and returns an object whose Message and
            ' DestinationFileName are used below.
            Dim result = FileSystem2.CopyFile(src, dest, promptName, promptMessage)

            ' Output happens only when the copy produced a non-empty message.
            If 0 < result.Message.Length Then
                '--- メッセージを出力する
                mMacroClass.OutputMessage(result.Message)
            End If

            '--- 処理したファイル名を返す
            Return result.DestinationFileName
        Catch ex As Exception
            ' Every exception, including an AppException raised inside, is rewrapped with the
            ' macro name as prefix.
            Throw New AppException(
                    String.Format("{0}マクロ: {1}", mMacroName, ex.Message))
        End Try
    End Function

End Class

''' <summary>
''' MultiCopyFile マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_MultiCopyFile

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
        ' The name is stored in the base class for error messages; the macro class is kept for
        ' output.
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
        If aArg.Count <> 3 Then
            ' Three arguments are required: the source, a destination containing the "[No]"
            ' placeholder, and a repeat count.
            Throw New AppException(
                String.Format("{0}マクロの引数は3個指定してください。", mMacroName))
        End If
        ' IsNumeric accepts text such as "1.5", but Integer.TryParse rejects it, so together they
        ' demand an integer string.
        If Not IsNumeric(aArg(2)) OrElse Not Integer.TryParse(aArg(2), Nothing) Then
            Throw New AppException(
                String.Format("{0}マクロの3番目の引数は数字を指定してください。", mMacroName))
        End If

        Dim src = aArg(0)
        Dim dest = aArg(1)
        ' A count of zero or below makes the loop below run no times and copy nothing.
        Dim count As Integer = Integer.Parse(aArg(2))

        For i As Integer = 1 To count
            ' Each pass replaces "[No]" with the pass number. With count 3 and destination
            ' "out[No].txt", the copies go to out1.txt, out2.txt and out3.txt. A destination
            ' without the placeholder gets the same name on every pass.
            FileSystemClass.CopyFile(src, dest.Replace("[No]", i.ToString()), 5)
            ' One message is written per copy, showing the expanded destination.
            mMacroClass.OutputMessage(src & "から" & dest.Replace("[No]", i.ToString()) & "へコピーしました。")
        Next

        ' The result is empty; the destinations are reported only through the messages.
        Return ""
    End Function

End Class
