' Turns QR decode results into named text entries in a DataClass tree, converting pixel
' coordinates to millimetres at the given DPI. WriteSymbols creates one child thread per symbol,
' numbered from "1", holding its text, corner positions, top-edge angle, page-rotation correction
' and structured-append details. WriteInfo writes summary values and a "SuspectedRegions" thread
' with one numbered child per region. Both rely on ConvertPixelToMm, and WriteSymbols also uses
' CalculateDegree and CalculateDegreeForRotatePage. Values go through CStr or ToString, so decimal
' formatting follows the current culture.
Imports BelvoRo.EDocQR

Public Class DecodeQrUserDataWriterClass
    Private Const INCH_TO_MM As Double = 25.4R

    Public Shared Sub WriteSymbols(aTargetData As DataClass, aSymbols As IList(Of QrSymbol), aDpi As Integer)
        For i As Integer = 0 To aSymbols.Count - 1
            Dim s As QrSymbol = aSymbols(i)

            Dim lLeftTopX As Double = 0
            Dim lLeftTopY As Double = 0
            Dim lRightTopX As Double = 0
            Dim lRightTopY As Double = 0
            Dim lRightBottomX As Double = 0
            Dim lRightBottomY As Double = 0
            Dim lLeftBottomX As Double = 0
            Dim lLeftBottomY As Double = 0

            ' When a symbol has no position, all eight corners stay 0, so the angle and the page
            ' rotation are both written as 0.
            If Not s.Position Is Nothing Then
                lLeftTopX = ConvertPixelToMm(s.Position.TopLeft.X, aDpi)
                lLeftTopY = ConvertPixelToMm(s.Position.TopLeft.Y, aDpi)
                lRightTopX = ConvertPixelToMm(s.Position.TopRight.X, aDpi)
                lRightTopY = ConvertPixelToMm(s.Position.TopRight.Y, aDpi)
                lRightBottomX = ConvertPixelToMm(s.Position.BottomRight.X, aDpi)
                lRightBottomY = ConvertPixelToMm(s.Position.BottomRight.Y, aDpi)
                lLeftBottomX = ConvertPixelToMm(s.Position.BottomLeft.X, aDpi)
                lLeftBottomY = ConvertPixelToMm(s.Position.BottomLeft.Y, aDpi)
            End If

            ' Only the top edge, from top-left to top-right, sets the angle.
            Dim lDegree As Double = CalculateDegree(lLeftTopX, lLeftTopY, lRightTopX, lRightTopY)

            Dim lIsStructuredAppend As Boolean = False
            Dim lTotalNumber As Integer = 0
            Dim lSequenceNumber As Integer = 0
            Dim lCheckDigit As Byte = 0

            ' Symbols that are not part of a structured append keep 0 for the total, sequence and
            ' check digit, and False for the flag.
            If Not s.Concatenation Is Nothing AndAlso
               s.Concatenation.IsStructuredAppend _
            Then
                lIsStructuredAppend = True
                lTotalNumber = s.Concatenation.Count
                ' The sequence is written one-based, so a Sequence of 0 is stored as 1.
                lSequenceNumber = s.Concatenation.Sequence + 1
                lCheckDigit = s.Concatenation.Parity
            End If

            ' Each symbol's thread is named by its one-based position in aSymbols.
            Dim t As DataClass = aTargetData.CreateThread(CStr(i + 1))
            t.AddData(CStr(aDpi), "Dpi")
            t.AddData(s.Text, "Data")
            t.AddData(CStr(s.Version), "Version")
            t.AddData(CStr(CInt(s.Level)), "Level")
            t.AddData(CStr(lLeftTopX), "LeftTopX")
            t.AddData(CStr(lLeftTopY), "LeftTopY")
            t.AddData(CStr(lRightTopX), "RightTopX")
            t.AddData(CStr(lRightTopY), "RightTopY")
            t.AddData(CStr(lRightBottomX), "RightBottomX")
            t.AddData(CStr(lRightBottomY), "RightBottomY")
            t.AddData(CStr(lLeftBottomX), "LeftBottomX")
            t.AddData(CStr(lLeftBottomY), "LeftBottomY")
            t.AddData(CStr(lDegree), "Dgree")
            t.AddData(CStr(CalculateDegreeForRotatePage(lDegree)), "DegreeForRotatePage")
            t.AddData(CStr(lTotalNumber), "TotalNumber")
            t.AddData(CStr(lSequenceNumber), "SequenceNumber")
            t.AddData(CStr(lCheckDigit), "CheckDigit")
            t.AddData(CStr(s.MaskPattern), "MaskPattern")
            t.AddData(s.CharacterSet, "CharacterSet")
            t.AddData(CStr(s.ErrorsCorrected), "ErrorsCorrected")
            t.AddData(s.DetectorStrategy, "DetectorStrategy")
            t.AddData(CStr(lIsStructuredAppend), "IsStructuredAppend")
        Next
    End Sub

    ''' <summary>
    ''' The symbol count comes from the caller and is not read from aDecodeResult.
    ''' </summary>
    Public Shared Sub WriteInfo(aTargetData As DataClass, aDecodeResult As DecodeResult, aSymbolCount As Integer, aDpi As Integer)
        aTargetData.AddData(aSymbolCount.ToString, "Count")
        aTargetData.AddData(aDecodeResult.TimedOut.ToString, "TimedOut")
        aTargetData.AddData(aDecodeResult.ElapsedMilliseconds.ToString, "ElapsedMilliseconds")
        aTargetData.AddData(aDecodeResult.SuspectedRegions.Count.ToString, "SuspectedRegionCount")

        ' The "SuspectedRegions" thread is created even when there are no regions, so it can be
        ' empty.
        Dim t As DataClass = aTargetData.CreateThread("SuspectedRegions")
        For i As Integer = 0 To aDecodeResult.SuspectedRegions.Count - 1
            Dim r As SuspectedRegion = aDecodeResult.SuspectedRegions(i)

            Dim s As DataClass = t.CreateThread((i + 1).ToString)
            s.AddData(ConvertPixelToMm(r.Left, aDpi).ToString, "Left")
            s.AddData(ConvertPixelToMm(r.Top, aDpi).ToString, "Top")
            s.AddData(ConvertPixelToMm(r.Width, aDpi).ToString, "Width")
            s.AddData(ConvertPixelToMm(r.Height, aDpi).ToString, "Height")
            s.AddData(ConvertPixelToMm(r.Center.X, aDpi).ToString, "CenterX")
            s.AddData(ConvertPixelToMm(r.Center.Y, aDpi).ToString, "CenterY")
            s.AddData(r.FinderCount.ToString, "FinderCount")
            s.AddData(r.Confidence.ToString, "Confidence")
        Next
    End Sub

    Public Shared Function ConvertPixelToMm(aPixel As Integer, aDpi As Integer) As Double
        ' Integer operands still divide as Double here. For example, 100 pixels at 300 dpi is
        ' 8.4666… mm, which rounds to 8.47. A DPI of 0 yields Infinity, or NaN for a 0 pixel
        ' value.
        Return Math.Round(aPixel / aDpi * INCH_TO_MM, 2, MidpointRounding.AwayFromZero)
    End Function

    Public Shared Function CalculateDegree(aLeftTopX As Double, aLeftTopY As Double, aRightTopX As Double, aRightTopY As Double) As Double
        ' Atan2 gives an angle in (-180, 180], rounded to whole degrees. Negative results are
        ' shifted into 0 to 359. For example, a top-right corner 10 units below the top-left gives
        ' 90, and one 10 units above gives -90, which becomes 270.
        Dim lDegree As Double = Math.Round(Math.Atan2(aRightTopY - aLeftTopY, aRightTopX - aLeftTopX) * 180.0 / Math.PI, 0, MidpointRounding.AwayFromZero)

        If lDegree < 0 Then
            lDegree += 360
        End If

        Return lDegree
    End Function

    ''' <summary>
    ''' Snaps the angle to the nearest multiple of 90, with 45 rounding up, and returns the opposite
    ''' rotation as 0, 90, 180 or 270. For example, 80 gives Int(125/90)=1 and a result of 270, 200
    ''' gives 180, and 330 gives Int(375/90)=4 and a result of 0.
    ''' </summary>
    Public Shared Function CalculateDegreeForRotatePage(aDegree As Double) As Integer
        Return (360 - CInt(Int((aDegree + 45) / 90)) * 90) Mod 360
    End Function
End Class
