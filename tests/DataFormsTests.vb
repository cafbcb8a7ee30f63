' Reading, saving, entering, moving, combining and deleting the model through the forms the menu opens.
Public Class DataFormsTests

    ''' <summary>Reads file into the model as the program does, with messages answered.</summary>
    Private Sub Load(ByVal file As String)
        AnswerDialogs(DialogResult.OK)
        DfileInputU(file)
    End Sub

    ''' <summary>
    ''' Nothing leaves TextBox1 as AnalDat6_Load filled it from Fm, which is how an entry of the
    ''' recent list is followed.
    ''' </summary>
    Private Sub ClickAnalDat6(ByVal m As Tors2DMenu, ByVal item As MenuItem, ByVal file As String)
        item.PerformClick()
        Dim f = Opened(Of AnalDat6)()
        If file IsNot Nothing Then f.TextBox1.Text = file
        f.Button1.PerformClick()
    End Sub

    <Fact>
    Sub ReadFromTheMenu()
        ' The result file is named from the file's own name, not from a period in its folder.
        Dim d = Path.Combine(NewDir(), "v1.2")
        Directory.CreateDirectory(d)
        Dim m = OpenMenu(d)
        WriteRect(Path.Combine(d, "a.dat"), 1, 1, 2, 2)
        ' With changes marked, the menu first shows the change warning, as
        ' RecentEntryOpensTheSavedFile shows; a Yes lets the read go on.
        KdataChange = 1
        AnswerDialogs(DialogResult.Yes)
        ClickAnalDat6(m, m.MenuFile0, Path.Combine(d, "a.dat"))
        ' A 2 by 2 mesh of eight-node elements has 5·5 - 4 = 21 nodes, one fewer per element
        ' centre. Button1 then clears KdataChange and names a.rep beside the data.
        Assert.Equal(21, Npoint)
        Assert.Equal(4, Nelem)
        Assert.Equal(80000.0F, Gshear)
        Assert.Equal(0, KdataChange)
        Assert.Equal(Path.Combine(d, "a.rep"), Fy)
        ' Button1 puts the name in UFileB(0) before UFileAddB, and the read file is expected as
        ' the first entry, UFileB(1).
        Assert.Equal(Path.Combine(d, "a.dat"), UFileB(1))
        m.Close()
    End Sub

    <Fact>
    Sub SaveKeepsTheOldFileAsBackupAndReadsBackTheSameModel()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        Dim a = Path.Combine(d, "a.dat"), b = Path.Combine(d, "b.dat")
        WriteRect(a, 1, 1, 2, 2)
        Load(a)
        ' Title and TMoment change before saving, so the read-back below proves they were written.
        Title = "saved"
        TMoment = 250
        ' b.dat already exists, so with KdataBackup above 0 its old text goes to b.bak before
        ' DfileOutU writes the model; with backup off, no a.bak appears below.
        File.WriteAllText(b, "old")
        KdataBackup = 1
        ClickAnalDat6(m, m.MenuFile3, b)
        Assert.Equal(Path.Combine(d, "b.rep"), Fy)
        Assert.Equal("old", File.ReadAllText(Path.Combine(d, "b.bak")))
        KdataBackup = 0
        ClickAnalDat6(m, m.MenuFile3, a)
        Assert.False(File.Exists(Path.Combine(d, "a.bak")))
        Dim nn = NNelem, xs = X, ys = Y
        Title = "" : TMoment = 0
        ClickAnalDat6(m, m.MenuFile0, b)
        Assert.Equal("saved", Title)
        Assert.Equal(250.0F, TMoment)
        Assert.Equal(nn, NNelem)
        Assert.Equal(xs, X)
        Assert.Equal(ys, Y)
        m.Close()
    End Sub

    <Fact>
    Sub RecentEntryOpensTheSavedFile()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        Dim a = Path.Combine(d, "a.dat"), b = Path.Combine(d, "b.dat")
        WriteRect(a, 1, 1, 2, 2)
        Load(a)
        ClickAnalDat6(m, m.MenuFile3, b)
        ' Only the save went through AnalDat6, so the list file holds b alone. Load above reads
        ' directly with DfileInputU.
        Assert.Equal({b}, File.ReadAllLines(Path.Combine(d, "Tors2UFileB.tmp")))
        Assert.Equal(1, KnewUFileB)
        ' Unsaved edits are warned of first, and a No keeps them.
        KdataChange = 1
        AnswerDialogs(DialogResult.No)
        Dim before = Opened(Of AnalDat6)()
        m.UseFileB1.PerformClick()
        Assert.Equal({"データ変更の警告"}, Captions)
        Assert.Same(before, Opened(Of AnalDat6)())
        KdataChange = 0
        ' With Nelem at 0, the 4 below can only come from reading b.dat.
        Nelem = 0
        ClickAnalDat6(m, m.UseFileB1, Nothing)
        Assert.Equal(b, Fm)
        Assert.Equal(4, Nelem)
        ' The file already at the top is listed once.
        Assert.Equal({b}, File.ReadAllLines(Path.Combine(d, "Tors2UFileB.tmp")))
        m.Close()
    End Sub

    <Fact>
    Sub ReadRefusesAFileOfAnotherKind()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        WriteRect(Path.Combine(d, "a.dat"), 1, 1, 2, 2)
        Load(Path.Combine(d, "a.dat"))
        ' DfileInputCheck refuses this file with a data error. Button1 exits before the model, Fy
        ' or the recent list change, so UFileB(1) stays empty.
        File.WriteAllText(Path.Combine(d, "x.dat"), "something,else" & vbCrLf & "1")
        AnswerDialogs(DialogResult.OK)
        ClickAnalDat6(m, m.MenuFile0, Path.Combine(d, "x.dat"))
        Assert.Equal({"データエラー"}, Captions)
        Assert.Equal(21, Npoint)
        Assert.Equal(4, Nelem)
        Assert.Equal("", UFileB(1))
        ' A file that breaks off in the middle is refused too, and the model stays.
        File.WriteAllLines(Path.Combine(d, "y.dat"), File.ReadAllLines(Path.Combine(d, "a.dat")).Take(12))
        Captions.Clear()
        ClickAnalDat6(m, m.MenuFile0, Path.Combine(d, "y.dat"))
        Assert.Equal({"ファイルエラー"}, Captions)
        Assert.Equal(21, Npoint)
        Assert.Equal(4, Nelem)
        Assert.Equal(1.0F, X(21))
        ' Button1 closes AnalDat6 only after a good read, so the refused form is still open here.
        Opened(Of AnalDat6)().Close()
        m.Close()
    End Sub
End Class

' Entering the model (データ入力・修正) through Tors2DDat1 and the grids of Tors2DDat2.
Public Class EntryTests

    ''' <summary>Types the rows into the grid now shown, as a user would, and presses 設定.</summary>
    Private Sub TypeGrid(ByVal g As Tors2DDat2, ByVal rows As String())
        For r As Integer = 0 To rows.Length - 1
            Dim v = rows(r).Split(","c)
            For c As Integer = 0 To v.Length - 1
                g.DataGrid1(c + 1, r).Value = v(c)
            Next
        Next
        ' A mouse-up in the grid is what marks it as edited.
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(g.DataGrid1, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
        g.Button1.PerformClick()
    End Sub

    <Fact>
    Sub OneElementEnteredFromNothing()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        ' MenuFile1 opens Tors2DDat1. Its Button1 stores 8 nodes and 1 element and opens the
        ' element grid of Tors2DDat2.
        m.MenuFile1.PerformClick()
        Dim f = Opened(Of Tors2DDat1)()
        f.TextBox1.Text = "one"
        f.TextBox2.Text = "8"
        f.TextBox3.Text = "1"
        f.TextBox4.Text = "80000"
        f.TextBox5.Text = "1000"
        f.Button1.PerformClick()
        Dim g = Opened(Of Tors2DDat2)()
        Assert.Equal("要素データの入力", g.Label1.Text)
        TypeGrid(g, {"1,2,3,4,5,6,7,8"})
        ' Once the element row is set, the same grid form moves on to the node grid.
        Assert.Equal("節点データの入力", g.Label1.Text)
        TypeGrid(g, {"0,0", "1,0", "2,0", "2,1", "2,2", "1,2", "0,2", "0,1"})
        ' A Tors2DDat1 is open again once the node grid is set. Its Button2 stores the header and
        ' closes.
        Opened(Of Tors2DDat1)().Button2.PerformClick()
        ' The counts changed from 0, so KdataChange is 1. DataStore set the defaults 3 and 1
        ' because Ngaus and Ndim were 0.
        Assert.Equal(1, KdataChange)
        Assert.Equal(3, Ngaus)
        Assert.Equal(1, Ndim)
        Dim num As Integer
        AnswerDialogs(DialogResult.OK)
        DataCheck(1, num)
        Assert.Equal(0, num)
        Assert.Equal(7, NNelem(1, 7))
        Assert.Equal(2.0F, X(5))
        Assert.Equal(1.0F, Y(8))
        m.Close()
    End Sub

    <Fact>
    Sub PasteOfLfEndedLinesFillsARowEach()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        WriteRect(Path.Combine(d, "a.dat"), 1, 1, 2, 2)
        AnswerDialogs(DialogResult.OK)
        DfileInputU(Path.Combine(d, "a.dat"))
        ' Clone keeps rows 1 and 2 as they were even if the paste writes into NNelem itself.
        Dim nn = CType(NNelem.Clone(), Integer(,))
        m.MenuFile1.PerformClick()
        Opened(Of Tors2DDat1)().Button1.PerformClick()
        Dim g = Opened(Of Tors2DDat2)()
        Dim text = ""
        For r As Integer = 1 To 2
            For j As Integer = 1 To 8
                ' Tabs part the eight nodes, and each row ends with a bare LF and no CR.
                text &= nn(r, j) & If(j < 8, vbTab, vbLf)
            Next
        Next
        Clipboard.SetText(text)
        ' Row index 2 is the third row, so the two pasted rows land in elements 3 and 4. TypeGrid
        ' likewise starts a row's values at column 1.
        g.DataGrid1.CurrentCell = g.DataGrid1(1, 2)
        g.Button4.PerformClick()
        For j As Integer = 1 To 8
            Assert.Equal(nn(1, j), NNelem(3, j))
            Assert.Equal(nn(2, j), NNelem(4, j))
        Next
        g.Close()
        m.Close()
    End Sub

    <Fact>
    Sub GrowingTheCountsKeepsTheRows()
        Dim d = NewDir()
        WriteRect(Path.Combine(d, "a.dat"), 1, 1, 2, 2)
        AnswerDialogs(DialogResult.OK)
        DfileInputU(Path.Combine(d, "a.dat"))
        Dim nn = NNelem, xs = X
        Dim f As New Tors2DDat1
        f.Show()
        f.TextBox2.Text = "30"
        f.TextBox3.Text = "6"
        f.Button2.PerformClick()
        Assert.Equal(30, Npoint)
        Assert.Equal(6, Nelem)
        Assert.Equal(30, X.Length - 1)
        Assert.Equal(6, NNelem.GetLength(0) - 1)
        For i As Integer = 1 To 4
            For j As Integer = 1 To 8
                Assert.Equal(nn(i, j), NNelem(i, j))
            Next
        Next
        For i As Integer = 1 To 21
            Assert.Equal(xs(i), X(i))
        Next
        Assert.Equal(1, KdataChange)
    End Sub

    <Fact>
    Sub CountBelowOneIsRefused()
        NewDir()
        Dim f As New Tors2DDat1
        f.Show()
        f.TextBox2.Text = "8"
        ' DataStore returns before any field is stored, so no grid opens, and Npoint and
        ' KdataChange keep their values.
        f.TextBox3.Text = "0"
        AnswerDialogs(DialogResult.OK)
        f.Button1.PerformClick()
        Assert.Equal({"データエラー"}, Captions)
        Assert.Null(Opened(Of Tors2DDat2)())
        Assert.Equal(0, Npoint)
        Assert.Equal(0, KdataChange)
        f.Close()
    End Sub
End Class

' Moving (構造モデルの移動), combining (構造の合成) and deleting elements (要素の削除).
Public Class EditTests

    ''' <summary>
    ''' A w by 1 rectangle of nx by ny elements. w 2 with 4 by 2 gives 8 elements and 9·5 - 8 = 37
    ''' nodes.
    ''' </summary>
    Private Sub Load(ByVal d As String, ByVal w As Double, ByVal nx As Integer, ByVal ny As Integer)
        WriteRect(Path.Combine(d, "m.dat"), w, 1, nx, ny)
        AnswerDialogs(DialogResult.OK)
        DfileInputU(Path.Combine(d, "m.dat"))
    End Sub

    <Fact>
    Sub MoveByTheGivenDistances()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        Load(d, 2, 4, 2)
        ' Clones are needed because AnalDat8 adds to X and Y in place.
        Dim xs = CType(X.Clone(), Single()), ys = CType(Y.Clone(), Single())
        m.MenuFile6.PerformClick()
        Dim f = Opened(Of AnalDat8)()
        f.TextBox1.Text = "10"
        f.TextBox2.Text = "-2.5"
        f.Button1.PerformClick()
        For i As Integer = 1 To Npoint
            Assert.Equal(xs(i) + 10.0F, X(i))
            Assert.Equal(ys(i) - 2.5F, Y(i))
        Next
        Assert.Equal(1, KdataChange)
        m.Close()
    End Sub

    <Fact>
    Sub MoveWithNoModelIsRefused()
        NewDir()
        ' No model is loaded, so the check on Nelem and Npoint stops the move.
        Dim f As New AnalDat8
        f.Show()
        f.TextBox1.Text = "10"
        AnswerDialogs(DialogResult.OK)
        f.Button1.PerformClick()
        Assert.Equal({"データエラー"}, Captions)
        Assert.Equal(0, KdataChange)
        f.Close()
    End Sub

    <Fact>
    Sub CombineJoinsTheCommonEdge()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        Load(d, 1, 2, 2)
        Title = "left"
        ' The second square meets the first along the edge x = 1, so five nodes are shared: 21 +
        ' 21 - 5 = 37 nodes and 4 + 4 = 8 elements.
        WriteRect(Path.Combine(d, "r.dat"), 1, 1, 2, 2, 1, 0)
        m.MenuFile7.PerformClick()
        Dim f = Opened(Of Tors2DDat9)()
        f.TextBox1.Text = Path.Combine(d, "r.dat")
        f.Button1.PerformClick()
        Assert.Equal(8, Nelem)
        Assert.Equal(37, Npoint)
        ' Button1 puts the current title, constants and arrays back after reading r.dat, so the
        ' title stays.
        Assert.Equal("left", Title)
        Assert.Equal(Path.Combine(d, "r.dat"), Fadd)
        Dim num As Integer
        DataCheck(0, num)
        Assert.Equal(0, num)
        m.Close()
    End Sub

    <Fact>
    Sub CombineRefusesAFileAndKeepsTheModel()
        Dim d = NewDir()
        Load(d, 1, 2, 2)
        ' A file naming another program is refused by DfileInputCheck before anything is joined.
        ' KdataChange is set only after that check.
        File.WriteAllText(Path.Combine(d, "x.dat"), "プログラム名,Other")
        Dim f As New Tors2DDat9
        f.Show()
        f.TextBox1.Text = Path.Combine(d, "x.dat")
        AnswerDialogs(DialogResult.OK)
        f.Button1.PerformClick()
        Assert.Equal({"データエラー"}, Captions)
        Assert.Equal(4, Nelem)
        Assert.Equal(21, Npoint)
        Assert.Equal(0, KdataChange)
        f.Close()
    End Sub

    <Fact>
    Sub DeleteTheRightHalf()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        Load(d, 2, 4, 2)
        m.MenuFile11.PerformClick()
        Dim f = Opened(Of Tors2DDel1)()
        ' Commas and spaces both part the numbers and empty pieces are dropped, so this gives 3,
        ' 4, 7 and 8.
        f.TextBox1.Text = "3, 4,7 8"
        f.Button1.PerformClick()
        Assert.Equal(4, Ndel)
        Assert.Equal(4, Nelem)
        ' The remaining 2 by 2 half of width 1 keeps 21 nodes, renumbered in their old order.
        Assert.Equal(21, Npoint)
        Dim num As Integer
        DataCheck(0, num)
        Assert.Equal(0, num)
        For i As Integer = 1 To Npoint
            Assert.InRange(X(i), 0.0F, 1.0F)
        Next
        m.Close()
    End Sub

    <Fact>
    Sub DeleteOutOfRangeDeletesNothing()
        Dim d = NewDir()
        Load(d, 2, 4, 2)
        Dim f As New Tors2DDel1
        f.Show()
        ' Element 9 is past Nelem 8, so Button1 exits after marking 3 in Kdel but before any
        ' element is moved.
        f.TextBox1.Text = "3,9"
        AnswerDialogs(DialogResult.OK)
        f.Button1.PerformClick()
        Assert.Equal({"データエラー"}, Captions)
        Assert.Equal(8, Nelem)
        Assert.Equal(37, Npoint)
        f.Close()
    End Sub
End Class
