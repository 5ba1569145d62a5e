''' <summary>
''' 設定ファイルのあるフォルダのパスを返すマクロ。
''' </summary>
Public Class MacroMethod_GetSettingFolderPath
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count <> 1 OrElse aArg(0) <> "" Then
            Throw New AppException(String.Format("{0}マクロの引数は指定しないでください。", mMacroName))
        End If

        Return IO.Path.GetDirectoryName(ModuleMain.gIni.IniFileName)
    End Function

End Class
