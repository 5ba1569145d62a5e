Imports eDocArrangement2Lib
Public Class Scratch
    Private Shared Function Parse(text As String) As String
        Dim exec As New AppExecClass()
        Dim tokens As New StringTokenizerOfeDocArrangementClass()
        Dim macro As New AppMacroClass(tokens, New MessageControlClass(), False, exec, exec.DataManager, Nothing, exec.UserData, "", "", Nothing)
        Dim parser As New ParseOfeDocArrangementClass(tokens, macro.pMacro)
        parser.OnFileLoopExecute = AddressOf macro.ExecuteFileLoop
        tokens.Text = text
        Return parser.Entry()
    End Function
    <Fact>
    Public Sub Run()
        Dim out As New System.Text.StringBuilder()
        For Each l In IO.File.ReadAllLines("/tmp/scr/in.txt")
            If l.Trim() = "" Then Continue For
            Try
                out.AppendLine(l & "  =>  [" & Parse(l) & "]")
            Catch ex As Exception
                out.AppendLine(l & "  =>  EXC " & ex.GetType().Name & ": " & ex.Message & " " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, "") & ex.StackTrace.Split(vbLf).Take(4).Aggregate("", Function(a, b) a & " | " & b.Trim()))
            End Try
        Next
        IO.File.WriteAllText("/tmp/scr/out.txt", out.ToString())
    End Sub
End Class
