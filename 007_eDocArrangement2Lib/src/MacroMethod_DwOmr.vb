' Reads check marks on a DocuWorks page. It loads a form definition from user data, decodes the
' page's QR codes to find where reference points actually landed, and fits an affine transform
' from definition coordinates to page coordinates. It then measures the share of dark pixels
' inside each transformed mark rectangle. Method runs these steps in order: ReadDefinition,
' DecodeQrCenters and FitAffineWithOutlier feed SampleAndStore, which renders the page once as a
' gray bitmap and passes the raw bytes to SampleRect for each mark. Results go to a freshly
' recreated user-data thread named by the caller, with one Marks child per mark role and a _QR_
' child for detection status, and the macro returns the number of matched QR roles.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo.DocuWorksAndQrUtility
Imports BelvoRo.QrUtility
''' <summary>
''' DwOmrマクロメソッドの処理
''' </summary>
Public Class MacroMethod_DwOmr
    Inherits BaseMacroMethodClass
    Dim mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    '''-------------------------------------------------------------------------
    '''<summary>マクラの処理をする。</summary>
    '''<param name="aArg">マクロの引数</param>
    '''<remarks></remarks>
    '''-------------------------------------------------------------------------
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String

        ' PageCommon fills these values, and paramOffset is then used as the index of the first
        ' argument after the page selection. The definition name and the result name therefore sit
        ' at paramOffset and paramOffset+1.
        Dim paramOffset, pageIndex As Integer
        Dim pageNoString As String = ""
        Dim dwPage As DocuWorksPage = Nothing
        mMacroClass.PageCommon(aArg, pageNoString, pageIndex, dwPage, paramOffset, 2)

        If aArg.Count < paramOffset + 2 Then
            Throw New AppException(String.Format("{0}マクロは 定義ユーザーデータ名 と 結果ユーザーデータ名 を指定してください。", mMacroName))
        End If
        Dim defName As String = aArg(paramOffset)
        Dim resName As String = aArg(paramOffset + 1)
        ' These defaults apply when the optional trailing arguments are absent or blank: a
        ' dark-ratio threshold of 0.2, a 1.0 mm inset, a brightness cut of 128 and 300 DPI.
        Dim threshold As Double = 0.2
        Dim insetMm As Double = 1.0
        Dim brightnessThreshold As Integer = 128
        Dim dpi As Integer = 300
        ' Optional arguments are positional, so setting DPI needs the three arguments before it to
        ' be present, though they may be blank to keep their defaults.
        ParseOptionalArgDouble(aArg, paramOffset + 2, threshold, "判定閾値", 0.0, 1.0)
        ParseOptionalArgDouble(aArg, paramOffset + 3, insetMm, "内側マージン", 0.0, 100.0)
        ParseOptionalArg(aArg, paramOffset + 4, brightnessThreshold, "輝度閾値", 0, 255)
        ParseOptionalArg(aArg, paramOffset + 5, dpi, "DPI", 1, 2400)


        Try
            ' ReadDefinition fills these four collections. markNames and markRects are parallel
            ' lists matched by index.
            Dim formId As String = ""
            Dim qrDesign As New System.Collections.Generic.Dictionary(Of String, Double())
            Dim markNames As New List(Of String)
            Dim markRects As New List(Of Double())
            'ステップ1: 定義ユーザーデータを読み込む（要求作成段階）
            ReadDefinition(defName, formId, qrDesign, markNames, markRects)

            'ステップ2: ページからQRコードをデコードして基準点(I)の中心座標(J)を得る（結果取得段階）
            Dim actualQr As System.Collections.Generic.Dictionary(Of String, Double()) = DecodeQrCenters(dwPage, dpi, formId)

            'ステップ3: 定義QR(H)と実測QR(I)をロールで対応づけ、アフィン変換を推定する
            Dim matchedRoles As New List(Of String)
            ' matchedRoles, src and dst stay parallel: index i holds one role, its definition
            ' coordinate and its decoded centre. FitAffineWithOutlier relies on this to name the
            ' dropped role.
            Dim src As New List(Of Double())
            Dim dst As New List(Of Double())
            ' Only roles found both in the definition and on the page take part. Roles decoded on
            ' the page but absent from the definition are ignored.
            For Each kv As KeyValuePair(Of String, Double()) In qrDesign
                If actualQr.ContainsKey(kv.Key) Then
                    matchedRoles.Add(kv.Key)
                    src.Add(kv.Value)
                    dst.Add(actualQr(kv.Key))
                End If
            Next
            Dim detectedCount As Integer = matchedRoles.Count

            'ステップ4: 結果の書き込み（QRステータスとマス(Marks)）
            Dim resRoot As DataClass = mMacroClass.AppMacro.UserData
            ' Any earlier result under the same name is removed first, so marks or status from a
            ' previous run cannot remain beside the new ones.
            resRoot.RemoveData(resName)
            Dim resDc As DataClass = resRoot.CreateThread(resName)
            Dim marksRes As DataClass = resDc.CreateThread("Marks")
            ' An affine transform has six unknowns and each matched point gives two equations, so
            ' at least three points are needed. With fewer, every mark is written as 判定不能 with an
            ' empty Ratio, Corrected is False and Rms is 0.000.
            If detectedCount < 3 Then
                'QRが足りずアフィン変換が推定できない場合はマスは空（判定不能）で残す
                For Each roleName As String In markNames
                    Dim d As DataClass = marksRes.CreateThread(roleName)
                    d.AddData("判定不能", "Marked")
                    d.AddData("", "Ratio")
                Next
                WriteQrStatus(resDc, detectedCount, False, 0.0, "")
                Return CStr(detectedCount)
            End If

            '外れ値ロールを1つ落として変換を求める
            Dim outlierRole As String = ""
            Dim rms As Double = 0.0
            ' coeffs maps definition coordinates to page coordinates. outlierRole and rms come
            ' back through ByRef.
            Dim coeffs As Double() = FitAffineWithOutlier(matchedRoles, src, dst, outlierRole, rms)

            'ステップ5: アフィン変換を適用して各マス矩形をサンプリングし、結果を書き込む
            SampleAndStore(dwPage, dpi, coeffs, threshold, insetMm, brightnessThreshold, markNames, markRects, marksRes)
            ' Status is written only after sampling finishes. If SampleAndStore throws, the result
            ' thread keeps the marks written so far and no _QR_ node.
            WriteQrStatus(resDc, detectedCount, True, rms, outlierRole)

            Return CStr(detectedCount)
        Catch ex As DocuWorksException
            ' DocuWorks errors go to DocuWorksExceptionProc, and the macro then returns an empty
            ' string instead of a count. AppException is rethrown unchanged, and any other
            ' exception is wrapped with the macro name.
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As AppException
            Throw ex
        Catch ex As System.Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function

    ''' <summary>
    '''定義ユーザーデータからフォーム識別子(C)・QR基準座標(H)・マスの定義(D)矩形を読み取る
    ''' </summary>
    ''' <param name="aDefName">定義ユーザーデータ名</param>
    ''' <param name="aFormId">フォーム識別子</param>
    ''' <param name="aQrDesign">QRの定義基準座標(H)</param>
    ''' <param name="aMarkNames">マスの定義(D)のロール名一覧</param>
    ''' <param name="aMarkRects">マスの定義(D)の矩形一覧</param>
    Private Sub ReadDefinition(ByVal aDefName As String, ByRef aFormId As String, ByVal aQrDesign As System.Collections.Generic.Dictionary(Of String, Double()), ByVal aMarkNames As List(Of String), ByVal aMarkRects As List(Of Double()))
        ' The definition must be a thread directly under the user-data root. FormId comes from
        ' that thread, the QR children give each role's X and Y, and the Marks children give X, Y,
        ' Width and Height.
        Dim root As DataClass = mMacroClass.AppMacro.UserData
        If Not (root.Exists(aDefName) AndAlso root.DataType(aDefName) = DataClass.eDataType.Thread) Then
            Throw New AppException(String.Format("{0}マクロの定義ユーザーデータ『{1}』が見つかりません。", mMacroName, aDefName))
        End If
        Dim defDc As DataClass = root.Thread(aDefName)
        aFormId = defDc.DataValue("FormId")

        'フォーム識別子の下のQR(H)（各QR組のロール名と基準座標）
        If defDc.Exists("QR") AndAlso defDc.DataType("QR") = DataClass.eDataType.Thread Then
            Dim qrDc As DataClass = defDc.Thread("QR")
            For Each roleName As String In qrDc.Key
                ' Non-thread entries under QR or Marks are skipped, so plain values never become
                ' roles.
                If qrDc.DataType(roleName) <> DataClass.eDataType.Thread Then Continue For
                Dim qr As DataClass = qrDc.Thread(roleName)
                ' Dbl turns a missing or non-numeric coordinate into 0 instead of failing.
                aQrDesign(roleName) = New Double() {Dbl(qr.DataValue("X")), Dbl(qr.DataValue("Y"))}
            Next
        End If

        'マスの定義(D)（各マスのロール名と矩形）
        If defDc.Exists("Marks") AndAlso defDc.DataType("Marks") = DataClass.eDataType.Thread Then
            Dim marksDesign As DataClass = defDc.Thread("Marks")
            For Each roleName As String In marksDesign.Key
                If marksDesign.DataType(roleName) <> DataClass.eDataType.Thread Then Continue For
                Dim mk As DataClass = marksDesign.Thread(roleName)
                aMarkNames.Add(roleName)
                ' Each rectangle is stored as {X, Y, Width, Height}, the order in which
                ' SampleAndStore unpacks it.
                aMarkRects.Add(New Double() {Dbl(mk.DataValue("X")), Dbl(mk.DataValue("Y")), Dbl(mk.DataValue("Width")), Dbl(mk.DataValue("Height"))})
            Next
        End If
        ' Marks are required because without them there is nothing to sample.
        If aMarkNames.Count = 0 Then
            Throw New AppException(String.Format("{0}マクロの定義にマス(Marks)が含まれていません。", mMacroName))
        End If
    End Sub

    ''' <summary>
    '''ページからフォーム識別子が一致するQRコードをデコードし、ロール名をキーにした中心座標を返す
    ''' </summary>
    ''' <param name="aDwPage">対象のDocuWorksページ</param>
    ''' <param name="aDpi">デコードに使用する画像化時のDPI</param>
    ''' <param name="aFormId">フォーム識別子</param>
    ''' <returns>ロール名をキーとしたQR基準点(I)の中心座標のディクショナリ</returns>
    ''' <remarks>
    ''' QRデータは「&lt;フォーム識別子&gt;:&lt;ロール名&gt;」を想定しデコード結果のQRの四隅の座標の平均を中心座標とする
    ''' </remarks>
    Private Function DecodeQrCenters(ByVal aDwPage As DocuWorksPage, ByVal aDpi As Integer, ByVal aFormId As String) As System.Collections.Generic.Dictionary(Of String, Double())
        Dim qrActual As New System.Collections.Generic.Dictionary(Of String, Double())
        Dim idPrefix As String = aFormId & ":"
        ' Decoding uses the page's own colour setting and the caller's DPI; the remaining numeric
        ' arguments are passed as fixed values.
        Dim decodeDatas As DecodeData() = Decode(aDwPage, New Integer() {aDpi}, aDwPage.ColorInfo.Color.Value, 0, 100, 0, 100, 64, TextEncoding.Utf8)
        For Each d As DecodeData In decodeDatas
            ' Only payloads of the form FormId:role count, so QR codes belonging to other forms
            ' are ignored. For example, with FormId F1 the payload "F1:TL" gives the role "TL".
            If d.Data Is Nothing OrElse Not d.Data.StartsWith(idPrefix) Then Continue For
            Dim roleName As String = d.Data.Substring(idPrefix.Length)
            ' If the same role is decoded twice, the first hit is kept.
            If qrActual.ContainsKey(roleName) Then Continue For
            ' The centre is the mean of the four corner points, which still falls in the middle of
            ' a rotated or skewed code.
            Dim cx As Double = (d.LeftTopX + d.RightTopX + d.RightBottomX + d.LeftBottomX) / 4
            Dim cy As Double = (d.LeftTopY + d.RightTopY + d.RightBottomY + d.LeftBottomY) / 4
            qrActual(roleName) = New Double() {cx, cy}
        Next
        Return qrActual
    End Function

    ''' <summary>
    '''定義QR(H)から実測座標(J)へのアフィン変換を求める（外れ値を1つまで除外する）
    ''' </summary>
    ''' <param name="aRoles">対応づけられたQRのロール名一覧</param>
    ''' <param name="aSrc">変換元の座標一覧（定義座標）</param>
    ''' <param name="aDst">変換先の座標一覧（実測座標）</param>
    ''' <param name="aOutlierRole">除外されたQRのロール名（除外が無ければ空）</param>
    ''' <param name="aRms">採用された変換の最大残差(mm)（小数点以下3桁に丸める）</param>
    ''' <returns>アフィン変換の係数 {a,b,c,d,e,f}（x′=ax+by+c, y′=dx+ey+f）</returns>
    Private Function FitAffineWithOutlier(ByVal aRoles As List(Of String), ByVal aSrc As List(Of Double()), ByVal aDst As List(Of Double()), ByRef aOutlierRole As String, ByRef aRms As Double) As Double()
        ' aOutlierRole is cleared first, so it stays empty unless a point is actually dropped.
        aOutlierRole = ""
        'まず全点でアフィン変換を推定する
        Dim coeffs As Double() = FitAffine(aSrc, aDst)
        ' FitAffine returns Nothing when the normal matrix is singular, for example when all
        ' points lie on one line.
        If coeffs Is Nothing Then
            Throw New AppException(String.Format("{0}マクロでアフィン変換の推定に失敗しました（基準点が一直線上にある等）。", mMacroName))
        End If
        Dim resids As List(Of Double) = Residuals(aSrc, aDst, coeffs)
        Dim worstIdx As Integer = MaxIndex(resids)
        Dim worstRes As Double = resids(worstIdx)
        '点が4つ以上ある場合は外れ値チェックを行う（他の残差の中央値に対し著しく大きい点を除外）
        If aSrc.Count >= 4 Then
            Dim others As New List(Of Double)
            For i As Integer = 0 To resids.Count - 1
                If i <> worstIdx Then others.Add(resids(i))
            Next
            Dim med As Double = Median(others)
            ' The worst point is dropped when its residual exceeds both 1.0 and four times the
            ' median of the others. For example, residuals 0.10, 0.15, 0.20 and 3.0 give a median
            ' of 0.15 and a limit of max(1.0, 0.6) = 1.0. The 3.0 point is removed and the fit is
            ' redone on the other three.
            If worstRes > Math.Max(1.0, med * 4) Then
                aOutlierRole = aRoles(worstIdx)
                Dim s2 As New List(Of Double())
                Dim d2 As New List(Of Double())
                For i As Integer = 0 To aSrc.Count - 1
                    If i = worstIdx Then Continue For
                    s2.Add(aSrc(i))
                    d2.Add(aDst(i))
                Next
                Dim cAlt As Double() = FitAffine(s2, d2)
                ' If the reduced set is degenerate, the all-point coefficients and worst residual
                ' are kept.
                If cAlt IsNot Nothing Then
                    coeffs = cAlt
                    Dim r2 As List(Of Double) = Residuals(s2, d2, cAlt)
                    worstRes = r2(MaxIndex(r2))
                End If
            End If
        End If
        ' aRms receives the largest residual of the fit that was kept, rounded to three decimals.
        aRms = Math.Round(worstRes, 3)
        Return coeffs
    End Function

    ''' <summary>
    '''対応する点列から線形アフィン変換を最小二乗法で求める
    ''' </summary>
    ''' <param name="aSrc">変換元の座標一覧</param>
    ''' <param name="aDst">変換先の座標一覧</param>
    ''' <returns>アフィン変換の係数 {a,b,c,d,e,f} ただし x′=ax+by+c, y′=dx+ey+f</returns>
    Private Function FitAffine(ByVal aSrc As List(Of Double()), ByVal aDst As List(Of Double())) As Double()
        ' The sums feed a least-squares fit of x′=ax+by+c and y′=dx+ey+f solved separately. Both
        ' solves share one matrix built only from the source points and differ only in the
        ' right-hand side. For example, (0,0)→(10,20), (1,0)→(11,20) and (0,1)→(10,21) give
        ' {1,0,10,0,1,20}, a pure shift.
        Dim sxx As Double = 0, sxy As Double = 0, sx As Double = 0
        Dim syy As Double = 0, sy As Double = 0
        Dim n As Integer = aSrc.Count
        Dim sxd As Double = 0, syd As Double = 0, sd As Double = 0
        Dim sex As Double = 0, sey As Double = 0, se As Double = 0
        For i As Integer = 0 To n - 1
            Dim x As Double = aSrc(i)(0)
            Dim y As Double = aSrc(i)(1)
            Dim dx As Double = aDst(i)(0)
            Dim dy As Double = aDst(i)(1)
            sxx += x * x : sxy += x * y : sx += x
            syy += y * y : sy += y
            sxd += x * dx : syd += y * dx : sd += dx
            sex += x * dy : sey += y * dy : se += dy
        Next
        'Dx=ax+by+c の正規方程式は [[sxx,sxy,sx],[sxy,syy,sy],[sx,sy,n]]
        'Dy=dx+ey+f の正規方程式も同じ行列（左辺）を持つ
        Dim A As Double() = Solve3x3(sxx, sxy, sx, _
                                      sxy, syy, sy, _
                                      sx, sy, n, _
                                      sxd, syd, sd)
        ' If either solve fails, the source points are degenerate and no partial coefficients are
        ' returned.
        If A Is Nothing Then Return Nothing
        Dim B As Double() = Solve3x3(sxx, sxy, sx, _
                                      sxy, syy, sy, _
                                      sx, sy, n, _
                                      sex, sey, se)
        If B Is Nothing Then Return Nothing
        Return New Double() {A(0), A(1), A(2), B(0), B(1), B(2)}
    End Function

    ''' <summary>
    '''3x3の連立一次方程式をクラメルの公式で解く
    ''' </summary>
    Private Function Solve3x3(ByVal m11 As Double, ByVal m12 As Double, ByVal m13 As Double, ByVal m21 As Double, ByVal m22 As Double, ByVal m23 As Double, ByVal m31 As Double, ByVal m32 As Double, ByVal m33 As Double, ByVal b1 As Double, ByVal b2 As Double, ByVal b3 As Double) As Double()
        ' This is Cramer's rule: each unknown is the determinant with its column replaced by
        ' b1..b3, divided by det.
        Dim det As Double = m11 * (m22 * m33 - m23 * m32) - m12 * (m21 * m33 - m23 * m31) + m13 * (m21 * m32 - m22 * m31)
        ' A determinant whose absolute value is below 1e-10 is treated as singular; the Nothing
        ' result is passed up by FitAffine.
        If Math.Abs(det) < 0.0000000001 Then Return Nothing
        Dim detX As Double = b1 * (m22 * m33 - m23 * m32) - m12 * (b2 * m33 - m23 * b3) + m13 * (b2 * m32 - m22 * b3)
        Dim detY As Double = m11 * (b2 * m33 - m23 * b3) - b1 * (m21 * m33 - m23 * m31) + m13 * (m21 * b3 - b2 * m31)
        Dim detZ As Double = m11 * (m22 * b3 - b2 * m32) - m12 * (m21 * b3 - b2 * m31) + b1 * (m21 * m32 - m22 * m31)
        Return New Double() {detX / det, detY / det, detZ / det}
    End Function

    ''' <summary>
    '''アフィン変換による残差（定義座標と実測座標の距離(mm)）を算出する
    ''' </summary>
    Private Function Residuals(ByVal aSrc As List(Of Double()), ByVal aDst As List(Of Double()), ByVal aCoeffs As Double()) As List(Of Double)
        ' Each residual is the distance between a transformed definition point and its decoded
        ' point. Index i matches the input lists.
        Dim resids As New List(Of Double)
        For i As Integer = 0 To aSrc.Count - 1
            Dim x As Double = aSrc(i)(0)
            Dim y As Double = aSrc(i)(1)
            Dim px As Double = aCoeffs(0) * x + aCoeffs(1) * y + aCoeffs(2)
            Dim py As Double = aCoeffs(3) * x + aCoeffs(4) * y + aCoeffs(5)
            resids.Add(Math.Sqrt((px - aDst(i)(0)) ^ 2 + (py - aDst(i)(1)) ^ 2))
        Next
        Return resids
    End Function

    ''' <summary>
    '''値が最大の要素の添字を返す
    ''' </summary>
    Private Function MaxIndex(ByVal aList As List(Of Double)) As Integer
        ' Ties keep the earliest index because only a strictly larger value moves idx. An empty
        ' list returns 0.
        Dim idx As Integer = 0
        For i As Integer = 1 To aList.Count - 1
            If aList(i) > aList(idx) Then idx = i
        Next
        Return idx
    End Function

    ''' <summary>
    '''値の中央値を返す
    ''' </summary>
    Private Function Median(ByVal aList As List(Of Double)) As Double
        ' A copy is sorted so the caller's list keeps its order. An even count averages the two
        ' middle values; for example, {0.1, 0.2, 0.4, 0.5} gives 0.3.
        If aList.Count = 0 Then Return 0.0
        Dim sorted As New List(Of Double)(aList)
        sorted.Sort()
        Dim mid As Integer = sorted.Count \ 2
        If sorted.Count Mod 2 = 1 Then Return sorted(mid)
        Return (sorted(mid - 1) + sorted(mid)) / 2
    End Function

    ''' <summary>
    '''各マス(Marks)の矩形をアフィン変換で補正位置に変換して黒画素率を算出し、マス(Marks)を書き込む
    ''' </summary>
    ''' <param name="aDwPage">対象のDocuWorksページ</param>
    ''' <param name="aDpi">画像化時のDPI</param>
    ''' <param name="aCoeffs">定義座標から実測座標へのアフィン変換係数</param>
    ''' <param name="aThreshold">判定閾値（この画素率以上であればマスが存在する）</param>
    ''' <param name="aInsetMm">マス矩形の内側に留める幅(mm)</param>
    ''' <param name="aBrightnessThreshold">この輝度以下の画素を黒画素とみなす</param>
    ''' <param name="aMarkNames">マスのロール名一覧（定義順）</param>
    ''' <param name="aMarkRects">マスの矩形一覧</param>
    ''' <param name="aMarksRes">マスの結果書き込み先DataClass</param>
    Private Sub SampleAndStore(ByVal aDwPage As DocuWorksPage, ByVal aDpi As Integer, ByVal aCoeffs As Double(), ByVal aThreshold As Double, ByVal aInsetMm As Double, ByVal aBrightnessThreshold As Integer, ByVal aMarkNames As List(Of String), ByVal aMarkRects As List(Of Double()), ByVal aMarksRes As DataClass)
        ' The page is rendered once in gray at the given DPI. The locked rows are copied into one
        ' byte array that every mark samples.
        Dim xdwOption As New BelvoRo.DocuWorksAPI.XDW_IMAGE_OPTION
        xdwOption.Dpi.Value = aDpi
        xdwOption.Color.Value = BelvoRo.DocuWorksAPI.XDW_IMAGE_COLOR.XDW_COLOR_GRAY
        Using img As System.Drawing.Bitmap = aDwPage.ConvertToBitmap(xdwOption)
            Dim pxW As Integer = img.Width
            Dim pxH As Integer = img.Height
            Dim imgRes As New System.Drawing.Rectangle(0, 0, pxW, pxH)
            ' LockBits is paired with UnlockBits in Finally, so the bitmap is unlocked even if
            ' sampling throws.
            Dim imgData As System.Drawing.Imaging.BitmapData = img.LockBits(imgRes, System.Drawing.Imaging.ImageLockMode.ReadOnly, img.PixelFormat)
            Try
                ' Rows are addressed by the absolute stride, so the offset py*absStride +
                ' px*bytesPerPixel locates a pixel in the copied array.
                Dim absStride As Integer = Math.Abs(imgData.Stride)
                Dim bytesPerPixel As Integer = GetBytesPerPixel(img.PixelFormat)
                Dim totalSize As Integer = absStride * pxH
                Dim pixelData(totalSize - 1) As Byte
                System.Runtime.InteropServices.Marshal.Copy(imgData.Scan0, pixelData, 0, totalSize)
                For i As Integer = 0 To aMarkNames.Count - 1
                    Dim rect As Double() = aMarkRects(i)
                    Dim ratio As Double = SampleRect(pixelData, pxW, pxH, absStride, bytesPerPixel, aDpi, aCoeffs, rect(0), rect(1), rect(2), rect(3), aInsetMm, aBrightnessThreshold)
                    Dim dc As DataClass = aMarksRes.CreateThread(aMarkNames(i))
                    ' A negative ratio is SampleRect's signal that no sample point fell inside the
                    ' image.
                    If ratio < 0 Then
                        'サンプリング点がない（矩形がページから外れている）場合は判定不能とする
                        dc.AddData("判定不能", "Marked")
                        dc.AddData("", "Ratio")
                    Else
                        ' Marked is True when the dark share is at least the threshold. Ratio uses
                        ' four decimals, so 0.25 is written as 0.2500 and, with threshold 0.2, is
                        ' marked True.
                        dc.AddData(If(ratio >= aThreshold, "True", "False"), "Marked")
                        dc.AddData(ratio.ToString("F4"), "Ratio")
                    End If
                    dc = Nothing
                Next
            Finally
                img.UnlockBits(imgData)
            End Try
        End Using
    End Sub

    ''' <summary>
    '''1つのマス矩形に対しサンプリング点をアフィン変換し黒画素率を算出する
    ''' </summary>
    ''' <returns>黒画素率（0～1）、サンプリング点が無い場合は-1</returns>
    Private Function SampleRect(ByVal aPixelData As Byte(), ByVal aWidth As Integer, ByVal aHeight As Integer, ByVal aAbsStride As Integer, ByVal aBytesPerPixel As Integer, ByVal aDpi As Integer, ByVal aCoeffs As Double(), ByVal aMx As Double, ByVal aMy As Double, ByVal aMw As Double, ByVal aMh As Double, ByVal aInsetMm As Double, ByVal aBrightnessThreshold As Integer) As Double
        '定義座標上のマス領域（枠線をまたがないよう少し内側に留める）
        Dim x0 As Double = aMx + aInsetMm
        ' The rectangle is shrunk by the inset on every side. If that leaves no width or height, a
        ' 0.4-wide band through the centre is used instead; for example, a 1.5-wide mark with a
        ' 1.0 inset gets this band.
        Dim y0 As Double = aMy + aInsetMm
        Dim x1 As Double = aMx + aMw - aInsetMm
        Dim y1 As Double = aMy + aMh - aInsetMm
        If x1 <= x0 Then x0 = aMx + aMw / 2 - 0.2 : x1 = aMx + aMw / 2 + 0.2
        If y1 <= y0 Then y0 = aMy + aMh / 2 - 0.2 : y1 = aMy + aMh / 2 + 0.2
        ' pxPerMm holds 25.4/aDpi, the length of one pixel in millimetres, so a span divided by it
        ' gives the pixels across. At 300 DPI a 3.0 mm span gives floor(3.0/0.0847) = 35 samples,
        ' clamped to 8..300.
        Dim pxPerMm As Double = 25.4 / aDpi
        Dim nx As Integer = Math.Min(300, Math.Max(8, CInt(Math.Floor((x1 - x0) / pxPerMm))))
        Dim ny As Integer = Math.Min(300, Math.Max(8, CInt(Math.Floor((y1 - y0) / pxPerMm))))
        Dim pxPerMmDpi As Double = aDpi / 25.4
        Dim totalCount As Integer = 0
        Dim darkCount As Integer = 0
        ' Because nx and ny are at least 8, the divisions by nx-1 and ny-1 never divide by zero.
        ' The samples include both edges of the inset rectangle.
        For j As Integer = 0 To ny - 1
            Dim yy As Double = y0 + (y1 - y0) * j / (ny - 1)
            For i As Integer = 0 To nx - 1
                Dim xx As Double = x0 + (x1 - x0) * i / (nx - 1)
                '定義座標(mm)を実測座標(mm)にアフィン変換し、補正後画像のピクセルに変換する
                Dim tx As Double = aCoeffs(0) * xx + aCoeffs(1) * yy + aCoeffs(2)
                Dim ty As Double = aCoeffs(3) * xx + aCoeffs(4) * yy + aCoeffs(5)
                ' Transformed millimetres are scaled by aDpi/25.4, and CInt rounds to the nearest
                ' pixel. Points outside the bitmap are skipped and are not counted in totalCount.
                Dim px As Integer = CInt(tx * pxPerMmDpi)
                Dim py As Integer = CInt(ty * pxPerMmDpi)
                If px < 0 OrElse py < 0 OrElse px >= aWidth OrElse py >= aHeight Then Continue For
                Dim offset As Integer = py * aAbsStride + px * aBytesPerPixel
                ' Bytes are read as blue, green and red at offset, offset+1 and offset+2, the GDI+
                ' order for 24 and 32 bpp formats. They are then weighted 0.114, 0.587 and 0.299
                ' into luminance.
                Dim b As Integer = aPixelData(offset)
                Dim g As Integer = aPixelData(offset + 1)
                Dim r As Integer = aPixelData(offset + 2)
                Dim lum As Integer = CInt(0.299 * r + 0.587 * g + 0.114 * b)
                ' A sample counts as dark when its luminance is at or below the brightness
                ' threshold, so the default 128 includes mid-gray.
                If lum <= aBrightnessThreshold Then darkCount += 1
                totalCount += 1
            Next
        Next
        ' The result is -1 when every sample point fell outside the image.
        If totalCount = 0 Then Return -1.0
        Return CDbl(darkCount) / CDbl(totalCount)
    End Function

    ''' <summary>
    '''QR検出結果(検出件数と補正の有無)をユーザーデータのQRノードに書き込む
    ''' </summary>
    Private Sub WriteQrStatus(ByVal aResRoot As DataClass, ByVal aDetected As Integer, ByVal aCorrected As Boolean, ByVal aRms As Double, ByVal aOutlier As String)
        ' Status sits in a child named _QR_ beside Marks. Rms is written with three decimals, and
        ' Outlier is empty when no point was dropped.
        Dim qr As DataClass = aResRoot.CreateThread("_QR_")
        qr.AddData(CStr(aDetected), "Detected")
        qr.AddData(If(aCorrected, "True", "False"), "Corrected")
        qr.AddData(aRms.ToString("F3"), "Rms")
        qr.AddData(aOutlier, "Outlier")
    End Sub

    ''' <summary>
    '''ピクセルフォーマットから1ピクセルあたりのバイト数を取得する
    ''' </summary>
    Private Function GetBytesPerPixel(ByVal aFormat As System.Drawing.Imaging.PixelFormat) As Integer
        ' Only 32 bpp RGB and ARGB give 4. Every other format, 24 bpp included, is read as 3 bytes
        ' per pixel.
        Select Case aFormat
            Case System.Drawing.Imaging.PixelFormat.Format24bppRgb
                Return 3
            Case System.Drawing.Imaging.PixelFormat.Format32bppRgb, _
                 System.Drawing.Imaging.PixelFormat.Format32bppArgb
                Return 4
            Case Else
                Return 3
        End Select
    End Function

    ''' <summary>
    '''文字列をDoubleへ変換する（失敗時は0）
    ''' </summary>
    Private Function Dbl(ByVal aValue As String) As Double
        ' Unparsable or missing text yields 0.
        Dim v As Double = 0
        Double.TryParse(aValue, v)
        Return v
    End Function

    ''' <summary>
    '''引数を数字型に変換する（範囲チェックあり）
    ''' </summary>
    ''' <param name="aArg">マクロの引数</param>
    ''' <param name="aIndex">変換する引数の位置</param>
    ''' <param name="aValue">変換結果を格納する引数（呼び出し元のデフォルト値）</param>
    ''' <param name="aName">変換時通知する引数名称</param>
    ''' <param name="aMin">最小値</param>
    ''' <param name="aMax">最大値</param>
    ''' <remarks>
    ''' 指定がない場合、パラメータはそのままです。<br />
    ''' </remarks>
    Private Sub ParseOptionalArg(ByVal aArg As List(Of String), ByVal aIndex As Integer, ByRef aValue As Integer, ByVal aName As String, _
            ByVal aMin As Integer, ByVal aMax As Integer)
        ' A missing or blank argument keeps the caller's default. Otherwise the value must parse
        ' as an integer within aMin..aMax inclusive, or an AppException names the argument.
        If aIndex >= aArg.Count OrElse String.IsNullOrEmpty(aArg(aIndex).Trim) Then
            Return
        End If
        ' TryParse writes straight into aValue, so the range message reports the parsed value; for
        ' example, a DPI of 3000 fails against 1～2400.
        If Not Integer.TryParse(aArg(aIndex).Trim, aValue) Then
            Throw New AppException(String.Format("{0}マクロの{1}は数字を指定してください。", mMacroName, aName))
        End If
        If aValue < aMin OrElse aMax < aValue Then
            Throw New AppException(String.Format("{0}マクロの{1}は{2}～{3}の範囲で指定してください。 {1}={4}", mMacroName, aName, aMin, aMax, aValue))
        End If
    End Sub

    ''' <summary>
    '''引数をDouble型に変換する（範囲チェックあり）
    ''' </summary>
    Private Sub ParseOptionalArgDouble(ByVal aArg As List(Of String), ByVal aIndex As Integer, ByRef aValue As Double, ByVal aName As String, _
            ByVal aMin As Double, ByVal aMax As Double)
        ' Doubles follow the same rules as ParseOptionalArg; for example, a threshold of 1.5 is
        ' rejected against 0～1.
        If aIndex >= aArg.Count OrElse String.IsNullOrEmpty(aArg(aIndex).Trim) Then
            Return
        End If
        If Not Double.TryParse(aArg(aIndex).Trim, aValue) Then
            Throw New AppException(String.Format("{0}マクロの{1}は数値を指定してください。", mMacroName, aName))
        End If
        If aValue < aMin OrElse aMax < aValue Then
            Throw New AppException(String.Format("{0}マクロの{1}は{2}～{3}の範囲で指定してください。 {1}={4}", mMacroName, aName, aMin, aMax, aValue))
        End If
    End Sub

End Class
