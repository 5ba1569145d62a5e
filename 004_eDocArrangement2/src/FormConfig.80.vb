Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 画面の文字列。名前がそのまま表示文字列になる
    ''' </summary>
    Private Enum Messages
        Err
        バッチ
        フォルダ
        コメント
        ファイルの繰り返し
        テキスト行の繰り返し
        ファイル移動
        ファイルコピー
        ファイル削除
        コマンド
        フォルダ作成
        PDF変換
        マクロ実行
        テキスト読み込み
        テキスト書き込みオープン
        テキスト書き込みクローズ
        テキスト書き込み
        SQL実行
        レコードの繰り返し
        DB接続
        繰り返し
        条件分岐
        満たしている場合
        満たしていない場合
        ファイル検索
        プロセス検索
        プロセスの繰り返し
        アーカイブ
        XDW文書オープン
        XDW文書クローズ
        XBD文書オープン
        XBD文書クローズ
        テキスト貼り付け
        QRコード貼り付け
        画像貼り付け
        矩形貼り付け
        直線貼り付け
        再DocuWorks化
        イメージXdw変換
        ページの繰り返し
        DWアノテーション取得
        QRコード読み取り
        QRコード読み取りv2
        OCR読み取り
        DocuWorks文書変換
        アノテーションの繰り返し
        連番
        メールサーバー
        データベース
        文字列検索置換
    End Enum

    ''' <summary>
    ''' 共通設定のタブ（tabCommonに追加した順）
    ''' </summary>
    Private Enum eTabPageOfConfig
        ParameterlogTab = 2
    End Enum

    Private Function GetResStr(ByVal aMessage As Messages) As String
        Return aMessage.ToString()
    End Function

    ''' <summary>
    ''' ×で閉じるときは変更を破棄してよいか確認する。OK・キャンセルボタンはmClickedCloseButtonを立ててから閉じる
    ''' </summary>
    Private Sub FormConfig_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not mClickedCloseButton Then
                mMsg.MessageOut("設定画面を閉じます。" & Environment.NewLine & Environment.NewLine &
                                "変更内容は保存されません。" & Environment.NewLine & Environment.NewLine & "よろしいですか？", "MsgBoxYesNo", "")
                If mMsg.MessageBoxResult <> MsgBoxResult.Yes Then
                    e.Cancel = True
                    Return
                End If
                mSetting.Rollback()
                If mSettingTool IsNot Nothing Then mSettingTool.Rollback()
            End If
            mClickedCloseButton = False
            SaveFormSetting()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

End Class
