Imports System.Drawing
Imports System.Drawing.Printing

Namespace Global.BelvoRo.Printing

    Public Class PrintOptions
        ''' <summary>True なら経過を [DEBUG] 付きで PrintResult.Errors に残す</summary>
        Public Property DebugMode As Boolean
    End Class

    Public Class PrintResult
        Public Property Success As Boolean
        Public Property Errors As New List(Of String)
    End Class

    ''' <summary>
    ''' 画像ファイルを1ファイル1ページとして、用紙の印刷範囲に縦横比を保って収めて印刷する（System.Drawing.Printing による）
    ''' </summary>
    Public Class ImagePrinter

        ''' <param name="aFiles">画像ファイル（印刷順）</param>
        ''' <param name="aPrinterName">プリンター名。Nothing か空なら通常使うプリンター</param>
        Public Shared Function Print(aFiles As IEnumerable(Of String), aPrinterName As String, aOptions As PrintOptions) As PrintResult
            Dim result As New PrintResult()
            Dim files As List(Of String) = aFiles.ToList()
            If Not PrinterInfo.IsEnabled(aPrinterName) Then
                result.Errors.Add($"プリンターが見つかりません。 {aPrinterName}")
                Return result
            End If
            Using document As New PrintDocument()
                If Not String.IsNullOrEmpty(aPrinterName) Then document.PrinterSettings.PrinterName = aPrinterName
                document.DocumentName = If(files.Count > 0, System.IO.Path.GetFileName(files(0)), "")
                document.PrintController = New StandardPrintController()
                Dim index As Integer = 0
                AddHandler document.PrintPage,
                    Sub(sender, e)
                        Using image As Image = Image.FromFile(files(index))
                            Dim area As Rectangle = e.MarginBounds
                            Dim scale As Double = Math.Min(area.Width / image.Width, area.Height / image.Height)
                            e.Graphics.DrawImage(image, area.X, area.Y, CSng(image.Width * scale), CSng(image.Height * scale))
                        End Using
                        If aOptions IsNot Nothing AndAlso aOptions.DebugMode Then result.Errors.Add($"[DEBUG] {document.PrinterSettings.PrinterName} page {index + 1}: {files(index)}")
                        index += 1
                        e.HasMorePages = index < files.Count
                    End Sub
                If files.Count > 0 Then document.Print()
                result.Success = (index = files.Count)
            End Using
            Return result
        End Function

    End Class

    Public Class PrinterInfo

        ''' <summary>プリンターが登録されていて使えるか（空の名前は通常使うプリンター）</summary>
        Public Shared Function IsEnabled(aPrinterName As String) As Boolean
            Dim settings As New PrinterSettings()
            If Not String.IsNullOrEmpty(aPrinterName) Then
                If Not PrinterSettings.InstalledPrinters.Cast(Of String)().Any(Function(p) String.Equals(p, aPrinterName, StringComparison.OrdinalIgnoreCase)) Then Return False
                settings.PrinterName = aPrinterName
            End If
            Return settings.IsValid
        End Function

        ''' <summary>プリンターの待ち行列の印刷ジョブを全て取り消す（登録されていないプリンターには何もしない）</summary>
        Public Shared Sub ClearAllPrintJobs(aPrinterName As String)
            If Not IsEnabled(aPrinterName) Then Return
            Dim name As String = If(String.IsNullOrEmpty(aPrinterName), New PrinterSettings().PrinterName, aPrinterName)
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Using p As Process = Process.Start(New ProcessStartInfo("cancel", "-a " & name) With {.UseShellExecute = False, .CreateNoWindow = True})
                    p.WaitForExit()
                End Using
            Else
                Using server As New System.Printing.LocalPrintServer()
                    server.GetPrintQueue(name).Purge()
                End Using
            End If
        End Sub

    End Class

End Namespace
