' Shared model state and helpers for a two-dimensional torsion analysis on eight-node elements.
' Loaders (DfileInputU, SfileInput) fill Npoint, Nelem, NNelem, X and Y, which DataCheck validates
' and the save routines write back out. AxisCheck2D and DrawScale set the axis range, Kaxis, Cfix
' and XYscale; XYCalc2 then uses them to map model points to pixels, and MouseCalc or MouseCalc2
' map pixels back. KdrawElem must be sized to Nelem before AxisCheck2D, ElemSearch2,
' MousePointSearch or PnumImproveNew run. ShellSort2, BandWidth2 and PnumImproveNew renumber nodes
' for a smaller bandwidth, and the remaining routines persist settings and a recent-file list
' beside DirOpen.
Option Strict Off
Option Explicit On 
Imports System.Math
Imports System.IO
Module Tors2DCom
    Public Const Pai As Single = 3.141593F
    Public Title As String
    Public Timst As Date
    Public CalcRes As String
    Public DirOpen As String
    Public Fm As String
    Public Fy As String
    Public Fadd As String
    ''' <summary>
    ''' Slot 0 holds the name being added and slots 1 to 6 hold the recent-file list, newest first,
    ''' as UFileAddB and UseFileBOut use it.
    ''' </summary>
    Public UFileB(6) As String
    Public KdataBackup, Kscreen, KcomSide, KnumDisp, KnumSize As Integer
    Public KdataChange, KfileOK, KE1, KE2, KindPost As Integer
    Public InOut As Integer
    Public Kcolorfill, KcontourPoint, KmousePoint As Integer
    Public KnumSb, KnewUFileB, Kvalue, Kaxis As Integer
    ''' <summary>
    ''' Npoint and Nelem size X and Y (1..Npoint) and NNelem (1..Nelem, 1..8); Ndim multiplies the
    ''' node bandwidth in BandWidth2.
    ''' </summary>
    Public Npoint, Nelem, Ngaus, Ndim, Nall, Nvar, NDisp As Integer
    Public Ndel As Integer
    Public Tf() As Single
    ''' <summary>
    ''' X and Y are node coordinates indexed from 1; every loop here skips index 0.
    ''' </summary>
    Public Kdel() As Integer, X(), Y() As Single
    ''' <summary>
    ''' NNelem(e, j) is the j-th node number of element e; DataCheck treats odd j as corner nodes
    ''' and even j as mid-side nodes.
    ''' </summary>
    Public NNelem(,) As Integer
    Public Gshear, TMoment As Single
    ''' <summary>
    ''' KdrawElem(e) &gt; 0 marks element e as shown; AxisCheck2D, ElemSearch2 and MousePointSearch
    ''' skip every other element.
    ''' </summary>
    Public KdrawElem() As Integer, Cr As String
    ''' <summary>
    ''' Set by AxisCheck2D and DrawScale, read by XYCalc2, MouseCalc and MouseCalc2; they must come
    ''' from the same drawing pass for the two mappings to invert each other.
    ''' </summary>
    Public XaxisMax, XaxisMin, YaxisMax, YaxisMin, XYscale As Single
    Public Rlenmax, Xlower, Xupper, Ylower, Yupper, Cfix As Single
    Public VdispMax, VdispMin As Single
    ''' <summary>
    ''' Corners of a drag rectangle at indices 1 and 2, in pixels until MouseCalc2 overwrites them
    ''' with model coordinates.
    ''' </summary>
    Public Xmouse(), Ymouse() As Single
    ''' <summary>
    ''' Kcomp(i) receives the new number of node i from PnumImproveNew and must hold at least Npoint
    ''' + 1 entries.
    ''' </summary>
    Public NPrefer() As Integer, Kcomp() As Integer

    Public Ds(8), Dt(8), Dx(8), Dy(8) As Single
    Public PosGaus(3), WeightG(3) As Single

    Public XE(8), YE(8), Xdraw(5), Ydraw(5) As Single

    Sub AxisCheck2D(ByRef icheck As Integer, ByRef k1 As Integer, ByRef k2 As Integer, ByRef _
                   ratio As Single, ByRef xmin As Single, ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single)
        ' 座標軸チェック（２次元）
        ' icheck=0;OK,icheck=1;Ｘ，Ｙ座標入れ替え
        Dim i, j, k, nh As Integer
        Dim xl, yl As Single
        ' nh records whether a node has seeded the extremes; if no element in k1..k2 is shown,
        ' xmin to ymax keep whatever the caller passed in.
        nh = 0
        For k = k1 To k2
            If KdrawElem(k) > 0 Then ' 非表示でないとき
                For i = 1 To 8
                    j = NNelem(k, i)
                    If nh = 0 Then
                        nh = 1
                        xmin = X(j)
                        xmax = xmin
                        ymin = Y(j)
                        ymax = ymin
                    Else
                        ' ElseIf is enough because the first node sets min and max to the same
                        ' value, so one node can only widen one side.
                        If X(j) < xmin Then
                            xmin = X(j)
                        ElseIf X(j) > xmax Then
                            xmax = X(j)
                        End If
                        If Y(j) < ymin Then
                            ymin = Y(j)
                        ElseIf Y(j) > ymax Then
                            ymax = Y(j)
                        End If
                    End If
                Next
            End If
        Next
        xl = xmax - xmin
        yl = ymax - ymin
        ' A zero width would divide by zero below, so the layout is left unswapped.
        If xl = 0 Then
            icheck = 0
            Exit Sub
        End If
        ' With ratio 1.2, a model 10 wide and 13 high gives 1.3, so icheck becomes 1 and callers
        ' draw it with X and Y exchanged.
        If yl / xl > ratio Then
            icheck = 1
        Else
            icheck = 0
        End If
    End Sub

    Sub AxisValueTreat(ByRef xbuf() As Single, ByRef ybuf() As Single)
        ' X,Y 座標値の下位桁を丸める
        Dim i, kind, nb As Integer
        Dim olen, zb As Single
        ' Every element is marked shown so the axis range covers the whole model.
        ReDim KdrawElem(Nelem)
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next
        zb = 1.2
        Kaxis = 0
        ' This also sets Kaxis and the axis range XaxisMin..XaxisMax, YaxisMin..YaxisMax, which
        ' NSecLength reads.
        AxisCheck2D(Kaxis, 1, Nelem, zb, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        ' The rounding step is 0.00002 of the larger extent; a model 100 long gives 0.002, which
        ' RoundPrep turns into rounding to three decimals.
        olen = XaxisMax - XaxisMin
        zb = YaxisMax - YaxisMin
        If zb > olen Then olen = zb
        zb = olen * 0.00002
        RoundPrep(kind, nb, zb)
        ' Only the copies are rounded; X and Y keep full precision.
        For i = 1 To Npoint
            xbuf(i) = X(i)
            ybuf(i) = Y(i)
        Next
        For i = 1 To Npoint
            ' Zero needs no rounding, so it is skipped.
            If xbuf(i) <> 0 Then
                RoundTreat(kind, nb, xbuf(i))
            End If
            If ybuf(i) <> 0 Then
                RoundTreat(kind, nb, ybuf(i))
            End If
        Next
    End Sub

    Sub BandWidth2(ByRef mb As Integer, ByVal kcbuf() As Integer)
        ' 節点バンド幅計算
        Dim i, j, k, kd, mw, nh, nd As Integer
        mw = 0
        ' Every pair of the eight nodes in each element is compared once, since kd starts after j.
        For i = 1 To Nelem
            For j = 1 To 7
                k = NNelem(i, j)
                For kd = j + 1 To 8
                    nh = NNelem(i, kd)
                    ' kcbuf holds node ranks; ranks 3 and 10 in one element give nd = 7.
                    nd = Abs(kcbuf(k) - kcbuf(nh))
                    If nd > mw Then mw = nd
                Next
            Next j
        Next
        ' With the largest rank gap 7 and Ndim 1, mb is 8; each extra variable per node scales the
        ' band.
        mb = Ndim * (mw + 1)
    End Sub

    Sub DataCheck(ByVal kdisp As Integer, ByRef num As Integer)
        ' データのエラーチェック
        Dim i, j, k, ka, kb As Integer
        Dim xl, yl As Single, ah, ss As String
        ' At most ten messages are kept; when the tenth is recorded the check reports with kind 1
        ' and stops at once.
        Dim abuf(10) As String
        ss = "になっています！"
        num = 0
        ' 節点数、要素数のエラーチェック 
        If Npoint < 8 Then
            num = num + 1
            ah = "Error" & LTrim(Str(num))
            abuf(num) = ah & "  節点数が不足です！"
        End If
        If Nelem < 1 Then
            num = num + 1
            ah = "Error" & LTrim(Str(num))
            abuf(num) = ah & "  要素数が" & Str(Nelem) & ss
        End If
        If Gshear = 0 Then
            num = num + 1
            ah = "Error" & LTrim(Str(num))
            abuf(num) = ah & "  剪断弾性係数が入力されていません！"
        End If
        If TMoment = 0 Then
            num = num + 1
            ah = "Error" & LTrim(Str(num))
            abuf(num) = ah & "  捩りモーメントが入力されていません！"
        End If
        For i = 1 To Nelem
            For j = 1 To 8
                ka = NNelem(i, j)
                ' Numbers outside 1..Npoint would index past X and Y in later routines.
                If ka < 1 Or ka > Npoint Then
                    num = num + 1
                    ah = "Error" & LTrim(Str(num))
                    ah = ah & "  要素番号" & Str(i) & "の"
                    abuf(num) = ah & " 節点番号" & Str(ka) & "は定義されていません！"
                    If num = 10 Then
                        ' エラー出力
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                ' Comparing only with later positions reports each repeated pair once.
                If j < 8 Then
                    For k = j + 1 To 8
                        kb = NNelem(i, k)
                        If ka = kb Then
                            num = num + 1
                            ah = "Error" & LTrim(Str(num))
                            ah = ah & "  要素番号" & Str(i) & "で"
                            abuf(num) = ah & " ２つの節点番号が" & Str(ka) & ss
                            If num = 10 Then
                                ' エラー出力
                                ErrorDisp(1, num, abuf)
                                Exit Sub
                            End If
                        End If
                    Next k
                End If
            Next j
        Next i
        ' Exact equality of both coordinates is tested over every pair of nodes, so the cost grows
        ' with the square of Npoint.
        For i = 1 To Npoint - 1
            For j = i + 1 To Npoint
                xl = X(i) - X(j)
                yl = Y(i) - Y(j)
                If xl = 0 And yl = 0 Then
                    num = num + 1
                    ah = "Error" & LTrim(Str(num))
                    ah = ah & "  節点番号" & Str(i) & "、" & Str(j) & "が"
                    abuf(num) = ah & " 同じ座標位置" & ss
                    If num = 10 Then
                        ' エラー出力
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
            Next
        Next
        ' 節点の使用チェック
        Dim kcheck() As Integer
        ' kcheck marks nodes referenced by any element; the range test keeps bad node numbers from
        ' indexing outside the array.
        ReDim kcheck(Npoint)
        For i = 1 To Nelem
            For j = 1 To 8
                k = NNelem(i, j)
                If k >= 0 AndAlso k <= Npoint Then kcheck(k) = 1
            Next j
        Next i
        For i = 1 To Npoint
            If kcheck(i) = 0 Then
                ' 未使用節点（エラー1）
                num = num + 1
                ah = "Error" & LTrim(Str(num))
                abuf(num) = ah & "  節点番号" & Str(i) & "が使われていません！"
                If num = 10 Then
                    ' エラー出力
                    ErrorDisp(1, num, abuf)
                    Exit Sub
                End If
            End If
        Next
        ' A fresh array is used for the second test, where only corner positions (1, 3, 5, 7) are
        ' marked.
        ReDim kcheck(Npoint)
        For i = 1 To Nelem
            For j = 1 To 7 Step 2
                k = NNelem(i, j)
                If k >= 0 AndAlso k <= Npoint AndAlso kcheck(k) = 0 Then
                    kcheck(k) = 1
                End If
            Next j
        Next i
        ' Any mid-side position (2, 4, 6, 8) naming a marked corner node is an error, even when
        ' the two uses are in different elements.
        For i = 1 To Nelem
            For j = 2 To 8 Step 2
                k = NNelem(i, j)
                If k >= 0 AndAlso k <= Npoint AndAlso kcheck(k) > 0 Then
                    ' 頂点で使われている節点が中間節点にも使用されている（エラー2）
                    num = num + 1
                    ah = "Error" & LTrim(Str(num))
                    abuf(num) = ah & "  節点番号" & Str(k) & "が頂点と中間節点に使われています！"
                    If num = 10 Then
                        ' エラー出力
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
            Next j
        Next i
        If num = 0 Then
            ' A clean result is announced only when kdisp is 1, so silent checks before other work
            ' stay quiet.
            If kdisp = 1 Then
                ah = "データのエラーチェックが終了しました！"
                MsgBox(ah, , "データＯＫ")
            End If
        Else
            ' エラー出力
            ErrorDisp(0, num, abuf)
        End If
    End Sub

    Sub DataStoreCheck(ByRef ix As Integer)
        ' データファイルへの書き出しのチェック
        Dim ahh As String
        ix = 0
        If KdataChange <= 0 Then Exit Sub
        ahh = Fm & "ファイルが変更されていますが、保存なしでよいですか？"
        ix = MsgBox(ahh, MsgBoxStyle.YesNo, "データ変更の警告")
        ' Clearing the flag stops the prompt from repeating. ix stays 0 when nothing is unsaved.
        If ix = MsgBoxResult.Yes Then KdataChange = 0
    End Sub

    Sub DfileInputU(ByVal fxx As String)
        ' Ｕ，Ｖデータファイル読み込み
        Dim i, j As Integer
        Dim ff As StreamReader = New StreamReader(fxx)
        ' The first line must read "プログラム名,Torsion2D"; anything else is rejected before any model
        ' field changes.
        Dim fileData = ff.ReadLine().Split(",")
        If Not (fileData(0) = "プログラム名") Then
            MsgBox("本ソフトのUTF-8データファイルとは違います！", , "データエラー")
            ff.Close()
            Exit Sub
        End If
        ' ※プログラム名は必須
        If Not (fileData(1) = "Torsion2D") Then
            MsgBox("データファイルが違います！", , "データエラー")
            ff.Close()
            Exit Sub
        End If
        ' The next six lines are label,value pairs in fixed order and only field 1 is read; with
        ' Option Strict Off the text is converted implicitly, and non-numeric text throws, which
        ' DfileInputCheck catches.
        Title = ff.ReadLine()
        fileData = ff.ReadLine().Split(",")
        Npoint = fileData(1)
        fileData = ff.ReadLine().Split(",")
        Nelem = fileData(1)
        fileData = ff.ReadLine().Split(",")
        Gshear = fileData(1)
        fileData = ff.ReadLine().Split(",")
        TMoment = fileData(1)
        fileData = ff.ReadLine().Split(",")
        Ngaus = fileData(1)
        fileData = ff.ReadLine().Split(",")
        Ndim = fileData(1)
        ' ReDim allocates new arrays, so the arrays DfileInputCheck saved still hold the previous
        ' model.
        ReDim NNelem(Nelem, 8), X(Npoint), Y(Npoint)
        ' Header lines before each table are skipped without being checked.
        ff.ReadLine()
        For i = 1 To Nelem
            ' Field 0 is the element number and is ignored; rows are numbered by their order in
            ' the file.
            fileData = ff.ReadLine().Split(",")
            For j = 1 To 8
                NNelem(i, j) = fileData(j)
            Next
        Next
        ff.ReadLine()
        For i = 1 To Npoint
            fileData = ff.ReadLine().Split(",")
            X(i) = fileData(1)
            Y(i) = fileData(2)
        Next
        ff.Close()
    End Sub

    Function DfileInputCheck(ByVal fxx As String) As Boolean
        ' データファイル読み込み（読めないときは元のモデルに戻す）
        Dim t As String = Title
        Dim np, ne, ng, nd As Integer
        Dim gs, tm As Single
        ' Only references are kept here; this is enough because DfileInputU reallocates NNelem, X
        ' and Y instead of writing into them.
        Dim nn(,) As Integer = NNelem
        Dim xo() As Single = X, yo() As Single = Y
        np = Npoint : ne = Nelem : ng = Ngaus : nd = Ndim : gs = Gshear : tm = TMoment
        ' DfileInputU leaves Npoint alone when it refuses the file after its own message.
        Npoint = -1
        Try
            DfileInputU(fxx)
        Catch ex As Exception
            If TypeOf ex Is IOException Or TypeOf ex Is UnauthorizedAccessException Then
                MsgBox("入力データファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
            Else
                MsgBox("入力データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            End If
            Npoint = -1
        End Try
        ' Npoint is a new value of 0 or more only when DfileInputU got past its header checks
        ' without throwing.
        If Npoint >= 0 Then Return True
        Title = t : Npoint = np : Nelem = ne : Ngaus = ng : Ndim = nd : Gshear = gs : TMoment = tm
        NNelem = nn : X = xo : Y = yo
        Return False
    End Function

    Sub DfileOutU(ByVal fxx As String)
        ' Ｕ，Ｖデータファイル書き込み
        Dim ah As String
        Dim i, j As Integer
        Dim ff As StreamWriter = New StreamWriter(fxx)
        ' The layout matches what DfileInputU reads back: program line, title, six label,value
        ' lines, then the element and node tables, each after a header line.
        ah = "プログラム名,Torsion2D"
        ff.WriteLine(ah)
        ff.WriteLine(Title)
        ah = "節点数," & Str(Npoint)
        ff.WriteLine(ah)
        ah = "要素数," & Str(Nelem)
        ff.WriteLine(ah)
        ah = "剪断弾性係数," & Str(Gshear)
        ff.WriteLine(ah)
        ah = "捩りモーメント," & Str(TMoment)
        ff.WriteLine(ah)
        ah = "ガウス積分点数," & Str(Ngaus)
        ff.WriteLine(ah)
        ah = "１節点当り変数の数," & Str(Ndim)
        ff.WriteLine(ah)
        ff.WriteLine("要素データ (要素番号、8節点番号)")
        For i = 1 To Nelem
            ah = Str(i)
            For j = 1 To 8
                ah = ah & ",   " & Str(NNelem(i, j))
            Next
            ff.WriteLine(ah)
        Next
        ff.WriteLine("節点データ（節点番号、Ｘ座標、Ｙ座標）")
        For i = 1 To Npoint
            ' Str puts a leading space before non-negative numbers, so fields carry spaces after
            ' the commas.
            ah = Str(i) & ",   " & Str(X(i)) & ",   " & Str(Y(i))
            ff.WriteLine(ah)
        Next
        ff.Close()
        ah = "データをファイルへ保存しました。"
        MsgBox(ah, , "ファイル保存完了")
    End Sub

    Sub DrawFocusRect(ByRef gr As Graphics)
        Dim rect As Rectangle
        Dim p1, p2 As Point
        ' The corners are ordered so width and height are never negative, whichever direction the
        ' mouse was dragged.
        If Xmouse(1) <= Xmouse(2) Then
            p1.X = Xmouse(1)
            p2.X = Xmouse(2)
        Else
            p1.X = Xmouse(2)
            p2.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            p1.Y = Ymouse(1)
            p2.Y = Ymouse(2)
        Else
            p1.Y = Ymouse(2)
            p2.Y = Ymouse(1)
        End If
        rect.X = p1.X
        rect.Y = p1.Y
        rect.Width = p2.X - p1.X
        rect.Height = p2.Y - p1.Y
        gr.DrawRectangle(Pens.DarkGray, rect)
    End Sub

    Sub DrawNodeVar(ByRef gr As Graphics, ByVal aa As String, ByVal xb As Single, ByVal yb As Single)
        ' 節点変数の文字を書く
        Dim fnt As Font
        Dim xg, yg As Single
        fnt = New Font("ＭＳ ゴシック", 10, FontStyle.Bold)
        ' Four white copies, each shifted one pixel left, right, up or down, form an outline; the
        ' purple text drawn last sits on top and stays readable over filled colours.
        xg = xb - 1
        yg = yb
        gr.DrawString(aa, fnt, Brushes.White, xg, yg)
        xg = xb + 1
        gr.DrawString(aa, fnt, Brushes.White, xg, yg)
        xg = xb
        yg = yb - 1
        gr.DrawString(aa, fnt, Brushes.White, xg, yg)
        yg = yb + 1
        gr.DrawString(aa, fnt, Brushes.White, xg, yg)
        gr.DrawString(aa, fnt, Brushes.Purple, xb, yb)
        fnt.Dispose()
    End Sub

    Sub DrawScale(ByRef icheck As Integer, ByVal dpixb As Single, ByVal _
              dpiyb As Single, ByVal xlen As Single, ByVal ylen As Single, ByVal _
              xmin As Single, ByVal xmax As Single, ByVal ymin As Single, ByVal ymax As Single)
        ' Ｘ，Ｙ座標と表示座標の縮小拡大率の計算
        '  icheck=0;Ｘ，Ｙ座標そのまま  icheck=1;Ｘ，Ｙ座標入れ替え
        Dim dpix, dpiy, olen, zb As Single
        ' Cfix is the vertical-to-horizontal resolution ratio; when it is below 1 the y scale
        ' absorbs it, otherwise the x scale does, matching XYCalc2.
        Cfix = dpiyb / dpixb
        dpix = xmax - xmin
        dpiy = ymax - ymin
        ' With Cfix 1, a 500 by 400 drawing area and a model 10 wide and 5 high, olen is 50 and zb
        ' is 80, so XYscale is 50 and the width limits the fit.
        Select Case icheck
            Case 0
                ' Ｘ，Ｙ座標そのまま
                If Cfix < 1 Then
                    If dpix <> 0 Then olen = xlen / dpix
                    If dpiy <> 0 Then zb = ylen / dpiy / Cfix
                Else
                    If dpix <> 0 Then olen = Cfix * xlen / dpix
                    If dpiy <> 0 Then zb = ylen / dpiy
                End If
                ' A zero extent on one axis leaves that candidate at 0, so the other axis alone
                ' sets the scale.
                If dpix = 0 Then
                    XYscale = zb
                ElseIf dpiy = 0 Then
                    XYscale = olen
                Else
                    If zb < olen Then
                        XYscale = zb
                    Else
                        XYscale = olen
                    End If
                End If
            ' In the swapped layout model Y runs across the screen and model X runs down it, so
            ' the extents trade places.
            Case 1
                ' Ｘ，Ｙ座標入れ替え
                If Cfix < 1 Then
                    If dpiy <> 0 Then olen = xlen / dpiy
                    If dpix <> 0 Then zb = ylen / dpix / Cfix
                Else
                    If dpiy <> 0 Then olen = Cfix * xlen / dpiy
                    If dpix <> 0 Then zb = ylen / dpix
                End If
                If dpiy = 0 Then
                    XYscale = zb
                ElseIf dpix = 0 Then
                    XYscale = olen
                Else
                    If zb < olen Then
                        XYscale = zb
                    Else
                        XYscale = olen
                    End If
                End If
        End Select
    End Sub

    Sub Elem2DPrep()
        ' Ｘ－Ｙ平面内での要素を表示
        ReDim KdrawElem(Nelem)
        ' KE1..KE2 is the element range to draw, reset to the whole model together with the number
        ' display and label size.
        KE1 = 1
        KE2 = Nelem
        KnumDisp = 0
        KnumSize = 8
        Dim k As Integer
        For k = KE1 To KE2
            KdrawElem(k) = 1
        Next
        Dim zb, xadd, yadd As Single
        zb = 1.2
        Kaxis = 0
        ' Only Kaxis, XaxisMin and YaxisMin are updated here; the maxima go to local variables.
        AxisCheck2D(Kaxis, 1, Nelem, zb, XaxisMin, xadd, YaxisMin, yadd)
    End Sub

    Sub ElemSearch2(ByRef k1 As Integer, ByRef k2 As Integer)
        ' 表示する領域に含まれる要素を探索
        Dim i, j, k, kfirst, klast, num As Integer
        Dim dpx, dpy As Single
        Dim kc() As Integer
        ' kc saves the visibility flags so they can be restored if the rectangle encloses no
        ' element.
        ReDim kc(Nelem)
        num = 0
        For k = 1 To Nelem
            kc(k) = KdrawElem(k)
            If KdrawElem(k) > 0 Then
                For i = 1 To 8
                    j = NNelem(k, i)
                    ' X must lie between Xmouse(1) and Xmouse(2); for Y the order depends on
                    ' Kaxis: with Kaxis 0 it is Ymouse(2) to Ymouse(1), otherwise Ymouse(1) to
                    ' Ymouse(2).
                    dpx = X(j) - Xmouse(1)
                    dpy = X(j) - Xmouse(2)
                    If dpx >= 0 And dpy <= 0 Then
                        If Kaxis = 0 Then
                            dpx = Y(j) - Ymouse(2)
                            dpy = Y(j) - Ymouse(1)
                        Else
                            dpx = Y(j) - Ymouse(1)
                            dpy = Y(j) - Ymouse(2)
                        End If
                        If dpx >= 0 And dpy <= 0 Then
                            ' An element stays shown only after all eight nodes pass; the first
                            ' node outside hides it and ends its loop.
                            If i = 8 Then
                                KdrawElem(k) = 1
                                If num = 0 Then
                                    num = 1
                                    kfirst = k
                                    klast = k
                                Else
                                    If k < kfirst Then
                                        kfirst = k
                                    ElseIf k > klast Then
                                        klast = k
                                    End If
                                End If
                            End If
                        Else
                            KdrawElem(k) = 0
                            Exit For
                        End If
                    Else
                        KdrawElem(k) = 0
                        Exit For
                    End If
                Next
            End If
        Next
        ' kfirst starts at 0, so k1 is 0 when nothing was kept, and the previous flags come back
        ' instead of an empty view.
        k1 = kfirst
        k2 = klast
        If k1 = 0 Then
            For k = 1 To Nelem
                KdrawElem(k) = kc(k)
            Next
        End If
    End Sub

    Private Sub ErrorDisp(ByVal kind As Integer, ByVal num As Integer, ByRef abuf() As String)
        ' エラーチェック結果を表示
        Dim i As Integer
        Dim ah, cc As String
        cc = ControlChars.NewLine
        ah = ""
        For i = 1 To num
            ah = ah & abuf(i) & cc
        Next
        ' kind 1 is passed when the ten-message limit cut the check short.
        If kind > 0 Then ah = ah & "データチェックを打切りました！！"
        MsgBox(ah, , "データエラー")
    End Sub

    Sub FileName(ByVal fxx As String, ByRef fxb As String)
        ' フルファイル名の分解
        Dim i As Integer
        ' Only the extension of the file's own name is cut; a name without one is kept whole.
        i = InStrRev(fxx, ".")
        If i > InStrRev(fxx, "\") And i > InStrRev(fxx, "/") Then
            fxb = Microsoft.VisualBasic.Left(fxx, i - 1)
        Else
            fxb = fxx
        End If
    End Sub

    Sub MiniSort2(ByVal kind As Integer, ByRef nsort() As Integer, ByVal work() As Single, _
          ByVal xbuf() As Single, ByVal ybuf() As Single)
        ' 座標値が等しい場合の整理(節点座標データ)
        Dim i, j, k, nt, ng, nb, na As Integer
        Dim ah As Single
        Dim ia(10) As Integer
        Dim zb(10) As Single
        i = 1
        Do
            ' Runs of equal keys in the already sorted work array are re-sorted by the other
            ' coordinate; kind 1 means X was the key, so Y breaks ties.
            If work(i) = work(i + 1) Then
                ah = work(i)
                nb = i
                For j = i + 1 To Npoint
                    If ah <> work(j) Then Exit For
                    ng = j
                Next
                nt = ng - nb + 1
                ' ia starts as positions 1..nt within the run so the sort reports each position's
                ' new place.
                ReDim ia(nt), zb(nt)
                k = 0
                For j = nb To ng
                    k = k + 1
                    ia(k) = k
                    na = nsort(j)
                    If kind = 1 Then
                        zb(k) = ybuf(na)
                    Else
                        zb(k) = xbuf(na)
                    End If
                Next
                ShellSortStd(nt, ia, zb)
                ' Positions within the run are turned back into node numbers; a run holding nodes
                ' 7 and 4 with Y of 2.0 and 1.0 becomes 4, 7.
                For j = 1 To nt
                    k = nb + ia(j) - 1
                    ia(j) = nsort(k)
                Next
                For j = 1 To nt
                    k = nb + j - 1
                    nsort(k) = ia(j)
                Next
                i = ng + 1
            Else
                i = i + 1
            End If
        Loop Until i >= Npoint
    End Sub

    Sub ModelResize(ByVal np As Integer, ByVal ne As Integer)
        ' 節点数・要素数の変更（収まる範囲のデータは残す）
        Dim i, j As Integer
        ' A fresh array starts with zeros, so element rows beyond the old count have no nodes
        ' until they are filled in.
        Dim nn(ne, 8) As Integer
        For i = 1 To Min(ne, Nelem)
            For j = 1 To 8
                nn(i, j) = NNelem(i, j)
            Next
        Next
        NNelem = nn
        ' Preserve keeps coordinates up to the smaller of the old and new counts; added nodes
        ' start at zero.
        ReDim Preserve X(np), Y(np)
        Npoint = np
        Nelem = ne
    End Sub

    Sub MouseCalc(ByVal xa As Single, ByRef xb As Single, ByVal ya As Single, ByRef yb As Single)
        ' マウス座標の実座標への変換
        If Cfix < 1 Then
            If Kaxis = 0 Then
                xb = (xa - Xlower) / XYscale + XaxisMin
                yb = (Yupper - ya) / XYscale / Cfix + YaxisMin
            Else
                xb = (ya - Ylower) / XYscale / Cfix + XaxisMin
                yb = (xa - Xlower) / XYscale + YaxisMin
            End If
        Else
            If Kaxis = 0 Then
                xb = Cfix * (xa - Xlower) / XYscale + XaxisMin
                yb = (Yupper - ya) / XYscale + YaxisMin
            Else
                xb = (ya - Ylower) / XYscale + XaxisMin
                yb = Cfix * (xa - Xlower) / XYscale + YaxisMin
            End If
        End If
    End Sub

    Sub MouseCalc2()
        ' マウス座標の実座標への変換
        Dim i As Integer
        Dim dpxa, dpya, dpxb, dpyb As Single
        For i = 1 To 2
            ' The same conversion as MouseCalc, but written back into Xmouse and Ymouse, so it
            ' must run only once per drag.
            dpxa = Xmouse(i)
            dpya = Ymouse(i)
            If Cfix < 1 Then
                If Kaxis = 0 Then
                    dpxb = (dpxa - Xlower) / XYscale + XaxisMin
                    dpyb = (Yupper - dpya) / XYscale / Cfix + YaxisMin
                Else
                    dpxb = (dpya - Ylower) / XYscale / Cfix + XaxisMin
                    dpyb = (dpxa - Xlower) / XYscale + YaxisMin
                End If
            Else
                If Kaxis = 0 Then
                    dpxb = Cfix * (dpxa - Xlower) / XYscale + XaxisMin
                    dpyb = (Yupper - dpya) / XYscale + YaxisMin
                Else
                    dpxb = (dpya - Ylower) / XYscale + XaxisMin
                    dpyb = Cfix * (dpxa - Xlower) / XYscale + YaxisMin
                End If
            End If
            Xmouse(i) = dpxb
            Ymouse(i) = dpyb
        Next
    End Sub

    Sub MousePointSearch(ByVal k1 As Integer, ByVal k2 As Integer, ByRef kp As Integer, _
         ByVal xb As Single, ByVal yb As Single)
        ' マウス位置に最も近い節点の探索
        Dim i, j, k As Integer
        Dim dpx, dpy, ww, dmin As Single
        Dim ks() As Integer
        ReDim ks(Npoint)
        kp = 0
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For i = 1 To 8
                    j = NNelem(k, i)
                    ' Nodes shared by several elements are measured once; ks marks those already
                    ' tried.
                    If ks(j) = 0 Then
                        ks(j) = 1
                        dpx = X(j) - xb
                        dpy = Y(j) - yb
                        ww = dpx * dpx + dpy * dpy
                        ' Squared distance is enough to pick the nearest node; kp = 0 makes the
                        ' first candidate the starting minimum, and kp stays 0 when no element in
                        ' k1..k2 is shown.
                        If kp = 0 Or ww < dmin Then
                            kp = j
                            dmin = ww
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    Sub NumCheck(ByRef ic As Integer, ByRef i1 As Integer, ByRef i2 As Integer, _
               ByRef j1 As Integer, ByRef j2 As Integer)
        ' 現在の線が記録中にあるかどうか
        ic = 0
        ' ic is 1 when line i1–i2 equals j1–j2 in either direction, so 3–8 matches 8–3.
        If i1 = j1 Then
            If i2 = j2 Then ic = 1
        Else
            If i1 = j2 Then
                If i2 = j1 Then ic = 1
            End If
        End If
    End Sub

    Sub OptFileIn()
        '  画面色,カラー印刷（白黒）等のデータ入力
        '  KdataBackup:データのバックアップ有無
        Dim ahh As String
        ahh = DirOpen & "\Tors2DMenu.tmp"
        ' A missing or unreadable file leaves the current options unchanged; Val turns non-numeric
        ' lines into 0.
        Try
            Dim ff As StreamReader = New StreamReader(ahh)
            KdataBackup = Val(ff.ReadLine())
            Kscreen = Val(ff.ReadLine())
            KcomSide = Val(ff.ReadLine())
            ff.Close()
        Catch
        End Try
    End Sub

    Sub OptFileOut()
        '  画面色,カラー印刷（白黒）等のデータ出力
        Dim ahh As String
        ahh = DirOpen & "\Tors2DMenu.tmp"
        Dim ff As StreamWriter = New StreamWriter(ahh)
        ff.WriteLine(KdataBackup)
        ff.WriteLine(Kscreen)
        ff.WriteLine(KcomSide)
        ff.Close()
    End Sub

    Sub PaintExe(ByRef gr As Graphics, ByVal ncount As Integer, ByVal _
                 colorx As Color, ByVal kind As Integer)
        ' 塗潰しの実行
        Dim i As Integer
        ' pointBuf is zero-based while Xdraw and Ydraw start at 1, hence the i - 1 index.
        Dim pointBuf(ncount - 1) As Point
        Dim solidBr As New SolidBrush(colorx)
        For i = 1 To ncount
            ' The small offset nudges exact halves upward before the implicit conversion to
            ' integer pixels, which would otherwise round them to even.
            pointBuf(i - 1).X = (Xdraw(i) + 0.001)
            pointBuf(i - 1).Y = (Ydraw(i) + 0.001)
        Next
        gr.FillPolygon(solidBr, pointBuf)
        If kind > 0 Then gr.DrawPolygon(Pens.Black, pointBuf)
        solidBr.Dispose()
    End Sub

    Sub PnumImproveNew(ByRef mb As Integer, ByVal mbx As Integer, _
               ByVal xbuf() As Single, ByVal ybuf() As Single)
        ' バンド幅の少ない節点番号の節点
        Dim i, j, k, kc, kind As Integer
        Dim nn(Npoint) As Integer
        Dim zb, xd, yd As Single
        ' KdrawElem must already hold Nelem + 1 entries, since this only sets the flags and does
        ' not resize it.
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next
        zb = 1.2
        kind = 0
        AxisCheck2D(kind, 1, Nelem, zb, XaxisMin, xd, YaxisMin, yd)
        ' Pass 1 ranks nodes by X and pass 2 by Y; the order with the smaller bandwidth wins, and
        ' a tie keeps the X order.
        For j = 1 To 2
            ShellSort2(j, nn, xbuf, ybuf)
            BandWidth2(mb, nn)
            If j = 1 Then
                k = 1
                kc = mb
            Else
                If mb < kc Then
                    k = j
                    kc = mb
                End If
            End If
        Next
        ' The new numbering is applied to Kcomp only when it beats the given bandwidth mbx;
        ' otherwise mb reports mbx and Kcomp is untouched.
        If kc < mbx Then
            ShellSort2(k, nn, xbuf, ybuf)
            BandWidth2(mb, nn)
            For i = 1 To Npoint
                Kcomp(i) = nn(i)
            Next
        Else
            mb = mbx
        End If
    End Sub

    Sub RoundPrep(ByRef kind As Integer, ByRef nb As Integer, ByVal zb As Single)
        ' 座標値の下位桁を丸める(RoundPrep,RoundTreat)前準備
        Dim zx As Single
        zx = zb
        nb = 0
        ' kind 0 handles steps of 1 or more by counting tens: 350 gives 35 then 3.5, so nb = 2 and
        ' values round to hundreds.
        If CInt(Int(zx)) > 0 Then
            kind = 0
JUMP1:
            If CInt(zx) < 10 Then Exit Sub
            nb = nb + 1
            zx = 0.1 * zx
            GoTo JUMP1
        Else
            ' kind 1 counts decimal places: 0.002 becomes 0.02, 0.2 and then 2, so nb = 3 and
            ' values round to thousandths.
            kind = 1
JUMP2:
            If CInt(zx) > 0 Then Exit Sub
            nb = nb + 1
            zx = zx * 10
            GoTo JUMP2
        End If
    End Sub

    Sub RoundTreat(ByVal kind As Integer, ByVal nb As Integer, ByRef zb As Single)
        ' 座標値の下位桁を丸める(RoundPrep,RoundTreat)
        Dim ix As Integer
        If kind = 0 Then
            ' With nb 2, 12345 becomes 123.45, rounds to 123 and returns as 12300.
            ix = CInt(CSng(zb * 10 ^ (-nb)))
            zb = ix * 10 ^ nb
        Else
            ix = CInt(CSng(zb * 10 ^ nb))
            ' With nb 3, 1.23456 becomes 1234.56, rounds to 1235 and returns as 1.235.
            zb = ix * 10 ^ (-nb)
        End If
    End Sub

    Sub SfileInput(ByRef fxx As String)
        ' 解析データファイル読み込み
        Dim i, j As Integer, ahh As String
        Dim kk As Integer
        Dim x1, y1 As Single
        ahh = ""
        kk = FreeFile()
        ' The file is read with the sequential Input statement, which splits on commas and strips
        ' quotes, as written by SfileOut's WriteLine.
        FileOpen(kk, fxx, OpenMode.Input)
        Input(kk, Title)
        Input(kk, ahh)
        Input(kk, Npoint)
        Input(kk, ahh)
        Input(kk, Nelem)
        ReDim NNelem(Nelem, 8), X(Npoint), Y(Npoint)
        Input(kk, ahh)
        For i = 1 To Nelem
            ' The leading element number is read into j and then overwritten by the loop counter,
            ' so rows are numbered by file order.
            Input(kk, j)
            For j = 1 To 8
                Input(kk, NNelem(i, j))
            Next j
        Next i
        Input(kk, ahh)
        For i = 1 To Npoint
            Input(kk, j)
            Input(kk, x1)
            Input(kk, y1)
            X(i) = x1
            Y(i) = y1
        Next
        FileClose(kk)
    End Sub

    Sub SfileOut(ByRef fxx As String)
        ' 解析データファイル書き込み
        Dim i, j, kk As Integer, ahh As String
        kk = FreeFile()
        FileOpen(kk, fxx, OpenMode.Output)
        ' WriteLine quotes strings and separates items with commas, while PrintLine writes each
        ' table row as already formatted text.
        WriteLine(kk, Title)
        WriteLine(kk, "節点数", Npoint)
        WriteLine(kk, "要素数", Nelem)
        WriteLine(kk, "要素データ (要素番号、8節点番号)")
        For i = 1 To Nelem
            ahh = Str(i)
            For j = 1 To 8
                ahh = ahh & ",   " & Str(NNelem(i, j))
            Next
            PrintLine(kk, ahh)
        Next
        WriteLine(kk, "節点データ（節点番号、Ｘ座標、Ｙ座標）")
        For i = 1 To Npoint
            ahh = Str(i) & ",   " & Str(X(i)) & ",   " & Str(Y(i))
            PrintLine(kk, ahh)
        Next
        FileClose(kk)
        ahh = "データをファイルへ保存しました。"
        MsgBox(ahh, , "ファイル保存完了")
    End Sub

    Sub ShellSort2(ByVal kind As Integer, ByRef kcbuf() As Integer, ByVal _
         xbuf() As Single, ByVal ybuf() As Single)
        ' 節点座標データの空間順整理
        Dim i As Integer
        ' Index 0 of nbuf and zb is unused; the sort works on 1..Npoint.
        Dim nbuf(Npoint) As Integer
        Dim zb(Npoint) As Single
        Select Case kind
            Case 1
                For i = 1 To Npoint
                    nbuf(i) = i
                    zb(i) = xbuf(i)
                Next
            Case 2
                For i = 1 To Npoint
                    nbuf(i) = i
                    zb(i) = ybuf(i)
                Next
        End Select
        ShellSortStd(Npoint, nbuf, zb)
        ' Ties in the sort key are ordered by the other coordinate so the ranking is fixed.
        MiniSort2(kind, nbuf, zb, xbuf, ybuf)
        For i = 1 To Npoint
            ' nbuf lists nodes in rank order and is inverted into ranks: X of 5, 1 and 3 give nbuf
            ' 2, 3, 1, so kcbuf(2) = 1, kcbuf(3) = 2 and kcbuf(1) = 3.
            kcbuf(nbuf(i)) = i
        Next
    End Sub

    Sub ShellSortStd(ByVal nx As Integer, ByRef nsort() As Integer, ByRef _
             work() As Single)
        ' 実数の昇順シェルソート
        Dim i, j, np, ns As Integer
        Dim zb As Single
        np = nx
        ' The gap halves each round and the last pass uses gap 1; for nx = 8 the gaps are 4, 2 and
        ' 1, and nx of 1 or less sorts nothing.
        Do While np > 1
            np = np \ 2
            For i = np + 1 To nx
                zb = work(i)
                ns = nsort(i)
                j = i - np
                Do
                    ' Entries move only while they are not smaller than the held key, so nsort
                    ' always moves together with its work value.
                    If work(j) < zb Then Exit Do
                    work(j + np) = work(j)
                    nsort(j + np) = nsort(j)
                    j = j - np
                    If j <= 0 Then Exit Do
                Loop While True
                work(j + np) = zb
                nsort(j + np) = ns
            Next i
        Loop
    End Sub

    Sub TimCal(ByVal ktim As Integer, ByRef timn As String)
        ' 時分秒計算
        Dim tx As Single
        Dim ih, im, ix As Single
        Dim tinow As Date
        tinow = Now
        ' A positive ktim reports time since the last call with ktim of 0 or less; 3725 seconds
        ' gives " 1h 2min 5s".
        If ktim > 0 Then
            tx = DateDiff(DateInterval.Second, Timst, tinow)
            ih = Int(tx / 3600)
            tx = tx - ih * 3600
            im = Int(tx / 60)
            ix = Int(tx - im * 60)
            timn = Str(ih) & "h" & Str(im) & "min" & Str(ix) & "s"
        Else
            Timst = tinow
        End If
    End Sub
    Sub TmpFileIn()
        ' 一時ファイルの入力
        Dim ahh As String
        ahh = DirOpen & "\Torsion2D.tmp"
        ' A missing file keeps the current Fm and Fy.
        Try
            Dim ff As StreamReader = New StreamReader(ahh)
            Fm = ff.ReadLine()
            Fy = ff.ReadLine()
            ff.Close()
        Catch
        End Try
    End Sub

    Sub TmpFileOut()
        ' 一時ファイルの出力
        Dim ahh As String
        ahh = DirOpen & "\Torsion2D.tmp"
        Dim ff As StreamWriter = New StreamWriter(ahh)
        ff.WriteLine(Fm)
        ff.WriteLine(Fy)
        ff.Close()
    End Sub

    Sub UFileAddB()
        ' 表示ファイルリストへの追加
        Dim i, ic, j As Integer
        ic = 0
        For i = 1 To 6
            ' If UFileB(0) is already listed, the slots above it shift down and it moves to the
            ' front; A, B, C with B added becomes B, A, C.
            If UFileB(i) = UFileB(0) Then
                For j = i - 1 To 0 Step -1
                    UFileB(j + 1) = UFileB(j)
                Next
                ic = 1
                Exit For
            End If
        Next
        If ic = 0 Then
            ' A new name pushes every entry down one place, dropping whatever was in slot 6.
            For i = 5 To 0 Step -1
                UFileB(i + 1) = UFileB(i)
            Next
        End If
        UseFileBOut()
    End Sub

    Sub UseFileBIn()
        ' 表示ファイルリストの入力
        Dim i As Integer, ahh As String
        ahh = DirOpen & "\Tors2UFileB.tmp"
        Try
            Dim ff As StreamReader = New StreamReader(ahh)
            i = 0
            ' Lines fill slots from 1 upward; any exception, including one from too many lines,
            ' ends reading silently.
            Do While ff.Peek <> -1
                i = i + 1
                UFileB(i) = ff.ReadLine()
            Loop
            ff.Close()
        Catch
        End Try
    End Sub

    Sub UseFileBOut()
        ' 表示ファイルリストの出力
        Dim i As Integer, ahh As String
        ahh = DirOpen & "\Tors2UFileB.tmp"
        Dim ff As StreamWriter = New StreamWriter(ahh)
        For i = 1 To 6
            ' Writing stops at the first empty slot, so the file holds only the entries before the
            ' first gap.
            If UFileB(i) = "" Then Exit For
            ff.WriteLine(UFileB(i))
        Next
        ff.Close()
    End Sub

    Sub XYCalc2(ByRef icheck As Integer, ByRef xb As Single, ByRef yb As Single)
        ' 実座標(x,y)を表示座標(xa,ya)に変換
        Dim dpx, dpy As Single

        ' Offsets are taken from the axis minima; in the unswapped case screen y grows downward
        ' from Yupper, while in the swapped case model Y runs across the screen from Xlower and
        ' model X down from Ylower.
        dpx = xb - XaxisMin
        dpy = yb - YaxisMin
        If Cfix < 1 Then
            If icheck = 0 Then
                xb = dpx * XYscale + Xlower
                yb = Yupper - dpy * XYscale * Cfix
            Else
                xb = dpy * XYscale + Xlower
                yb = dpx * XYscale * Cfix + Ylower
            End If
        Else
            If icheck = 0 Then
                xb = dpx * XYscale / Cfix + Xlower
                yb = Yupper - dpy * XYscale
            Else
                xb = dpy * XYscale / Cfix + Xlower
                yb = dpx * XYscale + Ylower
            End If
        End If
    End Sub

End Module
