Option Strict Off
Option Explicit On

Public Class Tors2DPos1

    ''' <summary>
    ''' Off-screen image that all drawing goes to. Load creates it once the PictureBox size is set,
    ''' InitDrawExe clears and redraws it, and the marks from mouse clicks stay on it until the next
    ''' redraw.
    ''' </summary>
    Dim PicImage As Bitmap
    ''' <summary>
    ''' Nodal shear stresses read from Fy: (node, 1) τx, (node, 2) τy, (node, 3) τmax, so the
    ''' column is Kvalue.
    ''' </summary>
    Dim Tres(,) As Single

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        InitDrawExe()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    ''' <summary>
    ''' Colour of the band holding v: blue for the lowest of the NDisp bands through cyan, green
    ''' and yellow to red for the highest.
    ''' </summary>
    Friend Function BandColor(ByVal v As Single) As Color
        Dim k As Integer
        Dim h As Single
        k = 1
        ' Band k runs from 1 to NDisp. With NDisp 10, VdispMin 0 and VdispMax 1, v = 0.55 gives
        ' Int(5.5) + 1 = 6, and v = VdispMax gives 11, which the next line pulls back to 10. Equal
        ' extremes leave every value in band 1.
        If VdispMax > VdispMin Then k = Int((v - VdispMin) / (VdispMax - VdispMin) * NDisp) + 1
        If k > NDisp Then k = NDisp
        If k < 1 Then k = 1
        ' h spreads the bands evenly over 0 to 4, one unit per colour step. Band 6 of 10 gives h =
        ' 4·5/9 ≈ 2.22, so the third branch returns red 57, green 255, blue 0. With a single band
        ' h stays 0 and the colour is blue.
        If NDisp > 1 Then h = 4 * (k - 1) / (NDisp - 1)
        If h <= 1 Then
            Return Color.FromArgb(0, CInt(255 * h), 255)
        ElseIf h <= 2 Then
            Return Color.FromArgb(0, 255, CInt(255 * (2 - h)))
        ElseIf h <= 3 Then
            Return Color.FromArgb(CInt(255 * (h - 2)), 255, 0)
        End If
        Return Color.FromArgb(255, CInt(255 * (4 - h)), 0)
    End Function

    ''' <summary>
    ''' Walks each edge from corner i to the next, wrapping the last corner back to corner 1. The
    ''' kept polygon is built in xb, yb and vb, then copied back. ByVal arrays still share their
    ''' elements, so the copy reaches the caller's px, py and pv, and n returns the new corner
    ''' count.
    ''' </summary>
    Private Sub ClipLevel(ByRef n As Integer, ByVal px() As Single, ByVal py() As Single, _
                          ByVal pv() As Single, ByVal lev As Single, ByVal sg As Single)
        ' 多角形のうち sg*(値-lev)>=0 の部分を残す（値は線形）
        Dim i, j, m As Integer
        Dim a, b, r As Single
        Dim xb(6), yb(6), vb(6) As Single
        m = 0
        For i = 1 To n
            j = i Mod n + 1
            a = sg * (pv(i) - lev)
            b = sg * (pv(j) - lev)
            If a >= 0 Then
                m = m + 1
                xb(m) = px(i)
                yb(m) = py(i)
                vb(m) = pv(i)
            End If
            ' An edge whose ends lie strictly on opposite sides gets the point where the linear
            ' value equals lev: with values 2 and 6 and lev 3, a = -1, b = 3 and r = 0.25. A
            ' corner exactly on lev is kept above and adds no crossing, so no point is doubled.
            If a * b < 0 Then
                m = m + 1
                r = a / (a - b)
                xb(m) = px(i) + r * (px(j) - px(i))
                yb(m) = py(i) + r * (py(j) - py(i))
                vb(m) = lev
            End If
        Next
        ' A triangle cut by two parallel levels keeps at most five corners.
        For i = 1 To m
            px(i) = xb(i)
            py(i) = yb(i)
            pv(i) = vb(i)
        Next
        n = m
    End Sub

    Private Sub DrawAreaSet()
        ' 40 px border; the right side also leaves room for the legend.
        Xlower = 40
        Xupper = PictureBox1.Width - 180
        Ylower = 40
        Yupper = PictureBox1.Height - 40
    End Sub

    Private Sub DrawExecute(ByRef gr As System.Drawing.Graphics)
        Dim i, j, k, m As Integer
        Dim hb, yl, w As Single
        Dim xs(Npoint), ys(Npoint) As Single
        Dim tx(3), ty(3), tv(3) As Single
        Dim fnt As Font = New Font("ＭＳ ゴシック", 9)
        Dim Strng As String

        NDisp = Val(TextBox1.Text)
        If NDisp < 1 Then NDisp = 10
        If RadioButton1.Checked Then
            Kvalue = 3
            Strng = "τmax"
        ElseIf RadioButton2.Checked Then
            Kvalue = 1
            Strng = "τx"
        Else
            Kvalue = 2
            Strng = "τy"
        End If
        If RadioButton4.Checked Then
            Kcolorfill = 1
        Else
            Kcolorfill = 0
        End If

        ' The extremes come from the chosen column alone, so the colour scale fits that component.
        ' Tf keeps the values for the triangles and for the node a mouse click shows.
        VdispMin = Tres(1, Kvalue)
        VdispMax = VdispMin
        For i = 1 To Npoint
            Tf(i) = Tres(i, Kvalue)
            If Tf(i) < VdispMin Then VdispMin = Tf(i)
            If Tf(i) > VdispMax Then VdispMax = Tf(i)
        Next

        ReDim KdrawElem(Nelem)
        For k = 1 To Nelem
            KdrawElem(k) = 1
        Next
        AxisCheck2D(Kaxis, 1, Nelem, 1.2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        DrawScale(Kaxis, gr.DpiX, gr.DpiY, Xupper - Xlower, Yupper - Ylower, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        If Kaxis > 0 Then Strng = Strng & "      ＜右直角回転で表示＞"
        gr.DrawString(Strng, fnt, Brushes.Black, 10, 10)

        For i = 1 To Npoint
            xs(i) = X(i)
            ys(i) = Y(i)
            XYCalc2(Kaxis, xs(i), ys(i))
        Next

        ' Eight triangles round the element centre, each taken as linear. The centre value is
        ' the 8-node interpolation at s = t = 0: -(corner sum)/4 + (midside sum)/2; the screen
        ' position is an affine image, so the same weights give it.
        For k = 1 To Nelem
            ' Odd positions of NNelem are taken as corners and even ones as midside nodes. The
            ' weights sum to 4·(-0.25) + 4·0.5 = 1, so eight equal values give that same value at
            ' the centre.
            tx(1) = 0
            ty(1) = 0
            tv(1) = 0
            For m = 1 To 8
                j = NNelem(k, m)
                w = IIf(m Mod 2 = 1, -0.25, 0.5)
                tx(1) = tx(1) + w * xs(j)
                ty(1) = ty(1) + w * ys(j)
                tv(1) = tv(1) + w * Tf(j)
            Next
            ' Triangle m joins the centre to nodes m and m Mod 8 + 1, so node 8 pairs with node 1
            ' and the triangles go all round the element border.
            For m = 1 To 8
                i = NNelem(k, m)
                j = NNelem(k, m Mod 8 + 1)
                tx(2) = xs(i)
                ty(2) = ys(i)
                tv(2) = Tf(i)
                tx(3) = xs(j)
                ty(3) = ys(j)
                tv(3) = Tf(j)
                DrawTriangle(gr, tx, ty, tv)
            Next
        Next

        For k = 1 To Nelem
            For m = 1 To 8
                i = NNelem(k, m)
                j = NNelem(k, m Mod 8 + 1)
                gr.DrawLine(Pens.Gray, xs(i), ys(i), xs(j), ys(j))
            Next
        Next

        ' 凡例: one box per band, highest at the top, with the level values at the box edges.
        hb = (Yupper - Ylower) / NDisp
        If hb > 24 Then hb = 24
        ' yl is the bottom edge of box i, so i = 0 sits lowest. NDisp boxes get NDisp + 1 labels,
        ' and each box takes the colour of its band's middle value, matching BandColor inside the
        ' plot.
        For i = 0 To NDisp
            yl = Ylower + (NDisp - i) * hb
            If i < NDisp Then
                Dim br As New SolidBrush(BandColor((Level(i) + Level(i + 1)) / 2))
                gr.FillRectangle(br, PictureBox1.Width - 160, yl - hb, 20, hb)
                gr.DrawRectangle(Pens.Black, PictureBox1.Width - 160, yl - hb, 20, hb)
            End If
            gr.DrawString(Str(Level(i)), fnt, Brushes.Black, PictureBox1.Width - 136, yl - 6)
        Next
    End Sub

    ''' <summary>
    ''' For each band k from 1 to NDisp, fill mode clips the triangle to the values between Level(k
    ''' - 1) and Level(k) and paints it through Xdraw, Ydraw and PaintExe. Line mode draws the
    ''' contour at Level(k) instead. Values are taken as linear over the triangle.
    ''' </summary>
    Private Sub DrawTriangle(ByRef gr As System.Drawing.Graphics, ByVal tx() As Single, _
                             ByVal ty() As Single, ByVal tv() As Single)
        ' 三角形内の等高線帯の塗潰し、または等高線
        Dim i, j, k, n As Integer
        Dim lev, r As Single
        Dim px(6), py(6), pv(6) As Single
        For k = 1 To NDisp
            If Kcolorfill > 0 Then
                For i = 1 To 3
                    px(i) = tx(i)
                    py(i) = ty(i)
                    pv(i) = tv(i)
                Next
                n = 3
                ' The end bands also take what the centre values reach beyond the range.
                If k > 1 Then ClipLevel(n, px, py, pv, Level(k - 1), 1)
                If k < NDisp Then ClipLevel(n, px, py, pv, Level(k), -1)
                If n >= 3 Then
                    For i = 1 To n
                        Xdraw(i) = px(i)
                        Ydraw(i) = py(i)
                    Next
                    PaintExe(gr, n, BandColor((Level(k - 1) + Level(k)) / 2), 0)
                End If
            ElseIf k < NDisp Then
                ' The level between bands k and k + 1 crosses two sides or none.
                lev = Level(k)
                n = 0
                For i = 1 To 3
                    j = i Mod 3 + 1
                    ' A value equal to lev counts as not below, and the two ends differ here, so
                    ' the division is never by zero. With values 1, 3, 5 and lev 2, sides 1–2 and
                    ' 3–1 cross at r = 0.5 and r = 0.75.
                    If (tv(i) < lev) <> (tv(j) < lev) Then
                        n = n + 1
                        r = (lev - tv(i)) / (tv(j) - tv(i))
                        px(n) = tx(i) + r * (tx(j) - tx(i))
                        py(n) = ty(i) + r * (ty(j) - ty(i))
                    End If
                Next
                If n = 2 Then gr.DrawLine(New Pen(BandColor(lev)), px(1), py(1), px(2), py(2))
            End If
        Next
    End Sub

    Private Sub InitDrawExe()
        Dim gr As System.Drawing.Graphics

        gr = Graphics.FromImage(PicImage)
        gr.Clear(Color.White)

        DrawExecute(gr)

        gr.Dispose()
        PictureBox1.Image = PicImage
        PictureBox1.Refresh()

    End Sub

    ''' <summary>Level i of 0..NDisp; level NDisp is VdispMax itself.</summary>
    Private Function Level(ByVal i As Integer) As Single
        ' Returning VdispMax directly keeps the top edge exactly at the largest value rather than
        ' at a rounded product. With VdispMin 0, VdispMax 1 and NDisp 4 the levels are 0, 0.25,
        ' 0.5, 0.75 and 1.
        If i >= NDisp Then Return VdispMax
        Return VdispMin + (VdispMax - VdispMin) * i / NDisp
    End Function

    Private Sub Tors2DPos1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i, j As Integer
        Dim Stn1 As String
        Dim aryTxt As String()
        Dim rows As New List(Of String)

        ' Kscreen 0 takes the whole working area and leaves 184 px beside and 104 px below the
        ' PictureBox for the controls. Any other value gives a fixed 800 by 595 form with a 600 by
        ' 450 picture.
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 184, ClientSize.Height - 104)
        Else
            Me.SetDesktopBounds(0, 0, 800, 595)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If

        Label1.Text = Title

        ' ＊＊ 剪断応力 ＊＊, a header, then one "node, τx, τy, τmax" row per node.
        Dim rdReader As New System.IO.StreamReader(Fy)
        ' After the marker line, one header line is skipped. Rows are then taken while they split
        ' into exactly four comma fields. If the marker never appears, the reads run past the end,
        ' give Nothing, and no rows are kept.
        Do
            Stn1 = rdReader.ReadLine()
        Loop Until Stn1 Is Nothing OrElse Stn1 = "＊＊ 剪断応力 ＊＊"
        Stn1 = rdReader.ReadLine()
        Do
            Stn1 = rdReader.ReadLine()
            If Stn1 Is Nothing OrElse Stn1.Split(",").Length <> 4 Then Exit Do
            rows.Add(Stn1)
        Loop
        rdReader.Close()

        ' The count must equal Npoint because row i - 1 becomes node i. The node number in field 0
        ' is not read, so the rows must come in node order.
        If rows.Count <> Npoint Then
            MsgBox("解析結果ファイルの節点数が入力データと違います！", MsgBoxStyle.OkOnly, "データエラー")
            Close()
            Exit Sub
        End If
        ReDim Tres(Npoint, 3)
        For i = 1 To Npoint
            aryTxt = rows(i - 1).Split(",")
            For j = 1 To 3
                Tres(i, j) = Val(aryTxt(j))
            Next
        Next

        DrawAreaSet()

        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        InitDrawExe()

    End Sub

    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        Dim xb, yb As Single
        Dim gr As System.Drawing.Graphics

        ' 最寄りの節点の値を表示
        MouseCalc(e.X, xb, e.Y, yb)
        ' The model coordinates of KmousePoint go through XYCalc2 again to find its screen spot.
        ' The dot and the value label go onto PicImage, so they last until the next redraw.
        MousePointSearch(1, Nelem, KmousePoint, xb, yb)
        xb = X(KmousePoint)
        yb = Y(KmousePoint)
        XYCalc2(Kaxis, xb, yb)
        gr = Graphics.FromImage(PicImage)
        gr.FillEllipse(Brushes.Purple, xb - 3, yb - 3, 6, 6)
        DrawNodeVar(gr, LTrim(Str(KmousePoint)) & ":" & Str(Tf(KmousePoint)), xb, yb)
        gr.Dispose()
        PictureBox1.Refresh()
    End Sub

End Class
