Imports System.Text.RegularExpressions
Imports eDocArrangement2Lib

''' <summary>
''' 正規表現のテスト画面。テスト文字列の各行に正規表現を当てて、一致とグループを表示する
''' </summary>
Public Class FormRegExpTest1

    ''' <summary>OKで閉じたときだけFalse</summary>
    Public ReadOnly Property Cancel As Boolean
        Get
            Return Me.DialogResult <> DialogResult.OK
        End Get
    End Property

    Public Sub SetRegExp(ByVal aRegExp As String)
        txtRegExp.Text = aRegExp
    End Sub

    Public Function GetRegExp() As String
        Return txtRegExp.Text
    End Function

    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        Try
            Dim err As String = CommonLibClass.ValidateRegex(txtRegExp.Text)
            If err <> "" Then
                txtResult.Text = err
                Return
            End If
            Dim re As New Regex(txtRegExp.Text)
            Dim result As New System.Text.StringBuilder
            For Each line As String In txtTestString.Lines
                Dim m As Match = re.Match(line)
                result.Append(line & " : ")
                If m.Success Then
                    result.Append("[" & m.Value & "]")
                    For i As Integer = 1 To m.Groups.Count - 1
                        result.Append(" " & i & ":[" & m.Groups(i).Value & "]")
                    Next
                Else
                    result.Append("一致なし")
                End If
                result.AppendLine()
            Next
            txtResult.Text = result.ToString()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
End Class
