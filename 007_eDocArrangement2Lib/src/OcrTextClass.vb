' Reads OCR settings from user data, checks them, and turns them into page options for a text
' recognizer. It also renders a DocuWorks page to a grayscale PNG and reads an image's pixel size.
' A typical path is ReadOptions building an OcrOptions, then RecognizePage passing it through
' ToPageOptions to the recognizer's Ocr call. CheckAvailable and RecognizePage rethrow
' InvalidOperationException as a plain Exception that keeps the same message. All members are
' shared and keep no state between calls.
Option Strict On

Imports System.Drawing
Imports System.Globalization
Imports System.IO

Imports BelvoRo
Imports BelvoRo.Data
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo.TextRecognition

Public Class OcrTextClass

    Public Const TEXT_SOURCE As String = "OCR"
    Public Const TEXT_VERSION As Integer = 2

    Public Class OcrOptions

        ' 画像化時のDPI
        Public Property Dpi As Integer = 300
        ' "1"・"0"・"Auto" のどれか
        Public Property AreaOnly As String = "Auto"
        ' トリミング範囲の幅（単位mm）
        Public Property Margin As Double = 10
        ' タイムアウト（秒）
        Public Property Timeout As Integer = 180

    End Class

    ''' <summary>
    ''' A blank name returns the defaults. Otherwise the name must refer to a Thread entry. Each of
    ''' the four String keys inside that entry replaces its default only when it is present and
    ''' non-blank. A bad value throws, and the message includes the text that was given. Example:
    ''' Dpi "  200 " is trimmed to 200, which lies inside 150–600.
    ''' </summary>
    Public Shared Function ReadOptions(aUserData As DataClass, aUserDataName As String) As OcrOptions
        Dim result As OcrOptions = New OcrOptions()
        If String.IsNullOrWhiteSpace(aUserDataName) Then
            Return result
        End If

        If aUserData.Exists(aUserDataName) = False OrElse aUserData.DataType(aUserDataName) <> DataClass.eDataType.Thread Then
            Throw New Exception(String.Format("ユーザーデータに指定されたキーが存在しません。 {0}", aUserDataName))
        End If

        Dim options As DataClass = aUserData.Thread(aUserDataName)
        Dim value As String

        value = OcrTextClass.GetValue(options, NameOf(result.Dpi))
        If Not value Is Nothing Then
            result.Dpi = CheckInteger(value, 150, 600, $"OCRオプションの {NameOf(result.Dpi)} には150～600の整数を指定してください。")
        End If
        value = OcrTextClass.GetValue(options, NameOf(result.AreaOnly))
        If Not value Is Nothing Then
            ' Matching ignores case after trimming, so " AUTO " becomes "Auto", the form that
            ' ToPageOptions expects.
            Select Case value.Trim().ToLower()
                Case "1"
                    result.AreaOnly = "1"
                Case "0"
                    result.AreaOnly = "0"
                Case "auto"
                    result.AreaOnly = "Auto"
                Case Else
                    ' The doubled braces come out of interpolation as {0}, which String.Format
                    ' then fills with the raw value.
                    Throw New Exception(String.Format($"OCRオプションの {NameOf(result.AreaOnly)} には 1・0・Auto のどれかを指定してください。 指定された値 [{{0}}]", value))
            End Select
        End If
        value = GetValue(options, NameOf(result.Margin))
        If Not value Is Nothing Then
            Dim margin As Double
            ' Invariant culture makes "2.5" parse as 2.5 in any locale. NaN and values outside
            ' 0–50 inclusive are rejected.
            If Not (Double.TryParse(value.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, margin) AndAlso Not Double.IsNaN(margin) AndAlso 0 <= margin AndAlso margin <= 50) Then
                Throw New Exception(String.Format($"OCRオプションの {NameOf(result.Margin)} には0～50の数値(mm)を指定してください。 指定された値 [{{0}}]", value))
            End If
            result.Margin = margin
        End If
        value = OcrTextClass.GetValue(options, NameOf(result.Timeout))
        If Not value Is Nothing Then
            result.Timeout = CheckInteger(value, 10, 60 * 60, $"OCRオプションの {NameOf(result.Timeout)} には10～3600の整数(秒)を指定してください。")
        End If
        Return result
    End Function

    Public Shared Function ToPageOptions(aOptions As OcrOptions) As OcrPageOptions
        Dim pageOptions As OcrPageOptions = New OcrPageOptions()
        ' Any value other than "1" or "0" maps to Auto. A hand-built OcrOptions with an unexpected
        ' AreaOnly string therefore still gets a valid mode.
        Select Case aOptions.AreaOnly
            Case "1"
                pageOptions.Area = OcrAreaMode.AreaOnly
            Case "0"
                pageOptions.Area = OcrAreaMode.WholePage
            Case Else
                pageOptions.Area = OcrAreaMode.Auto
        End Select
        pageOptions.Margin = aOptions.Margin
        ' Seconds become milliseconds. With values from ReadOptions this is at most 3600 * 1000 =
        ' 3,600,000.
        pageOptions.TimeoutMilliseconds = aOptions.Timeout * 1000
        Return pageOptions
    End Function

    Public Shared Sub CheckAvailable()
        Try
            TextRecognizer.CheckOcrAvailable(Nothing)
        Catch ex As InvalidOperationException
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public Shared Function RecognizePage(aRecognizer As TextRecognizer, aImageFileName As String, aWidth As Double, aHeight As Double, aRegions As List(Of TextRegion), aOptions As OcrOptions) As PageText
        Try
            Return aRecognizer.Ocr(aImageFileName, aWidth, aHeight, aRegions, ToPageOptions(aOptions))
        Catch ex As InvalidOperationException
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The page is rendered at the given DPI in grayscale and written as PNG. The bitmap is
    ''' disposed once it has been saved.
    ''' </summary>
    Public Shared Sub WriteXdwPageImage(aPage As DocuWorksPage, aDpi As Integer, aFileName As String)
        Dim option_ As XDW_IMAGE_OPTION = New XDW_IMAGE_OPTION()
        option_.Dpi.Value = aDpi
        option_.Color.Value = XDW_IMAGE_COLOR.GRAYSCALE

        Using pageImage As Bitmap = aPage.ConvertToBitmap(option_)
            pageImage.Save(aFileName, Imaging.ImageFormat.Png)
        End Using
    End Sub

    Public Shared Sub GetImageSize(aImageFileName As String, ByRef aWidth As Integer, ByRef aHeight As Integer)
        Using stream As FileStream = File.OpenRead(aImageFileName)
            ' The image is disposed before the stream it was read from, so the stream stays open
            ' while the image is in use. Only Width and Height are read.
            Using sourceImage As Image = Image.FromStream(stream, False, False)
                aWidth = sourceImage.Width
                aHeight = sourceImage.Height
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A missing key, a non-String type and a blank value all return Nothing, and the caller keeps
    ''' the default for each.
    ''' </summary>
    Private Shared Function GetValue(aOptionData As DataClass, aKey As String) As String
        If aOptionData.Exists(aKey) = False OrElse aOptionData.DataType(aKey) <> DataClass.eDataType.String Then
            Return Nothing
        End If
        Dim value As String = aOptionData.DataValue(aKey)
        If String.IsNullOrWhiteSpace(value) Then
            Return Nothing
        End If
        Return value
    End Function

    ''' <summary>
    ''' Both bounds are inclusive: Timeout "3600" passes and "3601" throws. The message ends with
    ''' the original untrimmed text.
    ''' </summary>
    Private Shared Function CheckInteger(aValue As String, aMin As Integer, aMax As Integer, aErrorMessage As String) As Integer
        Dim value As Integer
        If Not (Integer.TryParse(aValue.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, value) AndAlso aMin <= value AndAlso value <= aMax) Then
            Throw New Exception(String.Format("{0} 指定された値 [{1}]", aErrorMessage, aValue))
        End If
        Return value
    End Function

End Class
