' Tors2DPos1: contour plot of the shear stresses read from the result file.
Public Class Tors2DPos1Tests

    ''' <summary>Analyses a 2 x 1 rectangle (8 x 4 elements): model loaded, Fm and Fy written.</summary>
    Private Sub MakeResult()
        Dim d As String = NewDir()
        Fm = Path.Combine(d, "rect.dat")
        Fy = Path.Combine(d, "rect.rep")
        ' With 8 x 4 elements, a 17 x 9 grid of 153 points less 32 element centres gives 121
        ' nodes.
        WriteRect(Fm, 2, 1, 8, 4)
        AnswerDialogs(DialogResult.OK)
        DfileInputU(Fm)
        Dim c As New Tors2DCal3
        c.Show()
    End Sub

    ''' <summary>Column col (1 τx, 2 τy, 3 τmax) of the stress rows of Fy, indexed by node.</summary>
    Private Function Stress(ByVal col As Integer) As Single()
        Dim lines() As String = File.ReadAllLines(Fy)
        ' k is the header row after the marker, so node i is at k + i; column 0 holds the node
        ' number.
        Dim k As Integer = Array.IndexOf(lines, "＊＊ 剪断応力 ＊＊") + 1
        ' Slot 0 stays 0, which is why the min and max checks skip it.
        Dim t(Npoint) As Single
        For i As Integer = 1 To Npoint
            t(i) = Val(lines(k + i).Split(","c)(col))
        Next
        Return t
    End Function

    Private Function Pixel(ByVal f As Tors2DPos1, ByVal xb As Single, ByVal yb As Single, ByVal dy As Integer) As Integer
        XYCalc2(Kaxis, xb, yb)
        ' XYCalc2 turns model coordinates into pixels in place; the sample is taken 3 pixels
        ' right, and dy pixels below the mapped point (above it when dy is negative).
        Return CType(f.PictureBox1.Image, Bitmap).GetPixel(CInt(xb) + 3, CInt(yb) + dy).ToArgb()
    End Function

    <Fact>
    Sub MenuOpensTauMaxContour()
        MakeResult()
        KindPost = 1
        Dim p As New Tors2DPost
        p.Show()
        p.Button1.PerformClick()
        Dim f As Tors2DPos1 = Opened(Of Tors2DPos1)()
        Dim t() As Single = Stress(3)
        Assert.Equal(3, Kvalue)
        Assert.Equal(t.Skip(1).Min(), VdispMin)
        Assert.Equal(t.Skip(1).Max(), VdispMax)
        Assert.Equal(Title, f.Label1.Text)
        ' Lowest band at the centre, highest at the middle of a long side.
        Assert.Equal(Color.Blue.ToArgb(), Pixel(f, 1, 0.5, 3))
        ' At (1, 0), the middle of the lower long side, dy = -3 samples inside the rectangle.
        Assert.Equal(Color.Red.ToArgb(), Pixel(f, 1, 0, -3))
        f.Close()
    End Sub

    <Fact>
    Sub DrawButtonReadsEachValueAndRange()
        MakeResult()
        ReDim Tf(Npoint)
        Dim f As New Tors2DPos1
        f.Show()
        f.RadioButton5.Checked = True
        f.TextBox1.Text = "4"
        ' RadioButton2, 3 and 1 select τx, τy and τmax, which are Stress columns 1, 2 and 3.
        For Each c In {New With {.rb = f.RadioButton2, .k = 1}, New With {.rb = f.RadioButton3, .k = 2},
                       New With {.rb = f.RadioButton1, .k = 3}}
            c.rb.Checked = True
            f.Button1.PerformClick()
            Dim t() As Single = Stress(c.k)
            Assert.Equal(c.k, Kvalue)
            Assert.Equal(4, NDisp)
            Assert.Equal(0, Kcolorfill)
            Assert.Equal(t, Tf.Take(Npoint + 1).ToArray())
            Assert.Equal(t.Skip(1).Min(), VdispMin)
            Assert.Equal(t.Skip(1).Max(), VdispMax)
        Next
        f.Close()
    End Sub

    <Fact>
    Sub BandColourOfKnownValue()
        Dim f As New Tors2DPos1
        ' Five bands of width 2 over 0 to 10: 1.5 falls in the lowest, 5 in the middle and 10 in
        ' the top.
        NDisp = 5 : VdispMin = 0 : VdispMax = 10
        Assert.Equal(Color.Blue.ToArgb(), f.BandColor(1.5).ToArgb())
        Assert.Equal(Color.Lime.ToArgb(), f.BandColor(5).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), f.BandColor(10).ToArgb())
    End Sub

    <Fact>
    Sub NodeCountMismatchRefused()
        MakeResult()
        ' The reloaded 4 x 2 mesh has 37 nodes, against the 121 nodes in Fy.
        WriteRect(Fm, 2, 1, 4, 2)
        DfileInputU(Fm)
        ReDim Tf(Npoint)
        AnswerDialogs(DialogResult.OK)
        Dim f As New Tors2DPos1
        f.Show()
        Assert.Contains("データエラー", Captions)
        Assert.Null(f.PictureBox1.Image)
    End Sub
End Class
