' Computes the section properties of a 2D cross-section meshed with 8-node isoparametric elements,
' solves for a nodal torsion function and its shear stresses, and writes everything to a results
' file. The form's Load handler drives the work in a fixed order: node renumbering and array
' sizing, then area, centroid and inertias (CalcExe1), then assembly and banded solution with
' boundary load terms (CalcExe2), then nodal shear stresses (CalcExe3), then shear coefficients
' (CalcShear), and finally the report (ResFile1U to ResFile3U). The element routines share
' class-level scratch arrays. For each integration point, ShapeFunc fills Shape, Ds and Dt, and
' JacobElem then turns them into Dx, Dy and the Gauss-point coordinates XG and YG, so every caller
' must call them in that order. Results accumulate in fields such as Area, RIx, RK and the solved
' vector Tf, and later steps read them.
Option Strict Off
Option Explicit On

Public Class Tors2DCal3

    ' X -Y ２次元捩り解析
    ' ８節点アイソパラメトリック要素による断面定数及び捩り関数の計算
    ' 2006/11/03  VB.NET 版

    Dim SwK As System.IO.StreamWriter    ' 結果出力ファイルのストリーム変数

    Dim Ktau As Integer                 ' ＴＡＵ絶対値最大の節点コード
    Dim Mband As Integer                ' Ｋマトリックスのバンド幅
    Dim Nsurf As Integer                ' 外表面数
    Dim Area As Single                    ' 断面積
    Dim Csx As Single                     ' x軸方向剪断係数
    Dim Csy As Single                     ' y軸方向剪断係数
    Dim RIx As Single                     ' x軸回り２次モーメント
    Dim RIy As Single                     ' y軸回り２次モーメント
    Dim RK As Single                      ' サンブナンの捩り定数
    Dim Rrev As Single                    ' 回転半径
    Dim XGS As Single                     ' X軸方向重心位置
    Dim YGS As Single                     ' Y軸方向重心位置
    Dim Zp As Single                     ' 捩り断面係数

    ''' <summary>
    ''' Indexed (element, edge 1–4): 1 means the edge's end corners were matched to an edge of
    ''' another element, and 0 means the edge lies on the outer boundary.
    ''' </summary>
    Dim Kmulti(,) As Integer             ' 同じ辺を含んでいる要素の照合
    ''' <summary>
    ''' Indexed (surface, 1–3): the start corner, midside node and end corner of each boundary edge,
    ''' taken in the element's own node order.
    ''' </summary>
    Dim KPsurf(,) As Integer             ' 外表面の節点コード
    Dim KStMax(3) As Integer               ' 1:τx,2:τy,3:τmax の最大値発生節点
    Dim NNbendx(2) As Integer             ' X軸左右の断面曲げ係数算定節点
    Dim NNbendy(2) As Integer             ' Y軸左右の断面曲げ係数算定節点

    Dim Ds(8) As Single                   ' s による微分
    Dim Dt(8) As Single                   ' t による微分
    Dim Dx(8) As Single                   ' X による微分
    Dim Dy(8) As Single                   ' Y による微分
    Dim Ef(8) As Single               　  ' 要素剛性行列（荷重項）
    Dim Ek(,) As Single                  ' 要素剛性行列
    Dim PosGaus(3) As Single             ' ガウス点の位置
    Dim Shape(8) As Single               ' 形状関数（内挿関数)

    Dim StMax(3) As Single               ' Stの最大値　　 最大値データ用
    Dim Tau() As Single                  ' 合成剪断応力
    Dim TauX() As Single                 ' X軸方向剪断応力
    Dim TauY() As Single                 ' Y軸方向剪断応力
    Dim Tf() As Single                   ' 荷重ベクトル
    ''' <summary>
    ''' Upper band of the symmetric global matrix: Tk(r, c) holds entry (r, r + c - 1), so column 1
    ''' is the diagonal and the band width is Mband.
    ''' </summary>
    Dim Tk(,) As Single                  ' 帯行列
    Dim Ua() As Single                   ' 作業用配列
    Dim WeightG(3) As Single             ' ガウスの重み付け
    ''' <summary>
    ''' Filled by JacobElem for the current element; the index kj = (kx - 1) * 3 + ky counts the 3 x
    ''' 3 Gauss points, so 9 slots suffice.
    ''' </summary>
    Dim XG(9) As Single                  ' ｶﾞｳｽ点でのX 座標値
    Dim YG(9) As Single                  ' ｶﾞｳｽ点でのY 座標値
    ''' <summary>
    ''' Index 1 holds the most negative and index 2 the most positive node offset from the centroid
    ''' found by ElemCalc2; both start at 0 in CalcExe1.
    ''' </summary>
    Dim YIx(2) As Single                 ' X貫通線の関数（yの繰返し値）
    Dim XIy(2) As Single                 ' Y貫通線の関数（xの繰返し値）
    Dim Zbendx(2) As Single              ' X軸回り曲げに対する断面係数
    Dim Zbendy(2) As Single              ' Y軸回り曲げに対する断面係数

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Integrates over all elements twice: the first pass gives the area and first moments, hence
    ''' the centroid, and the second pass needs that centroid to form the centroidal inertias, the
    ''' extreme fibre offsets and the polar moment.
    ''' </summary>
    Private Sub CalcExe1()
        '＜断面定数計算＞

        Dim i, my As Integer              ' 作業用
        Dim rmx, rmy As Single             ' 計算結果の一時格納
        Dim count As Integer
        count = 0
        '   【面 積】
        Area = 0
        rmx = 0
        rmy = 0
        For i = 1 To Nelem
            ElemCalc(i, rmx, rmy)
            ' The counter resets after 100 elements, so the UI message loop gets a chance to run
            ' during long meshes.
            If count < 99 Then    '100ループ毎に DoEvents 実行
                count = count + 1
            Else
                Application.DoEvents()
                count = 0
            End If
        Next i
        ' rmy is the integral of x and rmx the integral of y, so XGS takes rmy and YGS takes rmx;
        ' e.g. a 2 wide by 4 high rectangle at the origin gives Area 8, rmy 8 and XGS 1.
        XGS = rmy / Area
        YGS = rmx / Area
        '   【断面2次ﾓｰﾒﾝﾄ】
        '       重心を通る座標軸に関する断面２次ﾓｰﾒﾝﾄ及び断面極２次ﾓｰﾒﾝﾄ
        RIx = 0
        RIy = 0
        ' rmx is reused here as the polar-moment accumulator that is passed to ElemCalc2.
        rmx = 0
        For my = 1 To 2
            YIx(my) = 0
            XIy(my) = 0
        Next my
        Application.DoEvents()
        count = 0
        For i = 1 To Nelem
            ElemCalc2(i, rmx)
            If count < 99 Then    '100ループ毎に DoEvents 実行
                count = count + 1
            Else
                Application.DoEvents()
                count = 0
            End If
        Next i
        '   曲げに対する断面係数
        Zbendx(1) = RIx / -YIx(1)
        Zbendx(2) = RIx / YIx(2)
        Zbendy(1) = RIy / -XIy(1)
        Zbendy(2) = RIy / XIy(2)
        ' Radius of gyration from the polar moment, sqrt(Ip / A).
        Rrev = System.Math.Sqrt(rmx / Area)

    End Sub

    ''' <summary>
    ''' Builds the boundary description, assembles and solves the banded system for the nodal
    ''' values, then integrates the torsion constant; HLoadSet needs KPsurf, and Solver1 and Solver2
    ''' need the fully assembled Tk and Tf, so the order of steps matters.
    ''' </summary>
    Private Sub CalcExe2()
        ' 2006/11/03 
        ' ＜剛性マトリックス計算＞

        Dim ns1, ns2 As Integer          ' 作業用 
        Dim my, mi As Integer
        Dim ktid As Integer
        Dim m1, m2, m3, m4, m5 As Integer    ' 作業用
        Dim i, j, count As Integer           ' 作業用
        '   四辺節点のマルチ要素コードKmulti(Nelem,4) の作成
        ReDim Kmulti(Nelem, 4)
        For i = 1 To Nelem - 1
            my = 0
            For m3 = 1 To 7 Step 2
                my = my + 1
                m1 = NNelem(i, m3)
                m4 = m3 + 2
                If m4 > 8 Then m4 = 1
                m2 = NNelem(i, m4)
                For j = i + 1 To Nelem
                    mi = 0
                    For m5 = 1 To 7 Step 2
                        mi = mi + 1
                        ns1 = NNelem(j, m5)
                        m4 = m5 + 2
                        If m4 > 8 Then m4 = 1
                        ns2 = NNelem(j, m4)
                        ' Every edge of element i is compared with every edge of each later
                        ' element j; when NumCheck returns ktid = 1 for the two corner pairs, both
                        ' edges are marked as interior.
                        NumCheck(ktid, m1, m2, ns1, ns2)
                        If ktid = 1 Then
                            Kmulti(i, my) = 1
                            Kmulti(j, mi) = 1
                        End If
                    Next m5
                Next j
            Next m3
        Next i
        '   外表面数の検定　Nsurf
        Nsurf = 0
        For i = 1 To Nelem
            For my = 1 To 4
                If Kmulti(i, my) = 0 Then Nsurf = Nsurf + 1
            Next my
        Next i
        '   外表面節点コードKPsurf(Nsurf,3)の作成
        ReDim KPsurf(Nsurf, 3)
        mi = 0
        For i = 1 To Nelem
            For my = 1 To 4
                If Kmulti(i, my) = 0 Then
                    mi = mi + 1
                    ' Edge my uses nodes 2my-1, 2my and 2my+1, e.g. edge 2 takes nodes 3, 4 and 5;
                    ' edge 4 closes back on node 1.
                    ns1 = 2 * my - 1
                    KPsurf(mi, 1) = NNelem(i, ns1)
                    KPsurf(mi, 2) = NNelem(i, ns1 + 1)
                    If my < 4 Then
                        KPsurf(mi, 3) = NNelem(i, ns1 + 2)
                    Else
                        KPsurf(mi, 3) = NNelem(i, 1)
                    End If
                End If
            Next my
        Next i
        '   要素毎のループ処理
        '   要素剛性行列の作成
        count = 0
        For i = 1 To Nelem
            ElemMatrix(i)
            ' With kind 0 only the element matrix goes into Tk; the right-hand side Tf is filled
            ' afterwards by HLoadSet from the boundary terms.
            Store(0)
            If count < 99 Then    '100ループ毎に DoEvents 実行
                count = count + 1
            Else
                Application.DoEvents()
                count = 0
            End If
        Next i
        '   外表面の境界項を荷重ベクトルに加算
        HLoadSet()
        '   全体剛性マトリックスの可解化（ガウスの消去法）
        Application.DoEvents()
        ' Solver1 reduces only rows 1 to Nall-1, so the last unknown is finished here by dividing
        ' by its pivot before the back substitution in Solver2 uses it.
        Solver1(Mband)
        Tf(Nall) = Tf(Nall) / Tk(Nall, 1)
        Solver2(Mband)
        Application.DoEvents()
        '   サンブナンの捩り定数計算
        count = 0
        ' RK is summed element by element from the solved Tf, so this loop must follow Solver2.
        RK = 0
        For i = 1 To Nelem
            ElemCalc3(i)
            If count < 99 Then    '100ループ毎に DoEvents 実行
                count = count + 1
            Else
                Application.DoEvents()
                count = 0
            End If
        Next i
    End Sub

    ''' <summary>
    ''' For each element, evaluates the gradient of the solved function at eight sample points, one
    ''' per node, and adds the stress components to that node; each node is later divided by its
    ''' number of contributions, giving averaged nodal stresses.
    ''' </summary>
    Private Sub CalcExe3()

        '   剪断応力計算
        '      剪断応力の求め方（φ：捩り関数）
        '       τx = ∂φ/∂x - (y - YG)
        '       τy = ∂φ/∂y + (x - XG)

        Dim i, j, k, m, kk, km, punch As Integer    ' 作業用
        Dim rmx, rmy As Single                 ' 作業用
        Dim dj, xp, yp As Single           ' ガウス積分用
        Dim dph(8) As Single             ' 要素節点でのファイ値
        Dim nps(Npoint) As Integer         ' TAUx,TAUyの加算回数バッファ
        Dim tmax As Single                 ' 最大剪断応力(TAUmax)
        ReDim Tau(Npoint)
        ReDim TauX(Npoint)
        ReDim TauY(Npoint)
        i = 0
        For k = 1 To Nelem
            For km = 1 To 8
                kk = NNelem(k, km)
                XE(km) = X(kk)
                YE(km) = Y(kk)
                ' Tf now holds the solution, addressed by each node's equation number Kcomp.
                dph(km) = Tf(Kcomp(kk))
            Next km
            For m = 1 To 8
                kk = NNelem(k, m)
                ' Node m is sampled at Gauss coordinates of ±0.7746 or 0 rather than at its own
                ' position; e.g. node 3, the (+1, -1) corner, is sampled at (0.7746, -0.7746).
                Select Case m
                    Case 1
                        xp = PosGaus(1)
                        yp = PosGaus(1)
                    Case 2
                        xp = 0.0
                        yp = PosGaus(1)
                    Case 3
                        xp = PosGaus(3)
                        yp = PosGaus(1)
                    Case 4
                        xp = PosGaus(3)
                        yp = 0.0
                    Case 5
                        xp = PosGaus(3)
                        yp = PosGaus(3)
                    Case 6
                        xp = 0.0
                        yp = PosGaus(3)
                    Case 7
                        xp = PosGaus(1)
                        yp = PosGaus(3)
                    Case 8
                        xp = PosGaus(1)
                        yp = 0.0
                End Select
                ShapeFunc(xp, yp)
                ' The coordinate terms below use the node's own XE(m) and YE(m), not the sample
                ' point written to XG and YG.
                JacobElem(k, punch, dj)
                rmx = 0.0
                rmy = 0.0
                For j = 1 To 8
                    rmx = rmx + dph(j) * Dx(j)
                    rmy = rmy + dph(j) * Dy(j)
                Next j
                ' τx = ∂φ/∂x - (y - YG) and τy = ∂φ/∂y + (x - XG) are summed per global node; nps
                ' counts the contributions, e.g. a midside node shared by two elements gets 2.
                TauX(kk) = TauX(kk) + rmx - (YE(m) - YGS)
                TauY(kk) = TauY(kk) + rmy + XE(m) - XGS
                nps(kk) = nps(kk) + 1
            Next m
            If i < 99 Then    '100ループ毎に DoEvents 実行
                i = i + 1
            Else
                Application.DoEvents()
                i = 0
            End If
        Next k
        '    剪断応力計算
        tmax = 0
        For j = 1 To Npoint
            ' Averaging step: e.g. a corner node shared by four elements has its sums divided by
            ' 4.
            rmx = TauX(j) / nps(j)
            rmy = TauY(j) / nps(j)
            TauX(j) = rmx
            TauY(j) = rmy
            Tau(j) = System.Math.Sqrt(rmx * rmx + rmy * rmy)
            ' The strict > keeps the first node when several share the maximum.
            If Tau(j) > tmax Then
                Ktau = j
                tmax = Tau(j)
            End If
        Next j
        ' ＜捩り断面係数の算定＞  2008/03/09 追加
        Zp = RK / tmax

    End Sub

    ''' <summary>
    ''' Needs Area, the centroid, RIx and RIy from CalcExe1 and KPsurf from CalcExe2.
    ''' </summary>
    Private Sub CalcShear()
        '＜剪断係数計算処理＞

        Dim i, count As Integer                     ' 作業用
        Dim xsmen, ysmen As Single           ' 積分結果
        Dim rlsx, rlsy As Single                ' 断面の最小長さ
        '   Ｘ及びY軸と平行な断面の最小長さの算定
        Call NSecLength(rlsx, rlsy)
        '   被積分項は、要素毎における剪断応力の評価
        count = 0
        xsmen = 0
        ysmen = 0
        For i = 1 To Nelem
            Call ElemShear(i, xsmen, ysmen)
            If count < 99 Then    '100ループ毎に DoEvents 実行
                count = count + 1
            Else
                Application.DoEvents()
                count = 0
            End If
        Next i
        ' Coefficient A·Q/(b·I), where Q is xsmen (the first moment of the part with x < XGS) and
        ' b is the chord length; values under 1.1 are raised to 1.1, and -1 marks an odd crossing
        ' count, which ResFile2U prints as Error.
        If rlsx > 0 Then
            Csx = Area * xsmen / (rlsx * RIy)
            If Csx < 1.1 Then
                Csx = 1.1
            End If
        Else
            Csx = -1
        End If
        If rlsy > 0 Then
            Csy = Area * ysmen / (rlsy * RIx)
            If Csy < 1.1 Then
                Csy = 1.1
            End If
        Else
            Csy = -1
        End If
    End Sub

    ''' <summary>
    ''' Adds each element's 3 x 3 Gauss contributions straight into Area and into the caller's
    ''' accumulators, so the caller must zero them beforehand.
    ''' </summary>
    Private Sub ElemCalc(ByVal ie As Integer, ByRef rmx As Single, ByRef rmy As Single)
        ' ２D要素単位での計算処理 断面積及び断面１次モーメント積分計算
        ' 2006/11/03 VB.NET ２次元捩り関数解析プログラムより
        ' [変数]
        '   ie:実行要素コード
        '   rmx & rmy : X & Y 軸回りの断面１次モーメント積分
        ' [局所変数]
        '  m : 節点カウンタ
        '  kj: ガウス点のカウンタ
        '  kx & ky: ガウス第１項及び第２項目のカウンタ
        Dim kj, kx, ky As Integer    ' 作業用
        Dim m As Integer             ' 作業用
        Dim cx, cy, dj As Single ' 作業用
        Dim gk As Single        ' 作業用
        '   要素節点の読み込み
        For m = 1 To 8
            kj = NNelem(ie, m)
            XE(m) = X(kj)
            YE(m) = Y(kj)
        Next m
        '   初期化処理
        kj = 0
        '   ガウス積分処理
        For kx = 1 To Ngaus
            cx = PosGaus(kx)
            For ky = 1 To Ngaus
                cy = PosGaus(ky)
                kj = kj + 1
                ShapeFunc(cx, cy)
                JacobElem(ie, kj, dj)
                ' gk is the area weight of the point, the Jacobian determinant times the two 1D
                ' weights; summing gk over the element gives its area.
                gk = dj * WeightG(kx) * WeightG(ky)
                Area = Area + gk
                ' Uses the XG and YG that JacobElem set for the same kj, so JacobElem must run
                ' right after ShapeFunc.
                rmx = rmx + gk * YG(kj)  '  YG(kj)　点の位置座標　に重みづけ
                rmy = rmy + gk * XG(kj)
            Next ky
        Next kx
    End Sub


    ''' <summary>
    ''' Also tracks, across all elements, the nodes with the largest negative and positive offsets
    ''' from the centroid in y (NNbendx, YIx) and in x (NNbendy, XIy), which the bending section
    ''' moduli use.
    ''' </summary>
    Private Sub ElemCalc2(ByVal ie As Integer, ByRef vinert As Single)
        ' ２D要素単位での計算処理 断面２次モーメント計算
        ' 2006/11/03 VB.NET ２次元捩り関数解析プログラムより
        ' [変数]
        '   ie:実行要素コード
        '   vinert : 重心回りの断面極２次モーメント（累積加算）
        ' [局所変数]
        '  m : 節点カウンタ
        '  kj: ガウス点のカウンタ
        '  kx & ky: ガウス第１項及び第２項目のカウンタ
        Dim kj, kx, ky As Integer          ' 作業用
        Dim m As Integer                   ' 作業用
        Dim cx, cy, dj, gk, dwx, dwy, ch, ct As Single ' 作業用
        Dim rxx, ryx As Single             ' 作業用

        '  要素節点の読み込みと曲げ断面係数算定節点の検索
        For m = 1 To 8
            kj = NNelem(ie, m)
            XE(m) = X(kj)
            YE(m) = Y(kj)
            ch = XE(m) - XGS
            ct = YE(m) - YGS
            ' Because the limits start at 0, only nodes strictly below or above the centroid are
            ' recorded.
            If ct < YIx(1) Then
                NNbendx(1) = kj
                YIx(1) = ct
            ElseIf (ct > YIx(2)) Then
                NNbendx(2) = kj
                YIx(2) = ct
            End If
            If (ch < XIy(1)) Then
                NNbendy(1) = kj
                XIy(1) = ch
            ElseIf (ch > XIy(2)) Then
                NNbendy(2) = kj
                XIy(2) = ch
            End If
        Next m
        '   初期化処理
        kj = 0
        '   ガウス積分処理
        For kx = 1 To Ngaus
            cx = PosGaus(kx)
            For ky = 1 To Ngaus
                cy = PosGaus(ky)
                kj = kj + 1
                ShapeFunc(cx, cy)
                JacobElem(ie, kj, dj)
                gk = dj * WeightG(kx) * WeightG(ky)
                dwx = XG(kj) - XGS
                dwy = YG(kj) - YGS
                rxx = dwx * dwx
                ryx = dwy * dwy
                ' Second moments about the centroidal axes: RIx integrates (y - YGS)² and RIy
                ' integrates (x - XGS)²; their sum goes to the polar moment.
                RIx = RIx + gk * ryx
                RIy = RIy + gk * rxx
                vinert = vinert + gk * (rxx + ryx)
            Next ky
        Next kx
    End Sub

    ''' <summary>
    ''' Integrates |∇φ + (-(y - YG), x - XG)|² over the element, the same stress combination
    ''' CalcExe3 uses, and adds the result to RK.
    ''' </summary>
    Private Sub ElemCalc3(ByVal ie As Integer)
        '******************************************************
        '*   サンブナンの捩り定数の計算処理                *
        '*   要素数Nelem,節点コードNNelem,                *
        '*   節点座標XE,YE,荷重ベクトルTf(解)を用いる     *
        '******************************************************
        ' [局所変数]
        '   m          : 要素節点数
        '   kj         : 節点コード
        '   dph(8)     : 要素節点でのファイ値
        '   kx,ky      : ガウス第１，２項目のカウンタ
        '   cx,cy      : ガウス積分のためのS,T直交座標パラメータ
        '   dj         : ヤコビアン　面積
        '   gk	       : ガウス項目（第一項*重み付け*第二項）

        Dim m, kj As Integer     ' 作業用
        Dim rmx, rmy As Single        ' 作業用
        Dim kk, kx, ky As Integer      ' 作業用
        Dim cx, cy, gk, dj, xt, yt As Single
        Dim dph(8) As Single
        '   要素節点の読み込み
        For m = 1 To 8
            kj = NNelem(ie, m)
            XE(m) = X(kj)
            YE(m) = Y(kj)
            dph(m) = Tf(Kcomp(kj))
        Next m
        '   初期化処理
        kk = 0
        For kx = 1 To Ngaus
            cx = PosGaus(kx)
            For ky = 1 To Ngaus
                cy = PosGaus(ky)
                kk = kk + 1
                ShapeFunc(cx, cy)
                JacobElem(ie, kk, dj)
                gk = dj * WeightG(kx) * WeightG(ky)
                xt = XG(kk) - XGS
                yt = YG(kk) - YGS
                rmx = 0.0
                rmy = 0.0
                For m = 1 To 8
                    rmx = rmx + Dx(m) * dph(m)
                    rmy = rmy + Dy(m) * dph(m)
                Next m
                ' E.g. a point at (XGS, YGS + 1) with zero gradient gives (rmx, rmy) = (-1, 0) and
                ' adds 1·gk.
                rmx = rmx - yt
                rmy = rmy + xt
                RK = RK + (rmx * rmx + rmy * rmy) * gk
            Next ky
        Next kx
    End Sub

    ''' <summary>
    ''' Forms the 8 x 8 Laplace-type element matrix ∫(∂Ni/∂x ∂Nj/∂x + ∂Ni/∂y ∂Nj/∂y) and the vector
    ''' ∫2Ni, then records each local unknown's global row in NPrefer for Store.
    ''' </summary>
    Private Sub ElemMatrix(ByVal ie As Integer)
        ' ＜１要素に関わる剛性マトリックスの計算処理＞
        ' ①サブルーチン名・・・ElemMatrix
        ' ②作成日・・・２００６年１１月３日
        ' ⑤処理概要
        '   有限要素法に関する剛性マトリックスの計算処理を行う
        '   サブルーチン　熱伝導解析の考え方を参考に作成する
        '   積分点数：Ngaus=3：ガウス３点積分
        ' ⑧主な変数
        ' [外部変数]
        '   ie	        : 要素コード
        ' [局所変数]
        '   m          : 要素節点数
        '   kj         : 節点コード
        '   kx,ky      : ガウス第１，２項目のカウンタ
        '   igp        : 要素の剛性マトリックスの配置位置カウンタ
        '   cx,cy      : ガウス積分のためのS,T直交座標パラメータ
        '   dj         : ヤコビアン　面積
        '   gk	       : ガウス項目（第一項*重み付け*第二項）
        Dim m, kj, i, j As Integer     ' 作業用
        Dim kx, ky, kk, igp, kp, lp As Integer
        Dim cx, cy, gk, dj As Single         ' 作業用
        '   要素節点の読み込み
        For m = 1 To 8
            kj = NNelem(ie, m)
            XE(m) = X(kj)
            YE(m) = Y(kj)
        Next m
        '   初期化処理
        For j = 1 To Nvar
            ' Only the upper triangle i >= j is cleared and filled; Store reads only that part,
            ' since the matrix is symmetric.
            For i = j To Nvar
                Ek(j, i) = 0
            Next i
            Ef(j) = 0
        Next j
        kk = 0
        For kx = 1 To Ngaus
            cx = PosGaus(kx)
            For ky = 1 To Ngaus
                cy = PosGaus(ky)
                kk = kk + 1
                ShapeFunc(cx, cy)
                JacobElem(ie, kk, dj)
                gk = dj * WeightG(kx) * WeightG(ky)
                For j = 1 To Nvar
                    For i = j To Nvar
                        Ek(j, i) = Ek(j, i) + (Dx(j) * Dx(i) + Dy(j) * Dy(i)) * gk
                    Next i
                    Ef(j) = Ef(j) + 2 * Shape(j) * gk
                Next j
            Next ky
        Next kx
        '   要素節点自由度の全体番号（NPrefer）の設定
        igp = 0
        For i = 1 To 8
            kp = NNelem(ie, i)
            ' With Ndim = 1 this reduces to lp = Kcomp(kp), the node's equation index.
            lp = Ndim * (Kcomp(kp) - 1)
            For j = 1 To Ndim
                igp = igp + 1
                lp = lp + 1
                NPrefer(igp) = lp
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Sums the area weight times the distance to x = XGS over Gauss points with x &lt; XGS, and
    ''' the distance to y = YGS over points with y &lt; YGS; the totals are the first moments Q that
    ''' CalcShear uses.
    ''' </summary>
    Private Sub ElemShear(ByVal ie As Integer, ByRef amsx As Single, ByRef amsy As Single)
        '***********************************************
        '*   要素毎の剪断断面定数を求める           *
        '***********************************************

        ' [局所変数]
        '  m : 節点カウンタ
        '  kj: ガウス点のカウンタ
        '  kx & ky: ガウス第１項及び第２項目のカウンタ

        Dim kj, kx, ky As Integer    ' 作業用
        Dim m As Integer             ' 作業用
        Dim dj, cx, cy As Single ' 作業用
        Dim gk As Single        ' 作業用
        '   要素節点の読み込み
        For m = 1 To 8
            kj = NNelem(ie, m)
            XE(m) = X(kj)
            YE(m) = Y(kj)
        Next m
        '   初期化処理
        kj = 0
        '   ガウス積分処理
        For kx = 1 To Ngaus
            cx = PosGaus(kx)
            For ky = 1 To Ngaus
                cy = PosGaus(ky)
                kj = kj + 1
                ShapeFunc(cx, cy)
                JacobElem(ie, kj, dj)
                gk = dj * WeightG(kx) * WeightG(ky)
                ' Points exactly on a centroid line are skipped, and they would add zero anyway.
                If XG(kj) < XGS Then
                    amsx = amsx + gk * (XGS - XG(kj))
                End If
                If YG(kj) < YGS Then
                    amsy = amsy + gk * (YGS - YG(kj))
                End If
            Next ky
        Next kx
    End Sub

    ''' <summary>
    ''' For each outer edge, integrates ((x - XG)·dx/dσ + (y - YG)·dy/dσ)·Ni with 3 Gauss points
    ''' along the 3-node edge and adds it to the global right-hand side; in the shown flow this is
    ''' what fills Tf before solving.
    ''' </summary>
    Private Sub HLoadSet()
        '   外表面の境界項を全体荷重ベクトルに加算

        Dim WD1, WD2, WD3, XB, YB As Single
        Dim i, j, k, ke, kj, km As Integer
        Dim RD As Single

        For k = 1 To Nsurf
            For j = 1 To 3
                ke = KPsurf(k, j)
                ' Reuses slots 1–3 of XE and YE for the edge's three nodes, overwriting the
                ' element data; SideJacob reads exactly these slots.
                XE(j) = X(ke)
                YE(j) = Y(ke)
            Next j
            For kj = 1 To Ngaus
                SideJacob(kj, WD1, WD2, WD3, XB, YB)
                For i = 1 To 3
                    km = Kcomp(KPsurf(k, i))
                    RD = Shape(i) * WD3
                    ' WD3 is the Gauss weight only; the edge-length factor enters through the
                    ' unnormalised tangent WD1, WD2.
                    Tf(km) = Tf(km) + ((XB - XGS) * WD1 + (YB - YGS) * WD2) * RD
                Next i
            Next kj
        Next k

    End Sub

    ''' <summary>
    ''' Must run after Npoint is known and before Tk is sized, because Nall = Ndim·Npoint sets the
    ''' system size.
    ''' </summary>
    Private Sub InitialSet1()
        '   各変数の初期設定処理　捩り関数に特化した変動項目を設定

        '   Ndim，Ngaus，Nvar，Nallは、共通モジュールの変数

        Ndim = 1                        ' 節点当たりの自由度数
        Ngaus = 3                       ' ガウス点数（３点に設定）
        Nvar = 8                        ' 要素節点数
        Nall = Ndim * Npoint            ' 節点自由度の合計

        ReDim NPrefer(Nvar)     ' 節点自由度配列　利用
        ReDim Ek(Nvar, Nvar)    ' 要素剛性行列
        ReDim Tf(Nall)          ' 荷重ベクトル
        '   ガウス積分に関する　位置と重み付け係数の設定
        PosGaus(3) = 0.7745967
        PosGaus(1) = -PosGaus(3)
        PosGaus(2) = 0.0
        WeightG(1) = 0.5555556
        WeightG(3) = WeightG(1)
        WeightG(2) = 0.8888889
    End Sub

    ''' <summary>
    ''' Requires ShapeFunc for the same point and XE, YE for the element; it writes the physical
    ''' point into XG(kg) and YG(kg), returns det J in dj, and converts the local derivatives into x
    ''' and y derivatives in Dx and Dy.
    ''' </summary>
    Private Sub JacobElem(ByVal ie As Integer, ByVal kg As Integer, ByRef dj As Single)

        ' ＜ヤコビアン（Jacobian）のマトリックス要素計算処理＞
        ' ①サブルーチン名・・・JacobElem
        ' ②作成日・・・２００６年　１１月　３日
        ' ⑤処理概要
        '   Jacobian（ヤコビアン）のマトリックス要素計算を行う
        '   変換式は、
        '     dx/ds=Σ dNi/ds * xi
        '     dx/dt=Σ dNi/dt * xi
        '     dy/ds=Σ dNi/ds * yi
        '     dy/dt=Σ dNi/dt * yi
        ' ⑧主な変数
        ' [外部変数]
        '   ie         : 要素コード
        '   kg         : 要素内のガウス点のカウンタ
        ' [内部変数]
        '   m          : 要素カウンタ
        '   drx1,.,..2 : 計算値

        Dim m As Integer
        Dim dxds, dyds, dxdt, dydt As Single   ' 一時作業用他
        Dim drx1, drx2, dry1, dry2 As Single ' 作業用
        '  ガウス点の座標の計算
        XG(kg) = 0
        YG(kg) = 0
        For m = 1 To 8
            XG(kg) = XG(kg) + XE(m) * Shape(m)
            YG(kg) = YG(kg) + YE(m) * Shape(m)
        Next m
        dxds = 0.0
        dyds = 0.0
        dxdt = 0.0
        dydt = 0.0
        For m = 1 To 8
            dxds = dxds + Ds(m) * XE(m)
            dyds = dyds + Ds(m) * YE(m)
            dxdt = dxdt + Dt(m) * XE(m)
            dydt = dydt + Dt(m) * YE(m)
        Next m

        '   ヤコビアン面積
        dj = dxds * dydt - dyds * dxdt
        ' A zero or negative determinant, e.g. from nodes listed clockwise or a folded element,
        ' shows a message, and End then terminates the whole application.
        If dj <= 0 Then
            MsgBox("要素" & LTrim(Str(ie)) & "（ガウス点" & LTrim(Str(kg)) & "）でヤコビアン面積が負か０になりました。", vbOKOnly, "計算実行エラー")
            End
        End If
        '   逆行列J * d(ベクトルNi)/ d(s,t)
        drx1 = dydt / dj
        drx2 = -dyds / dj
        dry1 = -dxdt / dj
        dry2 = dxds / dj
        '   微分処理  d(ベクトル)/ d(s,t) → d(ベクトル)/ d(x,y)
        For m = 1 To 8
            Dx(m) = (drx1 * Ds(m) + drx2 * Dt(m))
            Dy(m) = (dry1 * Ds(m) + dry2 * Dt(m))
        Next m
    End Sub

    ''' <summary>
    ''' Collects the points where the outer boundary crosses the vertical line x = XGS (their y
    ''' values go in xsec) and the horizontal line y = YGS (their x values go in ysec), sorts them,
    ''' and turns the pairs into material chord lengths through SecLength.
    ''' </summary>
    Private Sub NSecLength(ByRef rlsx As Single, ByRef rlsy As Single)
        '***************************************************
        '*   剪断断面定数を求める際に必要な最小断面長さ     *
        '***************************************************

        ' 外部変数　
        ' 　NSurf    　:外表面数
        ' 　XGS,YGS　     :断面の重心位置のx、y座標
        ' 内部変数　
        ' 　i,j	     :節点カウンタ
        ' 　nse,mse　:X，Y軸貫通線と対象外表面の交点の数　カウンタ
        ' 　kp(3)　       :繰返し分の３節点の節点コード
        ' 　xp(3),yp(3)	 :kp(3)に対する座標値
        ' 　xsec(*),ysec(*)　: 断面節点格納配列
        ' 　rs3　: 断面積から求めた長さの上限

        Dim i, j, nse, mse As Integer   ' 作業用
        Dim sx1, sx2, sx1a, sy1, sy2 As Single
        Dim sy1a, rs3 As Single
        Dim kp(3), nxp(Npoint), nyp(Npoint) As Integer
        Dim xp(3), yp(3), xsec(40), ysec(40) As Single

        nse = 0
        mse = 0
        '   重心位置のx座標とx方向外表面の座標値の大小関係の検定
        '       対象条件は　(x-XG)*(xx-XG)<=0とする
        '       但し、次の時はケース分けを行う
        '       (１)x-XG=0 & 　xx-XG=0
        '       (２)x-XG=0 & 　xx-XG<>0
        '       (３)x-XG<>0 & 　xx-XG<>0
        For j = 1 To Nsurf
            kp(1) = KPsurf(j, 1)
            xp(1) = X(kp(1))
            yp(1) = Y(kp(1))
            ' Each 3-node boundary edge is handled as two straight pieces, node 1 to 2 and then 2
            ' to 3, with the start point advanced at the end of the loop.
            For i = 2 To 3
                kp(i) = KPsurf(j, i)
                xp(i) = X(kp(i))
                yp(i) = Y(kp(i))
                sx1 = xp(1) - XGS
                sx2 = xp(i) - XGS

                ' A sign change or a zero in the offsets means this piece reaches the line.
                If sx1 * sx2 <= 0 Then
                    If (sx1 <> 0) And (sx2 <> 0) Then
                        nse = nse + 1
                        sx1 = System.Math.Abs(sx1)
                        sx2 = System.Math.Abs(sx2)
                        sx1a = System.Math.Abs(xp(i) - xp(1))
                        '   辺と重心を通るY軸に平行な線との交点のy座標（線形補間）
                        xsec(nse) = (sx2 * yp(1) + sx1 * yp(i)) / sx1a
                    Else
                        ' A node lying exactly on the line ends two pieces or two edges, but the
                        ' nxp flag lets it be recorded only once.
                        If ((sx1 = 0) And (nxp(kp(1)) = 0)) Then
                            nxp(kp(1)) = 1
                            nse = nse + 1
                            xsec(nse) = yp(1)
                        End If
                        If ((sx2 = 0) And (nxp(kp(i)) = 0)) Then
                            nxp(kp(i)) = 1
                            nse = nse + 1
                            xsec(nse) = yp(i)
                        End If
                    End If
                End If

                sy1 = yp(1) - YGS
                sy2 = yp(i) - YGS
                If sy1 * sy2 <= 0 Then
                    If (sy1 <> 0) And (sy2 <> 0) Then
                        mse = mse + 1
                        sy1 = System.Math.Abs(sy1)
                        sy2 = System.Math.Abs(sy2)
                        sy1a = System.Math.Abs(yp(i) - yp(1))
                        ysec(mse) = (sy2 * xp(1) + sy1 * xp(i)) / sy1a
                    Else
                        If ((sy1 = 0) And (nyp(kp(1)) = 0)) Then
                            nyp(kp(1)) = 1
                            mse = mse + 1
                            ysec(mse) = xp(1)
                        End If
                        If ((sy2 = 0) And (nyp(kp(i)) = 0)) Then
                            nyp(kp(i)) = 1
                            mse = mse + 1
                            ysec(mse) = xp(i)
                        End If
                    End If
                End If

                '   次の区間の始点に移る
                If (i < 3) Then
                    kp(1) = kp(i)
                    xp(1) = xp(i)
                    yp(1) = yp(i)
                End If
            Next i
        Next j

        '   断面節点の並び替え処理
        Call Sorting(nse, xsec)
        '　　断面の長さ
        Call SecLength(nse, rlsx, xsec)
        ' The chord length is capped at 1.5 times the mean height Area / (x extent); e.g. Area 20
        ' over an x extent of 10 caps it at 3.
        rs3 = 1.5 * Area / (XaxisMax - XaxisMin)
        If rs3 < rlsx Then
            rlsx = rs3
        End If

        ' 以降、Y軸についても同様の処理と計算
        Call Sorting(mse, ysec)
        Call SecLength(mse, rlsy, ysec)
        rs3 = 1.5 * Area / (YaxisMax - YaxisMin)
        If rs3 < rlsy Then
            rlsy = rs3
        End If

    End Sub

    ''' <summary>
    ''' Creates the output writer on path Fy and writes the header and band width; SwK stays open
    ''' for ResFile2U, ResFile3U and the Load handler, which closes it.
    ''' </summary>
    Private Sub ResFile1U()

        '２Ｄ捩り解析結果ファイル出力　その１
        ' Date    : 2006/11/03

        Dim sw As String                ' 出力文字列　作業用バッファ

        SwK = New System.IO.StreamWriter(Fy)

        SwK.WriteLine("＜＜２次元捩り解析の計算結果＞＞")
        SwK.WriteLine(Title)
        sw = "［入力データファイル］," & Fm
        SwK.WriteLine(sw)
        SwK.WriteLine("-----------------------------------------------")
        SwK.WriteLine("＊＊＊ 計算結果 ＊＊＊")
        sw = "バンド幅," & Str(Mband)
        SwK.WriteLine(sw)
        SwK.WriteLine("----------------------------------------------")

    End Sub

    ''' <summary>
    ''' Writes the centroid, area, inertias and moduli, then scales the unit-twist stresses by
    ''' TMoment / RK into shear stresses per node, recording in StMax the signed value with the
    ''' largest magnitude for each component.
    ''' </summary>
    Private Sub ResFile2U()

        Dim sw As String                ' 出力文字列　作業用バッファ

        Dim i, j, kb As Integer
        Dim hosei, zayp, cssn As Single
        Dim sizz(3) As Single
        '   ＜断面定数＞
        SwK.WriteLine("＊＊ 断面定数 ＊＊")
        sw = "重心位置のX、Y座標," & Str(XGS) & "," & Str(YGS)
        SwK.WriteLine(sw)
        sw = "断面積," & Str(Area)
        SwK.WriteLine(sw)
        sw = "重心原点X軸回り2次モーメント," & Str(RIx)
        SwK.WriteLine(sw)
        sw = "重心原点Y軸回り2次モーメント," & Str(RIy)
        SwK.WriteLine(sw)
        kb = NNbendx(1)
        ' The moduli are recomputed from the node coordinates picked in ElemCalc2, and hosei is
        ' the distance from the centroid; e.g. YGS 5 and Y 1 give 4.
        hosei = YGS - Y(kb)
        zayp = RIx / hosei
        sw = "X軸回り曲げ断面係数(X軸右側）," & Str(zayp)
        SwK.WriteLine(sw)
        sw = "上記対象点のX、Y座標," & Str(X(kb)) & "," & Str(Y(kb))
        SwK.WriteLine(sw)
        kb = NNbendx(2)
        hosei = Y(kb) - YGS

        zayp = RIx / hosei
        sw = "X軸回り曲げ断面係数(X軸左側）," & Str(zayp)
        SwK.WriteLine(sw)
        sw = "上記対象点のX、Y座標," & Str(X(kb)) & "," & Str(Y(kb))
        SwK.WriteLine(sw)
        kb = NNbendy(2)
        hosei = X(kb) - XGS
        zayp = RIy / hosei
        sw = "Y軸回り曲げ断面係数(Y軸右側）," & Str(zayp)
        SwK.WriteLine(sw)
        sw = "上記対象点のX、Y座標," & Str(X(kb)) & "," & Str(Y(kb))
        SwK.WriteLine(sw)
        kb = NNbendy(1)
        hosei = XGS - X(kb)
        zayp = RIy / hosei
        sw = "Y軸回り曲げ断面係数(Y軸左側）," & Str(zayp)
        SwK.WriteLine(sw)
        sw = "上記対象点のX、Y座標," & Str(X(kb)) & "," & Str(Y(kb))
        SwK.WriteLine(sw)
        '
        If Csx > 0 Then
            sw = "X軸方向剪断係数," & Str(Csx)
            SwK.WriteLine(sw)
        Else
            sw = "X軸方向剪断係数,Error"
            SwK.WriteLine(sw)
        End If
        If Csy > 0 Then
            sw = "Y軸方向剪断係数," & Str(Csy)
            SwK.WriteLine(sw)
        Else
            sw = "Y軸方向剪断係数,Error"
            SwK.WriteLine(sw)
        End If
        sw = "回転半径," & Str(Rrev)
        SwK.WriteLine(sw)
        sw = "サンブナンの捩り定数," & Str(RK)
        SwK.WriteLine(sw)
        sw = "捩り断面係数, " & Str(Zp)
        SwK.WriteLine(sw)

        sw = "上記対象点のX、Y座標," & Str(X(Ktau)) & "," & Str(Y(Ktau))
        SwK.WriteLine(sw)
        SwK.WriteLine("----------------------------------------------")
        '   単位長さ当たりの捩れ角の計算
        zayp = 57.295773F * TMoment / (Gshear * RK)
        sw = "軸の単位長さ当たりの捩れ角（°）," & Str(zayp)
        SwK.WriteLine(sw)
        SwK.WriteLine("＊＊ 剪断応力 ＊＊")
        SwK.WriteLine("＜節点番号、τx、τy、τmax＞")

        cssn = TMoment / RK
        For i = 1 To Npoint
            sw = Str(i)
            sizz(1) = cssn * TauX(i)
            sizz(2) = cssn * TauY(i)
            sizz(3) = cssn * Tau(i)
            For j = 1 To 3
                sw = sw & ",  " & Str(sizz(j))
                ' StMax starts at 0, so a component is recorded only when some node has a non-zero
                ' value; ties keep the earlier node.
                If System.Math.Abs(sizz(j)) > System.Math.Abs(StMax(j)) Then
                    StMax(j) = sizz(j)
                    KStMax(j) = i
                End If
            Next j
            SwK.WriteLine(sw)
        Next i
    End Sub

    ''' <summary>
    ''' Prints the maxima that ResFile2U gathered, so it must run after it, and builds the same
    ''' lines into CalcRes for the final message box.
    ''' </summary>
    Private Sub ResFile3U()
        ' 最大値の出力
        Dim sw, all As String           ' 出力文字列　作業用バッファ
        Dim i As Integer  ' 作業用
        Dim StMaxT(3) As String
        all = "-------------------------------------------------------"
        SwK.WriteLine(all)
        SwK.WriteLine("＜最大値データ＞")
        sw = "注）絶対値の最大。"
        SwK.WriteLine(sw)
        CalcRes = "＜最大値データ＞" & Cr & sw
        sw = "変数項目、  最大値、        節点番号"
        SwK.WriteLine(sw)
        CalcRes = CalcRes & Cr & sw
        StMaxT(1) = "τx"
        StMaxT(2) = "τy"
        StMaxT(3) = "τmax"
        For i = 1 To 3
            sw = StMaxT(i) & ",  "
            ' Pads with spaces up to columns 10 and 30; e.g. "τx,  " is 5 characters long, so 5
            ' spaces follow before the value.
            sw = sw & Space(10 - Len(sw)) & Str(StMax(i)) & ",  "
            sw = sw & Space(30 - Len(sw)) & Str(KStMax(i))
            SwK.WriteLine(sw)
            CalcRes = CalcRes & Cr & sw
        Next i
    End Sub

    ''' <summary>
    ''' Exchange sort, ascending, over indexes 1 to nb; an nb of 0 or 1 leaves the array unchanged.
    ''' </summary>
    Private Sub Sorting(ByVal nb As Integer, ByRef buf1() As Single)
        '***********************************************
        '*   断面節点の並び替え処理                    *
        '***********************************************

        '   nb:節点数
        '   buf1:並び替える配列
        Dim i, j As Integer  ' 作業用
        Dim W As Single    ' 作業用
        For i = 1 To nb - 1
            For j = i + 1 To nb
                If buf1(j) < buf1(i) Then
                    W = buf1(i)
                    buf1(i) = buf1(j)
                    buf1(j) = W
                End If
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' After sorting, the crossings alternate between entry and exit, so consecutive pairs bound
    ''' material; e.g. 0, 2, 5, 9 gives (2 - 0) + (9 - 5) = 6.
    ''' </summary>
    Private Sub SecLength(ByVal nb As Integer, ByRef rls As Single, ByVal buf1() As Single)
        '***********************************************
        '*   断面の長さの計算                          *
        '***********************************************
        '   nb     : 節点数
        '   buf1() : 並び替え済みの交点座標
        '   交点数が奇数の場合は -1 とする

        Dim i As Integer             ' 作業用
        rls = 0
        ' 偶数判定
        If nb Mod 2 = 0 Then
            For i = 1 To nb - 1 Step 2
                rls = rls + (buf1(i + 1) - buf1(i))
            Next i
        Else
            rls = -1
        End If
    End Sub

    ''' <summary>
    ''' 8-node serendipity functions with corners 1, 3, 5 and 7 at (-1,-1), (1,-1), (1,1) and (-1,1)
    ''' and midsides 2, 4, 6 and 8 between them; each Ni is 1 at its own node and 0 at the others.
    ''' </summary>
    Private Sub ShapeFunc(ByVal s As Single, ByVal t As Single)
        ' ＜形状関数(Shape) & 微分処理を計算する＞
        ' ②作成日・・・２００６年　１１月　３日
        ' ⑤処理概要
        '   ８節点要素の形状関数(Shape)とその局所座標系での微分を計算する。

        ' ⑧主な変数
        ' [外部変数]
        '   s,t	        : ガウス点のｓ軸上値とｔ軸上値
        ' [内部変数]
        '   s2,t2,x1,...,x6  : s,tの項
        Dim s2, t2, x1, x2, x3, x4, x5, x6 As Single

        s2 = s * 2
        t2 = t * 2
        x1 = s * s
        x2 = t * t
        x3 = s * t
        x4 = x1 * t
        x5 = s * x2
        x6 = x3 * 2
        '
        '   形状関数(Shape)
        '
        Shape(1) = (-1 + x3 + x1 + x2 - x4 - x5) / 4
        Shape(2) = (1 - t - x1 + x4) / 2
        Shape(3) = (-1 - x3 + x1 + x2 - x4 + x5) / 4
        Shape(4) = (1 + s - x2 - x5) / 2
        Shape(5) = (-1 + x3 + x1 + x2 + x4 + x5) / 4
        Shape(6) = (1 + t - x1 - x4) / 2
        Shape(7) = (-1 - x3 + x1 + x2 + x4 - x5) / 4
        Shape(8) = (1 - s - x2 + x5) / 2
        '
        '   局所座標系での微分
        '
        Ds(1) = (t + s2 - x6 - x2) / 4
        Ds(2) = -s + x3
        Ds(3) = (-t + s2 - x6 + x2) / 4
        Ds(4) = (1 - x2) / 2
        Ds(5) = (t + s2 + x6 + x2) / 4
        Ds(6) = -s - x3
        Ds(7) = (-t + s2 + x6 - x2) / 4
        Ds(8) = (-1 + x2) / 2

        Dt(1) = (s + t2 - x1 - x6) / 4
        Dt(2) = (-1 + x1) / 2
        Dt(3) = (-s + t2 - x1 + x6) / 4
        Dt(4) = -t - x3
        Dt(5) = (s + t2 + x1 + x6) / 4
        Dt(6) = (1 - x1) / 2
        Dt(7) = (-s + t2 + x1 - x6) / 4
        Dt(8) = -t + x3

    End Sub

    ''' <summary>
    ''' Quadratic 3-node edge interpolation at Gauss point ig, with nodes at σ = -1, 0 and 1;
    ''' returns the point (xb, yb), the tangent (b1, b2) = (dx/dσ, dy/dσ) and the weight b3,
    ''' overwriting slots 1–3 of Shape and Ds.
    ''' </summary>
    Private Sub SideJacob(ByVal ig As Integer, ByRef b1 As Single, ByRef b2 As Single, ByRef b3 As Single, ByRef xb As Single, ByRef yb As Single)
        ' ＜辺上のヤコビアン(Jacobian)を計算する＞
        ' ⑤処理概要
        '   辺上の形状関数、ガウス点の座標及び接線方向の微分を計算する。

        ' ⑧主な変数
        ' [内部変数]
        '   sig	        : ガウス点の位置

        Dim k As Integer
        Dim sig, sig2, x1 As Single

        sig = PosGaus(ig)
        sig2 = sig * 2
        x1 = sig * sig
        Shape(1) = (-sig + x1) / 2
        Shape(2) = 1 - x1
        Shape(3) = (sig + x1) / 2
        '   局所座標系での微分
        Ds(1) = (-1 + sig2) / 2
        Ds(2) = -sig2
        Ds(3) = (1 + sig2) / 2

        '   xb,yb計算
        '   b1,b2,b3計算
        xb = 0
        yb = 0
        b1 = 0
        b2 = 0
        For k = 1 To 3
            xb = xb + XE(k) * Shape(k)
            yb = yb + YE(k) * Shape(k)
            b1 = b1 + Ds(k) * XE(k)
            b2 = b2 + Ds(k) * YE(k)
        Next k
        b3 = WeightG(ig)

    End Sub

    ''' <summary>
    ''' Banded Gaussian elimination on the upper band: each pivot row's off-diagonals are divided by
    ''' the pivot into Ua, Tf(i) is divided too, and the rows below within the band then subtract
    ''' the pivot row; the pivot row of Tk itself stays unscaled, which Solver2 relies on.
    ''' </summary>
    Private Sub Solver1(ByVal mb As Integer)
        '***********************************************
        '*   帯行列使用時の上三角化の処理          *
        '*   Nallは帯行列で表される全体自由度数		* 
        '*   Tk(Nall,mb),Tf(Nall)は連立一次方程式が		*
        '*    (K)*(f)=(r)という形で表されているとき*
        '*　　　　(K)=Tk(Nall,mb)		*
        '*	 ,		(r)=Tf(Nall)に対応している			*
        '*   Ua(mb)は作業用配列													*
        '***********************************************
        Dim i, j, k, ij, mm, mz, mj As Integer
        Dim sh As Single
        Dim buf As String
        Dim solve1 As String

        ' 進捗状況表示のためのコードを追加 2014/10/11
        Dim pic1 As System.Drawing.Graphics
        ' Draws a status line, holding the text TimCal returns in buf, into PictureBox1 before the
        ' long loop starts.
        pic1 = Me.PictureBox1.CreateGraphics()
        Dim fnt As System.Drawing.Font = New Font("ＭＳ ゴシック", 9)
        Dim mybrush As Brush = New SolidBrush(Color.Black)

        buf = ""
        solve1 = "ｿﾙﾊﾞｰ1 計算中   "
        TimCal(1, buf)
        solve1 = solve1 & buf

        pic1.Clear(Color.White)
        pic1.DrawString(solve1, fnt, mybrush, 1, 1)

        mj = 0
        For i = 1 To Nall - 1
            mm = mb
            ' Near the end the band is cut to the rows that exist; e.g. Nall 10, mb 4 and i 8 give
            ' mm 3.
            If i + mb - 1 > Nall Then
                mm = Nall - i + 1
            End If
            sh = Tk(i, 1)
            For j = 2 To mm
                Ua(j) = Tk(i, j) / sh
            Next j
            Tf(i) = Tf(i) / sh
            For k = 2 To mm
                sh = Tk(i, k)
                If sh <> 0 Then
                    ' By symmetry, Tk(i, k) is also the entry of row mz = i + k - 1 under the
                    ' pivot, and that row's band column for global column i + j - 1 is j - k + 1.
                    mz = k + i - 1
                    For j = k To mm
                        If Ua(j) <> 0 Then
                            ij = j - k + 1
                            Tk(mz, ij) = Tk(mz, ij) - sh * Ua(j)
                        End If
                    Next j
                    Tf(mz) = Tf(mz) - sh * Tf(i)
                End If
            Next k
            ' DoEvents runs every 1000 rows, so the window keeps responding during elimination.
            If mj < 999 Then    '1000ループ毎に DoEvents 実行
                mj = mj + 1
            Else
                Application.DoEvents()
                mj = 0
            End If
        Next i

        pic1.Dispose()
        fnt.Dispose()
        mybrush.Dispose()

    End Sub

   
    ''' <summary>
    ''' Back substitution from row Nall-1 upward; Tf(Nall) was already solved in CalcExe2.
    ''' </summary>
    Private Sub Solver2(ByVal mb As Integer)
        '***********************************************
        '*  帯行列使用時の上三角化後の後退代入処理		*
        '*   Nallは帯行列で表される全体自由度数		* 
        '*   Tk(Nall,mb),Tf(Nall)は連立一次方程式が		*
        '*    (K)*(f)=(r)という形で表されているとき*
        '*　　　　(K)=Tk(Nall,mb)		*
        '*	 ,		(r)=Tf(Nall)に対応している			*
        '***********************************************
        Dim i, j, m As Integer
        Dim sh As Single
        Dim buf, solve2 As String
        Dim k As Integer

        ' 進捗状況表示のためのコードを追加 2014/10/11   
        Dim pic1 As System.Drawing.Graphics
        pic1 = Me.PictureBox1.CreateGraphics()
        Dim fnt As System.Drawing.Font = New Font("ＭＳ ゴシック", 9)
        Dim mybrush As Brush = New SolidBrush(Color.Black)

        buf = ""
        solve2 = "ｿﾙﾊﾞｰ2 計算中   "
        TimCal(1, buf)
        solve2 = solve2 & buf

        pic1.Clear(Color.White)
        pic1.DrawString(solve2, fnt, mybrush, 1, 1)

        For i = Nall - 1 To 1 Step -1
            sh = 0
            m = mb
            If i + mb - 1 > Nall Then
                m = Nall - i + 1
            End If
            For j = 2 To m
                k = j + i - 1
                sh = sh + Tk(i, j) * Tf(k)
            Next j
            ' Solver1 scaled Tf(i) by the pivot but left row i of Tk unscaled, so the sum is
            ' divided by Tk(i, 1) here.
            Tf(i) = Tf(i) - sh / Tk(i, 1)
        Next i

        pic1.Dispose()
        fnt.Dispose()
        mybrush.Dispose()

    End Sub

    ''' <summary>
    ''' Adds the element matrix into the banded global matrix, using NPrefer for the global rows;
    ''' global entry (n1, n2) lives at column n2 - n1 + 1, which must not exceed Mband.
    ''' </summary>
    Private Sub Store(ByVal kind As Integer)
        '***********************************************
        '*                                             *
        '*          全体剛性マトリックスの作成処理     *
        '*                                             *
        '***********************************************

        '外部変数 
        '   Nvar                   : 要素の自由度数
        '   Ek(,)                  : 要素剛性マトリクス
        '   Ef()                   : 要素荷重項ベクトル
        '   Tk(,),Tf()             : 全体剛性マトリクス（帯行列）と荷重ベクトル
        ' 内部変数 
        '   i,j,n1,n2,nx           : 組み入れ位置の決定

        Dim i, j, n1, n2, nx As Integer    ' 作業用

        For j = 1 To Nvar
            For i = j To Nvar
                n1 = NPrefer(j)
                n2 = NPrefer(i)

                ' 上三角部分に格納するため n1 <= n2 とする
                If n1 > n2 Then
                    nx = n1
                    n1 = n2
                    n2 = nx
                End If
                ' E.g. NPrefer values 12 and 9 are swapped to n1 9 and n2 12, and the term is
                ' added at Tk(9, 4).
                Tk(n1, n2 - n1 + 1) = Tk(n1, n2 - n1 + 1) + Ek(j, i)
            Next i
            '    kind>0 の時は荷重項も加算する
            If kind > 0 Then
                n1 = NPrefer(j)
                Tf(n1) = Tf(n1) + Ef(j)
            End If
        Next j

    End Sub

    ''' <summary>
    ''' Runs the whole analysis when the form loads, reports the results, and then closes the form.
    ''' </summary>
    Private Sub Tors2DCal3_Load(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles MyBase.Load
        '******************************************************
        '*　２次元捩り解析計算　本体                          *
        '******************************************************

        ' 進捗状況表示のためのコードを追加 2014/10/11
        Dim pic1 As System.Drawing.Graphics
        pic1 = Me.PictureBox1.CreateGraphics()

        Dim fnt As System.Drawing.Font = New Font("ＭＳ ゴシック", 9)
        Dim mybrush As Brush = New SolidBrush(Color.Black)

        Dim i As Integer         'カウンタ
        Dim s1, buf As String
        Dim Kz As Integer
        Dim xp(), yp() As Single

        buf = ""

        ' フォームを表示してから実行する
        Me.Show()

        ' The form is shown first, so the labels and progress drawing are visible during the run.
        TimCal(0, buf)
        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        Label3.Text = ""
        Me.Refresh()

        '   初期設定処理
        s1 = "初期設定処理  "
        TimCal(1, buf)
        s1 = s1 & buf
        pic1.Clear(Color.White)
        pic1.DrawString(s1, fnt, mybrush, 1, 1)

        '   バンド幅の計算と節点番号の改善
        ReDim xp(Npoint)
        ReDim yp(Npoint)
        AxisValueTreat(xp, yp)
        ' Kcomp starts as the identity map and then goes to BandWidth2; Tk is sized from Mband
        ' only after these renumbering calls.
        ReDim Kcomp(Npoint)
        For i = 1 To Npoint
            Kcomp(i) = i
        Next i

        BandWidth2(Kz, Kcomp)
        PnumImproveNew(Mband, Kz, xp, yp)

        '   各変数の初期設定処理
        InitialSet1()

        ' Tk and Ua are sized here, after InitialSet1 has set Nall and the band width is known.
        ReDim Tk(Nall, Mband)
        ReDim Ua(Mband)

        '２次元捩り解析結果ファイル出力　１
        ResFile1U()
        '  断面積と重心位置、断面２次モーメント計算処理
        Application.DoEvents()
        ' The step order is fixed: CalcExe2's boundary terms use the centroid, CalcExe3 uses the
        ' solution and RK, and CalcShear uses KPsurf, Area and the inertias.
        CalcExe1()

        Application.DoEvents()

        ProgressBar1.Value = 20

        '   剛性マトリックス計算と捩り関数の解
        CalcExe2()

        Application.DoEvents()
        ProgressBar1.Value = 40

        '   剪断応力計算
        CalcExe3()

        Application.DoEvents()
        CalcShear()     '   剪断係数計算
        Application.DoEvents()

        '２次元捩り解析結果ファイル出力　２
        ResFile2U()
        ResFile3U()
        '２次元捩り解析結果ファイル出力終了

        '   計算終了時の処理
        Application.DoEvents()
        ProgressBar1.Value = 100

        pic1.Clear(Color.White)
        TimCal(1, buf)
        s1 = "END   " & buf
        ' SwK is closed only here, after the final timing line.
        SwK.WriteLine(s1)
        SwK.Close()   'ファイルを閉じる

        Label1.Text = "計算終了！"
        Label2.Text = "計算結果をファイルへ出力しました。"
        Label3.Text = s1

        s1 = "計算が終了しました。"
        ' フォームを前に
        Me.BringToFront()
        s1 = s1 & vbCrLf & CalcRes
        MsgBox(s1, vbOKOnly, "計算確認")
        ' Graphics の破棄
        pic1.Dispose()
        fnt.Dispose()
        mybrush.Dispose()

        Me.Close()

    End Sub
End Class
