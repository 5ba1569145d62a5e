' Gathers the settings for an import: a page, an .xdw file picked through a file browser, a
' base-point corner and an inside flag. Each property reads its control's current value when
' called, so it returns whatever was last entered. The corner list is filled on each load.
Imports eDocArrangement2Lib

Public Class FormAnnoImport

    Public Property Page As String
        Get
            Return txtImportPage.Text
        End Get
        Set(value As String)
            txtImportPage.Text = value
        End Set
    End Property

    Public ReadOnly Property FileName As String
        Get
            Return txtImportFile.Text
        End Get
    End Property

    Public ReadOnly Property BasePoint As String
        Get
            Return cboBasePoint.Text
        End Get
    End Property

    ''' <summary>
    ''' The check box state is returned as the text "True" or "False" rather than a Boolean,
    ''' matching the other string properties.
    ''' </summary>
    Public ReadOnly Property Inside As String
        Get
            Dim ImportInside As String

            If chkImportInside.Checked = True Then
                ImportInside = "True"
            Else
                ImportInside = "False"
            End If
            Return ImportInside
        End Get

    End Property

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub FormAnnoImport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Four corner labels are added on every load, and the upper-left label is passed to
        ' BindData as the default selection.
        Dim clsPoint As New ComboBoxClass(cboBasePoint)

        clsPoint.AddItem("左上")
        clsPoint.AddItem("右上")
        clsPoint.AddItem("左下")
        clsPoint.AddItem("右下")

        clsPoint.BindData("左上", ComboBoxClass.SelectType.text)

    End Sub

    Private Sub btnImportFileRef_Click(sender As Object, e As EventArgs) Handles btnImportFileRef.Click

        Try

            Dim FD As New OpenFileDialog
            Dim buf As String
            With FD
                ' Both checks need a non-empty path. An existing file fills in the name, and an
                ' existing parent folder sets the start folder. A bare name gives an empty folder,
                ' which fails Directory.Exists.
                If txtImportFile.Text <> "" AndAlso System.IO.File.Exists(txtImportFile.Text) = True Then
                    .FileName = System.IO.Path.GetFileName(txtImportFile.Text)
                End If
                If txtImportFile.Text <> "" AndAlso System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(txtImportFile.Text)) = True Then
                    .InitialDirectory = System.IO.Path.GetDirectoryName(txtImportFile.Text)
                End If
                .Filter = "XDWファイル(*.xdw)|*.xdw"
                .FilterIndex = 1
            End With

            buf = OpenFile(FD)

            ' OpenFile returns an empty string on cancel, so the previous path is kept.
            If buf.Length > 0 Then
                txtImportFile.Text = buf
            End If

        Catch ex As Exception
            ErrorMessage(ex)

        End Try

    End Sub

    ''' <summary>
    ''' RestoreDirectory puts back the process's current directory after the dialog closes.
    ''' </summary>
    Private Function OpenFile(ByVal vDialog As OpenFileDialog) As String

        With vDialog
            'ダイアログタイトル
            .Title = "開くファイルを選択してください"
            'ダイアログを表示する前に、カレントディレクトリを変更するか
            '.RestoreDirectory を True に設定
            .RestoreDirectory = True
            'ダイアログを表示
            If .ShowDialog(Me) = DialogResult.OK Then
                Return .FileName
            Else
                Return ""
            End If
        End With

    End Function

    ''' <summary>
    ''' Like Cancel, this only closes the form and sets no DialogResult.
    ''' </summary>
    Private Sub btmImport_Click(sender As Object, e As EventArgs) Handles btmImport.Click
        Me.Close()

    End Sub
End Class
