Imports System.IO

''' <summary>
''' GetLastAccessTime マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_GetLastAccessTime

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
        If aArg.Count <> 1 Then
            ' Exactly one argument: the file or folder path.
            Throw New AppException(
                String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        '--- 戻り値
        Dim resultValue As String

        ' Files are checked before folders. A path that is neither throws, so the result is
        ' never empty.
        If File.Exists(aArg(0)) Then
            ' The result is local time in the form "yyyy/MM/dd HH:mm:ss". Fractions of a
            ' second are dropped.
            resultValue = Format(File.GetLastAccessTime(aArg(0)), "yyyy/MM/dd HH:mm:ss")

        ElseIf Directory.Exists(aArg(0)) Then
            resultValue = Format(Directory.GetLastAccessTime(aArg(0)), "yyyy/MM/dd HH:mm:ss")

        Else
            '--- ファイル、フォルダが存在しない場合
            Throw New AppException(
                String.Format("{0}マクロで指定されたファイル又はフォルダが見つかりません。", mMacroName))

        End If

        Return resultValue
    End Function

End Class
