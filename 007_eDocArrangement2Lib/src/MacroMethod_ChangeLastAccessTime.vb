' Sets the last access time of the file or folder named by the first macro argument to the
' date-time text in the second, and reports the old and new times through the owning macro class.
' The constructor passes the macro name to the base class and keeps the macro class for output.
' Method checks for exactly two arguments and validates the time with IsDate. It then updates the
' file or the folder at the path, whichever exists. A missing path is skipped without error, and
' the result is always an empty string.
Imports System.IO

''' <summary>
''' ChangeLastAccessTime マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_ChangeLastAccessTime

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
        ' The base class stores the name that Method uses as mMacroName in its error messages.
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
        If aArg.Count <> 2 Then
            ' Two arguments are required: the path and the new access time.
            Throw New AppException(
                String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        ' 指定時刻をDate型に変換
        If Not IsDate(aArg(1)) Then
            ' Checking IsDate first means the parse below only sees text that converts, and the
            ' error echoes the bad value.
            Throw New AppException(
                String.Format("{0}マクロの2番目の引数は日付日時形式(yyyy/MM/dd HH:mm:ss)で指定してください。 {1}", mMacroName, aArg(1)))
        End If
        ' targetTime is used only for the report text; the setters below convert aArg(1) again
        ' with CDate.
        Dim targetTime = DateTime.Parse(aArg(1))

        ' アクセス日時を更新
        If File.Exists(aArg(0)) Then
            ' The previous access time is captured first so the message can show the change.
            Dim prevTime = File.GetLastAccessTime(aArg(0))
            File.SetLastAccessTime(aArg(0), CDate(aArg(1)))
            mMacroClass.OutputMessage(
                String.Format("{0} のアクセス日時を {1} から {2} に変更しました。",
                    aArg(0), prevTime.ToString("yyyy/MM/dd HH:mm:ss"), targetTime.ToString("yyyy/MM/dd HH:mm:ss")))
        End If
        ' This is not ElseIf, but File.Exists and Directory.Exists never both hold for one path,
        ' so only one update happens.
        If Directory.Exists(aArg(0)) Then
            Dim prevTime = Directory.GetLastAccessTime(aArg(0))
            Directory.SetLastAccessTime(aArg(0), CDate(aArg(1)))
            mMacroClass.OutputMessage(
                String.Format("{0} のアクセス日時を {1} から {2} に変更しました。",
                    aArg(0), prevTime.ToString("yyyy/MM/dd HH:mm:ss"), targetTime.ToString("yyyy/MM/dd HH:mm:ss")))
        End If
        ' The macro yields an empty string whether or not anything was updated.
        Return ""
    End Function

End Class
