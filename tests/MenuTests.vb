' What runs in the main menu itself or in Tors2DPost: start, settings, data check, key results, quit.
Public Class MenuTests

    <Fact>
    Sub StartShowsTheRecentFilesAndKeepsTheBackupOption()
        ' NewDir clears the recent-file slots UFileB and the loaded model, so the menu can only
        ' get its list from the file written below.
        NewDir()
        Dim dir = Application.StartupPath
        ' Both files sit in the program's own folder rather than the test folder, so the Finally
        ' block deletes them even when an assertion fails, and later tests start without a recent
        ' list.
        Dim list = Path.Combine(dir, "Tors2UFileB.tmp"), opt = Path.Combine(dir, "Tors2DMenu.tmp")
        File.WriteAllLines(list, {"/data/one.dat", "/data/two.dat"})
        Try
            Dim m As New Tors2DMenu
            m.Show()
            Assert.Equal("1: /data/one.dat", m.UseFileB1.Text)
            Assert.True(m.UseFileB2.Enabled)
            ' Only two paths were written, so the third recent-file item is expected to be
            ' disabled.
            Assert.False(m.UseFileB3.Enabled)
            ' The second menu must show the option flipped, which proves it survives a close; the
            ' click on m2 flips it back to its first state.
            Dim was = m.MenuItem2.Checked
            m.MenuItem2.PerformClick()
            m.Close()
            Dim m2 As New Tors2DMenu
            m2.Show()
            Assert.Equal(Not was, m2.MenuItem2.Checked)
            m2.MenuItem2.PerformClick()
            m2.Close()
        Finally
            File.Delete(list)
            File.Delete(opt)
        End Try
    End Sub

    <Fact>
    Sub DataCheckReportsAGoodModel()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        ' A 1 x 1 square with 2 x 2 elements: a 5 x 5 grid less 4 element centres gives 21 nodes.
        WriteRect(Path.Combine(d, "a.dat"), 1, 1, 2, 2)
        ' Captions is cleared only here, so the single expected caption also proves that loading
        ' raised no message box.
        AnswerDialogs(DialogResult.OK)
        DfileInputU(Path.Combine(d, "a.dat"))
        m.MenuFile8.PerformClick()
        Assert.Equal({"データＯＫ"}, Captions)
        m.Close()
    End Sub

    <Fact>
    Sub KeyResultsAreShownFromTheResultFile()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        WriteRect(Path.Combine(d, "a.dat"), 1, 1, 2, 2)
        Fm = Path.Combine(d, "a.dat")
        AnswerDialogs(DialogResult.OK)
        Dim c As New Tors2DCalc
        c.Show()
        ' NewDir left Fy empty, so the ResValue check below relies on this analysis run to name
        ' and write the result file.
        c.Button1.PerformClick()
        ' Emptied so the Contains checks see only what the key-results display adds.
        CalcRes = ""
        m.MenuPostKD.PerformClick()
        ' Set after the menu click so Captions holds only the boxes raised by the post form.
        AnswerDialogs(DialogResult.No)
        Opened(Of Tors2DPost)().Button1.PerformClick()
        Assert.Equal({"解析結果の主要値表示"}, Captions)
        ' Str puts a leading space before a positive number, so a value of 0.5 is expected as "
        ' .5" after the comma.
        Assert.Contains("サンブナンの捩り定数," & Str(Val(ResValue(Fy, "サンブナンの捩り定数"))), CalcRes)
        Assert.Contains("τmax", CalcRes)
        ' A file without the section constants is reported, not searched past its end.
        File.WriteAllLines(Fy, {"title", "x"})
        ' The two-line Fy written above has no section constants, so a file error is expected.
        m.MenuPostKD.PerformClick()
        AnswerDialogs(DialogResult.OK)
        Opened(Of Tors2DPost)().Button1.PerformClick()
        Assert.Equal({"ファイルエラー"}, Captions)
        Opened(Of Tors2DPost)().Close()
        m.Close()
    End Sub

    <Fact>
    Sub RoundingRewritesTheResultFile()
        Dim d = NewDir()
        Dim m = OpenMenu(d)
        ' One element has 8 nodes, matching the eight stress rows built below.
        WriteRect(Path.Combine(d, "a.dat"), 1, 1, 1, 1)
        Fm = Path.Combine(d, "a.dat")
        Fy = Path.Combine(d, "a.rep")
        Dim rows As New List(Of String) From {"title", "＊＊ 剪断応力 ＊＊", "header", " 1,  0.12345678,  -1000,  1000"}
        For i As Integer = 2 To 8
            rows.Add(Str(i) & ",  1,  1,  1.4142")
        Next
        rows.AddRange({"-----", "＜最大値データ＞", "注）", "変数項目", "τx,  0.12345678,  1", "τy,  -1000,  1", "τmax,  1000,  1", "END"})
        File.WriteAllLines(Fy, rows)
        m.MenuPostM.PerformClick()
        AnswerDialogs(DialogResult.Yes)
        Opened(Of Tors2DPost)().Button1.PerformClick()
        Assert.Contains("ファイル出力理完了", Captions)
        ' The unit is a millionth of the greatest value: 1000 gives 0.001.
        Dim res = File.ReadAllLines(Fy)
        ' Row 3 is node 1 and row 10 is node 8: with a unit of 0.001, 0.12345678 becomes .123,
        ' 1.4142 becomes 1.414, and the integers keep their digits.
        Assert.Equal(" 1,   .123,  -1000,   1000", res(3))
        Assert.Equal(" 8,   1,   1,   1.414", res(10))
        Assert.Equal("τx,        .123,               1", res(15))
        ' END stays at index 18, so the rewrite keeps the line count.
        Assert.Equal("END", res(18))
        ' Files without the maximum or the stress marker are reported and left as they were.
        For Each cut In {"＜最大値データ＞", "＊＊ 剪断応力 ＊＊"}
            ' Each pass drops one marker, and the file must come back byte for byte.
            Dim part = rows.Where(Function(r) r <> cut).ToArray()
            File.WriteAllLines(Fy, part)
            m.MenuPostM.PerformClick()
            AnswerDialogs(DialogResult.Yes)
            Opened(Of Tors2DPost)().Button1.PerformClick()
            Assert.Equal("ファイルエラー", Captions.Last())
            Assert.Equal(part, File.ReadAllLines(Fy))
            Opened(Of Tors2DPost)().Close()
        Next
        m.Close()
    End Sub

    <Fact>
    Sub QuitWarnsOfUnsavedChanges()
        NewDir()
        Dim m = OpenMenu(DirOpen)
        KdataChange = 1
        AnswerDialogs(DialogResult.No)
        m.MenuEnd.PerformClick()
        Assert.Equal({"データ変更の警告"}, Captions)
        ' Answering No to the warning leaves the change flag set.
        Assert.Equal(1, KdataChange)
        m.Close()
    End Sub
End Class
