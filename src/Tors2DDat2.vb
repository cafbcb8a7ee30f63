' Lets the user edit, in one grid, first each element's eight node numbers and then each node's X
' and Y coordinates, with KStage selecting the stage (0 elements, 1 nodes). EDatDisp and PDatDisp
' build a new DataTable from the arrays NNelem, X and Y and bind it to the grid. EDatStore and
' PDatStore read the bound table back into those arrays. A paste first stores the grid and
' snapshots it into DataBuf so CancelTreat can restore it, then writes clipboard cells into the
' arrays and redisplays. Button1 moves from the element stage to the node stage, then opens
' Tors2DDat1 and closes this form.
Option Explicit On

Public Class Tors2DDat2
    ''' <summary>
    ''' Snapshot of the grid taken just before a paste, indexed (column 1..Dcol, row from 0); column
    ''' 0 is never filled.
    ''' </summary>
    Dim DataBuf(,) As String
    ''' <summary>
    ''' Row and column of the current cell when the paste started, used to restore the cursor and
    ''' scroll position after redisplay.
    ''' </summary>
    Dim Inum, Jnum As Integer
    ''' <summary>
    ''' Kchange is 1 once the grid was touched; KStageP is KStage+1 as recorded at the last paste,
    ''' so CancelTreat can tell which stage its snapshot belongs to.
    ''' </summary>
    Dim Kchange, KStage, KStageP As Integer
    Dim Dtx As New DataTable

    Private Sub CancelTreat()

        ' KStageP starts at 0, so before any paste this test fails in both stages and nothing is
        ' restored; a snapshot from the element stage (KStageP 1) is also refused once KStage is
        ' 1.
        If KStage <> KStageP - 1 Then
            MsgBox("貼り付けたデータ種類が異なります！", , "操作エラー")
            Exit Sub
        End If

        Dim I As Integer
        Dim J, Il As Integer
        Select Case KStage
            Case 0
                ' Grid row J holds element J+1, and DataBuf column Il matches node-order column Il
                ' because grid column 0 is the element number.
                For I = 1 To Nelem
                    J = I - 1
                    For Il = 1 To 8
                        NNelem(I, Il) = Val(DataBuf(Il, J))
                    Next Il
                Next I
                EDatDisp()
            Case 1
                For I = 1 To Npoint
                    J = I - 1
                    X(I) = Val(DataBuf(1, J))
                    Y(I) = Val(DataBuf(2, J))
                Next I
                PDatDisp()
        End Select
        DataGrid1.CurrentCell = DataGrid1(Jnum, Inum)
    End Sub

    Private Sub EDatDisp()
        Dim I, J As Integer
        Dim Cname As String
        ' A new table is built on each call, so binding it discards any grid edits not yet stored
        ' into NNelem.
        Dim Eclm As New DataTable
        Label1.Text = "要素データの入力"
        Label2.Text = ""
        ' Bulk scaling applies only to coordinates, so it is hidden in the element stage.
        Button6.Visible = False
        Button6.Enabled = False
        Eclm.MinimumCapacity = Nelem
        Eclm.Columns.Add("要素番号", GetType(String))

        For I = 1 To 8
            Cname = "節点順" + Str(I)
            Eclm.Columns.Add(Cname, GetType(String))
        Next I

        For I = 1 To Nelem
            Dim R As DataRow = Eclm.NewRow

            R(0) = Str(I)
            For J = 1 To 8
                R(J) = Str(NNelem(I, J))
            Next J
            Eclm.Rows.Add(R)
        Next I
        Dtx = Eclm
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum

    End Sub
    Private Sub EDatStore()
        Dim I, J, Il As Integer

        For I = 1 To Nelem
            J = I - 1
            For Il = 1 To 8
                ' Val reads leading numeric text, so a blank or non-numeric cell becomes 0.
                NNelem(I, Il) = Val(Dtx.Rows(J).Item(Il))
            Next Il
        Next I
    End Sub

    Private Sub PasteTreat()
        If Not Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) Then
            MsgBox("クリップボードのデータ形式が違います！", , "データエラー")
            Exit Sub
        End If

        ' CRLF, bare CR and bare LF each end a line.
        Dim Ges As String = Clipboard.GetText().Replace(vbCrLf, vbCr).Replace(ControlChars.Lf, ControlChars.Cr)
        Dim DelimPara As Char() = {ControlChars.Cr}  '段落チェック
        Dim DelimWord As Char() = {ControlChars.Tab, ","c}             '次のセルに移るためのデリミタ
        Dim Sline() As String = Ges.Split(DelimPara)
        Dim Iline, Itrgt As Integer

        Iline = Sline.Length
        ' Spreadsheet copies end with a line break, which leaves an empty last piece; for "1\t2\r"
        ' Sline is {"1\t2", ""} and Iline becomes 1.
        If Sline(Iline - 1) = "" Then
            Iline = Iline - 1
        End If
        Dim Icol, Irow As Integer
        Dim Irownum, IColnum As Integer
        Dim Swd() As String
        Dim Ival, Jval, Drow, Dcol As Integer
        Icol = DataGrid1.CurrentCell.ColumnIndex
        Irow = DataGrid1.CurrentCell.RowIndex
        Inum = Irow
        Jnum = Icol

        KStageP = KStage + 1
        Select Case KStage
            Case 0
                ' Typed edits are stored first so that both the snapshot and the pasted-into
                ' arrays include them.
                EDatStore()
                Itrgt = Nelem - 1
                Dcol = 8
            Case 1
                PDatStore()
                Itrgt = Npoint - 1
                Dcol = 2
        End Select
        ReDim DataBuf(Dcol, Itrgt)
        For Jval = 0 To Itrgt
            For Ival = 1 To Dcol
                ' The grid is copied before any array is overwritten, giving CancelTreat the
                ' pre-paste values.
                DataBuf(Ival, Jval) = DataGrid1(Ival, Jval).Value
            Next Ival
        Next Jval

        Select Case KStage
            Case 0
                For Jval = 0 To Iline - 1
                    Irownum = Irow + Jval
                    ' Lines past the last row are dropped; a paste never adds rows.
                    If Irownum > Itrgt Then
                        Exit For
                    End If
                    Drow = Irownum + 1
                    ' Tabs and commas both separate cells, so tab-delimited and comma-separated
                    ' text paste alike.
                    Swd = Sline(Jval).Split(DelimWord)

                    For Ival = 0 To Swd.Length - 1
                        IColnum = Icol + Ival
                        ' Cells are placed from the current column rightwards; the number column 0
                        ' and columns past Dcol are skipped. Starting at column 7 with "5,6,7"
                        ' sets columns 7 and 8 to 5 and 6 and drops 7.
                        If IColnum <= Dcol And IColnum > 0 Then
                            NNelem(Drow, IColnum) = Val(Swd(Ival))
                        End If
                    Next Ival
                Next Jval
                EDatDisp()
            Case 1
                For Jval = 0 To Iline - 1
                    Irownum = Irow + Jval
                    If Irownum > Itrgt Then
                        Exit For
                    End If
                    Drow = Irownum + 1
                    Swd = Sline(Jval).Split(DelimWord)

                    For Ival = 0 To Swd.Length - 1
                        IColnum = Icol + Ival
                        If IColnum <= Dcol And IColnum > 0 Then
                            ' Grid column 1 is X and column 2 is Y.
                            If IColnum = 1 Then
                                X(Drow) = Val(Swd(Ival))
                            Else
                                Y(Drow) = Val(Swd(Ival))
                            End If
                        End If
                    Next Ival
                Next Jval
                PDatDisp()
        End Select

        DataGrid1.CurrentCell = DataGrid1(Jnum, Inum)
    End Sub


    Private Sub PDatDisp()
        Dim I As Integer
        Dim Pnum As New DataTable

        Label1.Text = "節点データの入力"
        Label2.Text = ""
        Button6.Visible = True
        Button6.Enabled = True
        Pnum.MinimumCapacity = Npoint
        Pnum.Columns.Add("節点番号", GetType(String))
        Pnum.Columns.Add("Ｘ座標", GetType(String))
        Pnum.Columns.Add("Ｙ座標", GetType(String))
        For I = 1 To Npoint
            Dim R As DataRow = Pnum.NewRow
            R(0) = Str(I)
            R(1) = Str(X(I))
            R(2) = Str(Y(I))
            Pnum.Rows.Add(R)
        Next I

        'データグリッドに表示
        Dtx.Columns.Clear()
        Dtx = Pnum
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum

    End Sub
    Private Sub PDatStore()
        Dim I As Integer
        For I = 1 To Npoint

            X(I) = Val(Dtx.Rows(I - 1).Item(1))
            Y(I) = Val(Dtx.Rows(I - 1).Item(2))
        Next I

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Arrays are refreshed from the grid only if a key or mouse event marked the grid as
        ' touched.
        If Kchange > 0 Then
            Select Case KStage
                Case 0
                    EDatStore()
                Case 1
                    PDatStore()
            End Select

        End If
        ' The first press in the element stage moves to the node stage with the cursor reset to
        ' the top-left; a press in the node stage leaves the form.
        If KStage < 1 Then
            Inum = 0
            Jnum = 0
            Kchange = 0
            KStage = KStage + 1
            PDatDisp()
            Exit Sub
        End If

        Dim Tors2DDat1 As New Tors2DDat1
        Tors2DDat1.Show()
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Leaves without storing grid edits made since the last store.
        Dim Tors2DDat1 As New Tors2DDat1
        Tors2DDat1.Show()
        Me.Close()
    End Sub

    Private Sub Tors2DDat2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        KStage = 0
        EDatDisp()

    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        PasteTreat()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        CancelTreat()
    End Sub

    Private Sub DataGrid1_KeyDown1(sender As Object, e As KeyEventArgs) Handles DataGrid1.KeyDown
        ' Ctrl+V in the grid goes through PasteTreat so pasted cells reach the arrays and the
        ' snapshot is taken.
        If ((e.Modifiers And Keys.Control) = Keys.Control _
            AndAlso e.KeyCode = Keys.V) Then
            PasteTreat()
        End If
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub DataGrid1_MouseUp1(sender As Object, e As MouseEventArgs) Handles DataGrid1.MouseUp
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Stores first so the factor multiplies the values currently typed in the grid.
        PDatStore()
        Dim Cmsg As String = "座標値に一括掛算する定数値を入力してください。"
        Dim Cvl As String
        Dim I As Integer
        Dim Vinp As Single
        Try
            Cvl = InputBox(Cmsg, "一括定数掛算", "", -1, -1)
            ' An empty reply, which is also what cancelling the box returns, leaves the
            ' coordinates unchanged.
            If Cvl = "" Then
                Exit Sub
            Else
                Vinp = Val(Cvl)
            End If
        Catch
            Exit Sub
        End Try
        ' A factor of 0, including any non-numeric reply read by Val, is ignored rather than
        ' zeroing every coordinate.
        If Vinp = 0.0 Then
            Exit Sub
        End If
        For I = 1 To Npoint
            ' Both coordinates are scaled by the same factor; with 2, the point (1.5, -3) becomes
            ' (3, -6).
            X(I) = Vinp * X(I)
            Y(I) = Vinp * Y(I)
        Next I
        KdataChange = 1
        Kchange = 1
        ' Redisplay scrolls back to the top row while keeping the current horizontal scroll.
        Inum = 0
        Jnum = DataGrid1.FirstDisplayedScrollingColumnIndex
        PDatDisp()
    End Sub
End Class
