''' <summary>
''' Resets a named sequence setting. The next number becomes the second argument, or the setting's
''' stored initial value when only the name is given, and today's date in yyyy/MM/dd becomes the
''' last reset day. When sharing is enabled, the same pair is written to the shared file, which must
''' already exist. Changes commit before returning and roll back on error.
''' </summary>
Public Class MacroMethod_ResetSeqNo
    Inherits BaseMacroMethodClass

    ''' <summary>マクロクラス</summary>
    Private mMacroClass As AppMacroClass

    Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count < 1 OrElse 2 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は1～2個指定してください。", Me.mMacroName))
        End If
        Dim seqNoName As String = aArg(0)
        Dim withInit As Boolean = 1 < aArg.Count
        Dim initVal As String = If(withInit, aArg(1), "1")

        Dim sequenceSettings As TreeDBClass = AppCommonClass.SequentialNumberListThread
        Dim SeqNoSetting As TreeDBClass = sequenceSettings.SearchEx(seqNoName, "Text")
        If SeqNoSetting Is Nothing Then
            Throw New AppException(String.Format("{0}マクロの連番設定名に指定された連番設定({1})が見つかりません。", Me.mMacroName, seqNoName))
        End If

        Dim sharedSeqNumbers As TreeDBClass = Nothing
        Try
            sequenceSettings.BeginTransaction()

            Dim seqNoSetType As TreeDBClass = SeqNoSetting.Thread("SequentialNumberType")


            ' Unlike the reset inside the count-up macro, the initial value is copied exactly as
            ' stored, without ParseMacro expansion.
            If withInit = False Then
                '第二引数指定なしはSeqNoSetting.Thread("SequentialNumberType").Thread("txtSeqNumberInit").DataValue("Text")に戻す
                initVal = seqNoSetType.Thread("txtSeqNumberInit").DataValue("Text")
            End If

            ' The reset day always uses the current clock; this macro has no start-time argument.
            Dim now As String = Date.Now.ToString("yyyy/MM/dd")

            seqNoSetType.Thread("txtSeqNumber").AddData(initVal, "Text")
            seqNoSetType.Thread("txtSeqNumberLastResetDay").AddData(now, "Text")

            ' The local nodes are updated before the shared-file check. A missing shared file
            ' therefore throws, and the settings transaction is rolled back along with those
            ' updates.
            If seqNoSetType.Thread("chkSeqNumberShare").DataValue("Checked") = "True" Then
                Dim filePath As String = Me.mMacroClass.ParseMacro(seqNoSetType.Thread("txtSeqNumberShareFilePath").DataValue("Text"))
                If Not IO.File.Exists(filePath) Then
                    'エラー
                    Throw New AppException(String.Format("連番設定({0})で指定された共有ファイルが見つかりません。File=[{1}]", seqNoName, filePath))
                End If

                sharedSeqNumbers = New TreeDBClass(filePath, 65536)
                ModuleMain.gSeqNoShareSettings.Add(sharedSeqNumbers)
                sharedSeqNumbers.BeginTransaction()
                Dim tmpSeqNumber As TreeDBClass = sharedSeqNumbers.CreateThread("連番").CreateThread(seqNoName)
                tmpSeqNumber.AddData(initVal, "番号")
                tmpSeqNumber.AddData(now, "最終リセット日")
                sharedSeqNumbers.Commit()
            End If

            seqNoSetType = Nothing

            'リセット実行後、クリアと再採番を行う可能性があるため、ここでコミットを行う
            sequenceSettings.Commit()

            Me.mMacroClass.Msg.MessageOut(String.Format("連番設定「{0}」を初期化しました。", seqNoName), "正常", "")

        Catch ex As Exception
            ' An AppException passes through unchanged; any other exception is wrapped with the
            ' macro name.
            sequenceSettings.Rollback()
            sharedSeqNumbers?.Rollback()
            If ex.GetType() Is GetType(AppException) Then
                Throw ex
            End If
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", Me.mMacroName, ex.Message))
        End Try

        ' Always returns an empty string; success is reported only through the message output.
        Return ""
    End Function

End Class
