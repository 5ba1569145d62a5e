''' <summary>
''' Returns the last reset day of a named sequence setting as stored text, or an empty string when
''' none is found. When sharing is enabled, it reads only the shared file, which must exist, and
''' returns its 最終リセット日 if the 連番 and setting-name nodes are present. Otherwise it reads the local
''' txtSeqNumberLastResetDay Text. Nothing is written, so no transaction is opened.
''' </summary>
Public Class MacroMethod_GetSeqNoLastResetDate
    Inherits BaseMacroMethodClass

    ''' <summary>マクロクラス</summary>
    Private mMacroClass As AppMacroClass

    Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim ret As String = ""

        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", Me.mMacroName))
        End If

        Dim seqNoName As String = aArg(0)
        Dim seqNoSetting As TreeDBClass = AppCommonClass.SequentialNumberListThread.SearchEx(seqNoName, "Text")
        If seqNoSetting Is Nothing Then
            Throw New AppException(String.Format("{0}マクロの連番設定名に指定された連番設定({1})が見つかりません。", Me.mMacroName, seqNoName))
        End If

        Try

            Dim seqNoSetType As TreeDBClass = seqNoSetting.Thread("SequentialNumberType")

            ' With sharing on, the local last reset day is never consulted, even when the shared
            ' file lacks this setting.
            If seqNoSetType.Thread("chkSeqNumberShare").DataValue("Checked") = "True" Then
                Dim filePath As String = Me.mMacroClass.ParseMacro(seqNoSetType.Thread("txtSeqNumberShareFilePath").DataValue("Text"))
                If Not IO.File.Exists(filePath) Then
                    'エラー
                    Throw New AppException(String.Format("連番設定({0})で指定された共有ファイルが見つかりません。File=[{1}]", seqNoName, filePath))
                End If

                Dim sharedSeqNumbers As New TreeDBClass(filePath, 65536)
                ModuleMain.gSeqNoShareSettings.Add(sharedSeqNumbers)
                ' Both levels are checked with Exists, so a shared file without this setting
                ' leaves the result as an empty string.
                If sharedSeqNumbers.Exists("連番") Then
                    Dim seqNo As TreeDBClass = sharedSeqNumbers.Thread("連番")
                    If seqNo.Exists(seqNoName) Then
                        'sharedSeqNumbers上の設定を優先するための確認

                        Dim tmpSeqNumber As TreeDBClass = seqNo.Thread(seqNoName)
                        ret = tmpSeqNumber.DataValue("最終リセット日")
                    End If
                End If
            ElseIf seqNoSetType.Thread("txtSeqNumberLastResetDay").Exists("Text") Then
                ret = seqNoSetType.Thread("txtSeqNumberLastResetDay").DataValue("Text")
            End If
            seqNoSetType = Nothing
        Catch ex As Exception
            ' An AppException passes through unchanged; any other exception is wrapped with the
            ' macro name and its message.
            If ex.GetType() Is GetType(AppException) Then
                Throw ex
            End If
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", Me.mMacroName, ex.Message))
        End Try

        Return ret
    End Function

End Class
