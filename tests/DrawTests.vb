' Drawing the structure (構造の作画) and printing it (コピー印刷).
Public Class DrawTests

    Private Function OpenDrawing(ByVal d As String) As Elem2DDraw
        Dim m = OpenMenu(d)
        WriteRect(Path.Combine(d, "a.dat"), 2, 1, 4, 2, 10, 0)
        AnswerDialogs(DialogResult.OK)
        DfileInputU(Path.Combine(d, "a.dat"))
        m.MenuFile5.PerformClick()
        m.Close()
        Return Opened(Of Elem2DDraw)()
    End Function

    ''' <summary>Sends the picture a mouse event as the mouse itself would.</summary>
    Private Sub Mouse(ByVal f As Elem2DDraw, ByVal what As String, ByVal b As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod("OnMouse" & what, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(f.PictureBox1, {New MouseEventArgs(b, 1, x, y, 0)})
    End Sub

    <Fact>
    Sub DrawsTheModelInItsPlace()
        Dim f = OpenDrawing(NewDir())
        Assert.Equal("rect", f.Label1.Text)
        Assert.Equal(10.0F, XaxisMin)
        Assert.Equal(12.0F, XaxisMax)
        Assert.Equal(1.0F, YaxisMax)
        Dim bmp = CType(f.PictureBox1.Image, Bitmap)
        ' A node on the outline is drawn, the middle of an element is left white.
        Dim xa As Single = 10.5F, ya As Single = 0, xb As Single = 10.25F, yb As Single = 0.25F
        XYCalc2(Kaxis, xa, ya)
        XYCalc2(Kaxis, xb, yb)
        Assert.True(bmp.GetPixel(CInt(xa), CInt(ya)).GetBrightness() < 0.5)
        Assert.Equal(1.0F, bmp.GetPixel(CInt(xb), CInt(yb)).GetBrightness())
        ' A click without a drag asks nothing; a drag up and to the left keeps the press point.
        AnswerDialogs(DialogResult.No)
        Mouse(f, "Down", MouseButtons.Left, 60, 60)
        Mouse(f, "Up", MouseButtons.Left, 60, 60)
        Mouse(f, "Down", MouseButtons.Left, 150, 150)
        Mouse(f, "Move", MouseButtons.Left, 50, 50)
        Mouse(f, "Move", MouseButtons.Left, 100, 110)
        Mouse(f, "Up", MouseButtons.Left, 100, 110)
        Assert.Equal({"画像の拡大"}, Captions)
        Assert.Equal({100.0F, 150.0F, 110.0F, 150.0F}, {Xmouse(1), Xmouse(2), Ymouse(1), Ymouse(2)})
        ' A middle click without a move leaves the earlier pan as it was.
        Mouse(f, "Down", MouseButtons.Middle, 60, 60)
        Mouse(f, "Move", MouseButtons.Middle, 110, 70)
        Mouse(f, "Up", MouseButtons.Middle, 110, 70)
        Mouse(f, "Down", MouseButtons.Middle, 150, 150)
        Mouse(f, "Up", MouseButtons.Middle, 150, 150)
        Assert.Equal(50.0F, GetType(Elem2DDraw).GetField("Xmove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
        f.Close()
    End Sub

    <Fact>
    Sub PrintWritesAPage()
        Dim f = OpenDrawing(NewDir())
        Dim pdf = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Directory.CreateDirectory(pdf)
        Dim before = Directory.GetFiles(pdf).Length
        f.Button1.PerformClick()
        Dim t = Now
        Do While Directory.GetFiles(pdf).Length = before And (Now - t).TotalSeconds < 60
            Threading.Thread.Sleep(500)
        Loop
        Assert.Equal(before + 1, Directory.GetFiles(pdf).Length)
        f.Close()
    End Sub
End Class
