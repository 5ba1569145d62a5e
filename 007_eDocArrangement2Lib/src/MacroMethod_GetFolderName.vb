Imports System.IO

''' <summary>
''' Returns one folder name from the directory part of a path, counted from the end.
''' </summary>
Public Class MacroMethod_GetFolderName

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
        If aArg.Count() < 1 OrElse aArg.Count > 2 Then
            Throw New AppException(
                String.Format("{0}マクロの引数は1～2個指定してください。", mMacroName))
        End If

        Dim result As String
        ' For "C:\a\b\c.txt" the parts are "C:", "a" and "b". The directory comes back with the
        ' system's separator ("/" under Mono), so that splits too.
        Dim folders As String() = Path.GetDirectoryName(aArg(0)).Split("\"c, Path.DirectorySeparatorChar)

        If aArg.Count = 2 AndAlso IsNumeric(aArg(1)) Then
            '--- 指定の位置をフォルダ名として取得する
            Dim index As Integer = CInt(aArg(1))

            ' Index 1 is the nearest folder. With the parts above, 1 gives "b", 2 gives "a", 3
            ' gives "C:", and 0 or 4 give an empty string. A non-numeric second argument is
            ' ignored, and the nearest folder is returned.
            If 0 < index AndAlso index <= folders.Length Then
                '--- 有効なIndex
                result = folders(folders.Length - index)
            Else
                '--- 無効なIndexの場合、空を返す
                result = ""
            End If
        Else
            '--- 指定がない場合、1つ上のフォルダ名を返す
            result = folders(folders.Length - 1)
        End If

        Return result
    End Function

End Class
