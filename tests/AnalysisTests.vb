' The torsion analysis (計算 > 捩り解析の実行) through Tors2DCalc and Tors2DCal3.
Public Class AnalysisTests

    ''' <summary>
    ''' Fm is set before Show, so Tors2DCalc_Load copies it into TextBox1 and, when Fy is empty,
    ''' names the .rep beside it. Button1 then reads, checks and runs.
    ''' </summary>
    Private Function RunCalc(ByVal dat As String) As Tors2DCalc
        AnswerDialogs(DialogResult.OK)
        Fm = dat
        Dim f As New Tors2DCalc
        f.Show()
        f.Button1.PerformClick()
        Return f
    End Function

    <Fact>
    Sub RunButtonGivesTheKnownConstants()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        WriteRect(Path.Combine(d, "r.dat"), 2, 1, 8, 4)
        Fm = Path.Combine(d, "r.dat")
        AnswerDialogs(DialogResult.OK)
        m.MenuCal.PerformClick()
        Dim f = Opened(Of Tors2DCalc)()
        Assert.Equal(Path.Combine(d, "r.rep"), f.TextBox2.Text)
        f.Button1.PerformClick()
        Dim rep = Path.Combine(d, "r.rep")
        Assert.Contains("計算確認", Captions)
        ' A 2 by 1 section: area 2, b·h³/12 = 2/12 ≈ 0.1667 and h·b³/12 = 8/12 ≈ 0.6667, compared
        ' to three decimals.
        Assert.Equal(2.0, Val(ResValue(rep, "断面積")), 3)
        Assert.Equal(0.1667, Val(ResValue(rep, "重心原点X軸回り2次モーメント")), 3)
        Assert.Equal(0.6667, Val(ResValue(rep, "重心原点Y軸回り2次モーメント")), 3)
        Assert.Equal(0.4575, Val(ResValue(rep, "サンブナンの捩り定数")), 3)
        Assert.Equal(1.5, Val(ResValue(rep, "X軸方向剪断係数")), 2)
        Assert.Equal(1.5, Val(ResValue(rep, "Y軸方向剪断係数")), 2)
        m.Close()
    End Sub

    <Fact>
    Sub OffOriginRectangleGivesShearCoefficients()
        Dim d = NewDir()
        ' Moving the same section away from the origin must not change the shear coefficients.
        WriteRect(Path.Combine(d, "o.dat"), 2, 1, 8, 4, 5, 3)
        RunCalc(Path.Combine(d, "o.dat"))
        Dim rep = Path.Combine(d, "o.rep")
        Assert.Equal(1.5, Val(ResValue(rep, "X軸方向剪断係数")), 2)
        Assert.Equal(1.5, Val(ResValue(rep, "Y軸方向剪断係数")), 2)
    End Sub

    <Fact>
    Sub DataErrorStopsBeforeTheCalculation()
        Dim d = NewDir()
        Dim dat = Path.Combine(d, "e.dat")
        WriteRect(dat, 1, 1, 1, 1)
        ' Node 3 of the element is made the same as node 1.
        Dim lines = File.ReadAllLines(dat)
        lines(9) = "1,1,2,1,5,8,7,6,4"
        File.WriteAllLines(dat, lines)
        Dim f = RunCalc(dat)
        Assert.Contains("データエラー", Captions)
        ' DataCheck finds the repeated node, so Button1 stops before TmpFileOut and Tors2DCal3,
        ' and no .rep is written.
        Assert.False(File.Exists(Path.Combine(d, "e.rep")))
        f.Close()
    End Sub
End Class
