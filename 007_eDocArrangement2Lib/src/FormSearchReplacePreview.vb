''' <summary>
''' A preview dialog that shows the search and replace strings the caller assigns through
''' SearchString and ReplaceString before the form loads. On Load it copies them into read-only text
''' boxes and restores the saved layout. On close it saves that layout back into gConfigInfo under
''' the key "FormSearchReplacePreview". Save and load register the same control names, the form name
''' and SplitContainer1, so changing one side requires changing the other.
''' </summary>
Public Class FormSearchReplacePreview

    Private mReplaceString As String
    Private mSearchString As String

#Region "プロパティ"
    Public Property ReplaceString As String
        Get
            Return mReplaceString
        End Get
        Set(value As String)
            mReplaceString = value
        End Set
    End Property

    Public Property SearchString As String
        Get
            Return mSearchString
        End Get
        Set(value As String)
            mSearchString = value
        End Set
    End Property
#End Region 'プロパティ

#Region "ボタン系"
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region 'ボタン系

#Region "フォームイベント"
    Private Sub FormSearchReplacePreview_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Values are copied only here, so assignments made after Load are not displayed.
        Me.txtSearchString.Text = Me.mSearchString
        Me.txtReplaceString.Text = Me.mReplaceString

        ' Collapses the selection to the start so neither text box opens with its text
        ' highlighted.
        Me.txtSearchString.Select(0, 0)
        Me.txtReplaceString.Select(0, 0)

        LoadFormSetting()
    End Sub
#End Region 'フォームイベント

#Region "フォームの設定値を保存"
    ''' <summary>
    ''' フォームの設定値を保存
    ''' </summary>
    Private Sub SaveFormSetting()
        'コントロールの設定処理の宣言
        Dim ctrlSaveLoad As New CtrlSaveLoadForTreeDBClass(Me)
        ' Group and the registered names must match LoadFormSetting, otherwise saved values are
        ' not found on the next load.
        Dim ctrlSaveLoadGroup As CtrlSaveLoadGroupClass

        ctrlSaveLoadGroup = ctrlSaveLoad.Group("FormSearchReplacePreview")
        ctrlSaveLoadGroup.AddControlName(Me.Name)
        ctrlSaveLoadGroup.AddControlName(SplitContainer1.Name)

        ' Wraps the save in a transaction on gConfigInfo; loading reads without one.
        gConfigInfo.BeginTransaction()
        ctrlSaveLoad.Save(gConfigInfo, "FormSearchReplacePreview", Controls)
        gConfigInfo.Commit()
    End Sub
#End Region 'フォームの設定値を保存

#Region "フォームの設定値を読み込む処理"
    ''' <summary>
    ''' フォームの設定値を読み込む処理
    ''' </summary>
    Private Sub LoadFormSetting()
        Dim ctrlSaveLoad As New CtrlSaveLoadForTreeDBClass(Me)
        ' Fixes the form's Name before it is registered, so the stored key does not depend on the
        ' designer-assigned name; the later save reuses this name.
        Me.Name = "FormSearchReplacePreview"
        Dim ctrlSaveLoadGroup As CtrlSaveLoadGroupClass

        ctrlSaveLoadGroup = ctrlSaveLoad.Group("FormSearchReplacePreview")
        ctrlSaveLoadGroup.AddControlName(Me.Name)
        ctrlSaveLoadGroup.AddControlName(SplitContainer1.Name)

        ctrlSaveLoad.Load(gConfigInfo, "FormSearchReplacePreview", Me.Controls)
    End Sub

    ''' <summary>
    ''' Runs after the form has closed, so the layout it saves is the final one shown.
    ''' </summary>
    Private Sub FormSearchReplacePreview_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        SaveFormSetting()
    End Sub
#End Region 'フォームの設定値を読み込む処理

End Class
