' Form where the user picks an input data file and a result (.rep) file, then runs the
' post-processing step selected by Tors2DCom.KindPost: open the contour form, write a rounded copy
' of the result file, or show key values that can be copied to the clipboard. Button1_Click checks
' that both files open, loads the input data through Tors2DCom, sizes Tf, and then dispatches. The
' result-file routines search for fixed marker lines and read a fixed number of lines after each
' one. A dialog reports acceptance only through Tors2DCom.KfileOK, which callers reset to 0 before
' showing the dialog and test afterwards.
Partial Public Class Tors2DPost

    ''' <summary>
    ''' Builds Tors2DCom.CalcRes from several parts of the result file, joined with Tors2DCom.Cr.
    ''' These are the second line, used as the title (the first line is discarded), the
    ''' section-constant marker and the 18 lines after it, and the maximum-value marker and the 5
    ''' lines after it.
    ''' </summary>
    Private Sub ResDataKeyDisp()

        Dim Str1 As String = ""
        Dim I As Integer
        Dim rdReader As System.IO.StreamReader 'Read

        rdReader = New System.IO.StreamReader(Tors2DCom.Fy)
        Try
            'Title，CalcRes 
            Str1 = rdReader.ReadLine()
            Tors2DCom.Title = rdReader.ReadLine()
            Tors2DCom.CalcRes = Tors2DCom.Title

            ' Lines before the marker are skipped, but the marker line itself is added to the
            ' text.
            Do
                Str1 = rdReader.ReadLine()
                ' A file without the marker ends in an error, not in a search past its end.
                If Str1 Is Nothing Then Throw New System.IO.EndOfStreamException()
            Loop While Str1 <> "＊＊ 断面定数 ＊＊"

            Tors2DCom.CalcRes = Tors2DCom.CalcRes + Tors2DCom.Cr + Str1
            For I = 1 To 18
                Str1 = rdReader.ReadLine()
                Tors2DCom.CalcRes = Tors2DCom.CalcRes + Tors2DCom.Cr + Str1
            Next I
            Do
                Str1 = rdReader.ReadLine()
                If Str1 Is Nothing Then Throw New System.IO.EndOfStreamException()
            Loop While Str1 <> "＜最大値データ＞"

            Tors2DCom.CalcRes = Tors2DCom.CalcRes + Tors2DCom.Cr + Str1
            For I = 1 To 5
                Str1 = rdReader.ReadLine()
                Tors2DCom.CalcRes = Tors2DCom.CalcRes + Tors2DCom.Cr + Str1
            Next I
            Tors2DCom.CalcRes = Tors2DCom.CalcRes + Tors2DCom.Cr
        Finally
            rdReader.Close()
        End Try

        Str1 = Tors2DCom.CalcRes + Tors2DCom.Cr + Tors2DCom.Cr + _
                "クリップボードにコピーしますか？"
        ' The dialog shows the collected text followed by a question. Yes copies only CalcRes,
        ' without the question, as plain text.
        If MsgBox(Str1, MsgBoxStyle.YesNo, "解析結果の主要値表示") = _
            MsgBoxResult.Yes Then
            Clipboard.SetData(DataFormats.Text, Tors2DCom.CalcRes)
        End If

    End Sub


    ''' <summary>
    ''' Copies fyy to fxx and rounds numeric fields through Tors2DCom.RoundTreat using the kind and
    ''' nx that ResDataTreat chose. Lines up to and including the shear-stress marker are copied
    ''' verbatim. After one header line come Npoint point rows, then four lines copied verbatim,
    ''' then three value records, then one final line. Input after that final line is not copied.
    ''' </summary>
    Private Sub ResFileMakeU _
     (ByVal fyy As String, ByVal fxx As String, ByVal kind As Integer, ByVal nx As Integer)
        Dim Stn1 As String = ""
        Dim I, J As Integer
        Dim AN As Single
        Dim M As Integer

        Dim rdReader As System.IO.StreamReader 'Read
        Dim aryTxt As String() 'array version
        Dim wrWriter As System.IO.StreamWriter 'Write
        rdReader = New System.IO.StreamReader(fyy)
        wrWriter = New System.IO.StreamWriter(fxx)
        Try
            '＊＊ 剪断応力 ＊＊
            Do
                Stn1 = rdReader.ReadLine()
                ' A file without the marker ends in an error, not in a search past its end.
                If Stn1 Is Nothing Then Throw New System.IO.EndOfStreamException()
                wrWriter.WriteLine(Stn1)
            Loop While Stn1 <> "＊＊ 剪断応力 ＊＊"
            'ヘッダー
            Stn1 = rdReader.ReadLine()
            wrWriter.WriteLine(Stn1)
            '座標別最大値
            For J = 1 To Tors2DCom.Npoint
                Stn1 = rdReader.ReadLine()
                '次を追加
                aryTxt = Stn1.Split(","c)
                ' Field 0 of the source row is dropped and replaced by the point number J. Str
                ' adds a leading space for non-negative numbers, so J = 1 becomes " 1". Fields 1
                ' to 3 follow, each preceded by ",  ".
                Stn1 = Str(J)
                For I = 1 To 3
                    AN = CSng(aryTxt(I))
                    ' The value written out is AN as it stands after the RoundTreat call.
                    Tors2DCom.RoundTreat(kind, nx, AN)
                    Stn1 = Stn1 + ",  " + Str(AN)
                Next I
                wrWriter.WriteLine(Stn1)
            Next J
            '＜最大値データ＞、
            'ヘッダー，ここは特殊な扱い
            For I = 1 To 4
                Stn1 = rdReader.ReadLine()
                wrWriter.WriteLine(Stn1)
            Next I


            '３レコード
            For I = 1 To 3
                Stn1 = rdReader.ReadLine()
                '次を追加
                aryTxt = Stn1.Split(","c)
                AN = CSng(aryTxt(1))
                Tors2DCom.RoundTreat(kind, nx, AN)
                M = CInt(aryTxt(2))
                Stn1 = aryTxt(0) + ",  "
                ' These pads place the value after column 10 and the integer after column 30. For
                ' example, label "X" gives "X,  " (length 4), so 6 spaces are added. If the text
                ' is already longer than the target width, Space receives a negative count and
                ' raises ArgumentException.
                Stn1 = Stn1 + Space(10 - Len(Stn1)) + Str(AN) + ",  "
                Stn1 = Stn1 + Space(30 - Len(Stn1)) + Str(M)

                wrWriter.WriteLine(Stn1)
            Next I
            'End of File
            Stn1 = rdReader.ReadLine()
            ' If the source has already ended, ReadLine returns Nothing and WriteLine writes just
            ' an empty line.
            wrWriter.WriteLine(Stn1) 'EOF
        Finally
            rdReader.Close()
            wrWriter.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Scans the three records after the maximum-value marker and its two following lines, and
    ''' keeps the largest absolute value found in field 1. It scales that value by 1E-6 to get the
    ''' rounding unit U2C, which goes to RoundPrep together with Kpw and Npw. Those two variables
    ''' are then passed as kind and nx to ResFileMakeU. For example, a largest magnitude of 0.0123
    ''' gives U2C = 1.23E-8.
    ''' </summary>
    Private Sub ResDataTreat()
        Const NumDim As Integer = 3
        Dim I, Kpw, Npw As Integer
        Dim Stn1, Fxx, Fyy As String
        Dim U1LIM As Single = 0.000001F
        Dim U1, TU, U2C As Single

        Stn1 = ""

        Dim rdReader As System.IO.StreamReader 'Read
        rdReader = New System.IO.StreamReader(Tors2DCom.Fy)

        Try
            Do
                Stn1 = rdReader.ReadLine()
                ' A file without the marker ends in an error, not in a search past its end.
                If Stn1 Is Nothing Then Throw New System.IO.EndOfStreamException()
            Loop While Stn1 <> "＜最大値データ＞"
            Stn1 = rdReader.ReadLine()
            Stn1 = rdReader.ReadLine()

            ' TU starts at 0, so if all three values are zero, U2C is 0 as well.
            TU = 0.0
            For I = 1 To NumDim

                Stn1 = rdReader.ReadLine()
                Dim aryTxt As String() = Stn1.Split(","c)
                U1 = Math.Abs(CSng(aryTxt(1)))
                If U1 > TU Then TU = U1
            Next
        Finally
            rdReader.Close()
        End Try
        '=============================================
        '得られた変位を見て端数処理の最小単位を決める
        '=============================================
        U2C = TU * U1LIM
        Tors2DCom.RoundPrep(Kpw, Npw, U2C)
        '=============================================
        '＜最大値データ＞について行う
        '=============================================
        Tors2DCom.KfileOK = 0
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Tors2DCom.Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If Tors2DCom.KfileOK > 0 Then
            Fyy = SaveFileDialog1.FileName
            ' The rounded copy goes to a buffer in DirOpen first, and then replaces Fyy. This lets
            ' Fyy be the same path as Fy, because the source has been fully read and closed before
            ' Fyy is deleted.
            Fxx = Tors2DCom.DirOpen & "ResFileBuf.dat"
            ResFileMakeU(Tors2DCom.Fy, Fxx, Kpw, Npw)
            If System.IO.File.Exists(Fyy) Then
                System.IO.File.Delete(Fyy)
            End If
            System.IO.File.Copy(Fxx, Fyy)
            System.IO.File.Delete(Fxx)
            Stn1 = "端数処理した解析結果のファイル出力が終了しました。"
            MsgBox(Stn1, , "ファイル出力理完了")
        End If

    End Sub

    Private Sub Button1_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Msg1, Fzz As String
        Dim I, Ighost As Integer

        Tors2DCom.Fm = TextBox1.Text
        Tors2DCom.Fy = TextBox2.Text

        ' Each file is opened and closed only as a test. The first failure names which file failed
        ' (入力 for input, 結果 for result), clears KfileOK and stops.
        For I = 1 To 2
            If I = 1 Then
                Fzz = Tors2DCom.Fm
            Else
                Fzz = Tors2DCom.Fy
            End If
            Try
                Dim Finp As System.IO.StreamReader 'Read
                Finp = New System.IO.StreamReader(Fzz)
                Finp.Close()
            Catch
                If I = 1 Then
                    Msg1 = "入力"
                Else
                    Msg1 = "結果"
                End If
                Tors2DCom.KfileOK = 0
                Msg1 = Msg1 + "データファイルが開けません！"
                MsgBox(Msg1, MsgBoxStyle.OkOnly, "オープンエラー")
                Exit Sub
            End Try
        Next I
        Ighost = 0
        ' Any exception thrown while loading the input data is reduced to Ighost = -1, followed by
        ' a generic error message.
        Try
            Tors2DCom.DfileInputU(Tors2DCom.Fm)
        Catch stError As Exception
            Ighost = -1
        End Try
        '======================================
        If Ighost < 0 Then
            Tors2DCom.KfileOK = 0
            Msg1 = "入力データファイルを読み込めません！"
            MsgBox(Msg1, MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        Tors2DCom.TmpFileOut()
        ' ReDim with Nall gives indices 0 to Nall. For example, Ndim 2 and Npoint 100 give 201
        ' elements.
        Tors2DCom.Nall = Tors2DCom.Ndim * Tors2DCom.Npoint
        ReDim Tors2DCom.Tf(Tors2DCom.Nall)
        '======================================

        Try
            ' Case 1 opens the contour form without waiting for it, and this form then closes. A
            ' KindPost value outside 1 to 3 simply closes the form.
            Select Case Tors2DCom.KindPost
                Case 1  '等高線作成ボタンが ON の場合
                    'Tors2DPos1 ページセット
                    Dim frmTors2DPos1 As New Tors2DPos1
                    frmTors2DPos1.Show()
                Case 2  '解析結果の端数処理ボタンが ON の場合
                    ResDataTreat()
                Case 3  '解析結果を表示ボタンが ON の場合
                    ResDataKeyDisp()

            End Select
        Catch ex As System.IO.EndOfStreamException
            ' The result file lacks a marker that the rounding or the key values look for.
            Tors2DCom.KfileOK = 0
            MsgBox("結果データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End Try
        ' Reached only when no step exited early.
        Me.Close()

    End Sub

    Private Sub Button2_Click _
  (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Selecting an input file also derives the result file name: Tors2DCom.FileName produces a
    ''' stem, and ".rep" is appended.
    ''' </summary>
    Private Sub Button3_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Stn1 As String

        Stn1 = ""
        Tors2DCom.KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Tors2DCom.Fm
        OpenFileDialog1.ShowDialog()

        If Tors2DCom.KfileOK > 0 Then
            Tors2DCom.Fm = OpenFileDialog1.FileName
            TextBox1.Text = Tors2DCom.Fm
            If Tors2DCom.Fm <> "" Then
                Call Tors2DCom.FileName(Tors2DCom.Fm, Stn1)
                Tors2DCom.Fy = Stn1 + ".rep"
                TextBox2.Text = Tors2DCom.Fy
            End If

        End If


    End Sub

    ''' <summary>
    ''' Changes only the result file and leaves the input file as it is. The current result path is
    ''' preselected in the dialog when one is set.
    ''' </summary>
    Private Sub Button4_Click _
 (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Tors2DCom.KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        OpenFileDialog1.FilterIndex = 2

        If TextBox2.Text <> "" Then
            OpenFileDialog1.FileName = TextBox2.Text
        End If

        OpenFileDialog1.ShowDialog()

        If Tors2DCom.KfileOK > 0 Then
            Tors2DCom.Fy = OpenFileDialog1.FileName
            TextBox2.Text = Tors2DCom.Fy
        End If

    End Sub

    ''' <summary>
    ''' If Fm is empty, the file names are restored with TmpFileIn. The label follows KindPost, and
    ''' Fy is derived only when it is empty, so a result file chosen earlier is kept.
    ''' </summary>
    Private Sub Tors2DPost_Load _
   (ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Stn1 As String = ""

        If Tors2DCom.Fm = "" Then
            Tors2DCom.TmpFileIn()
        End If


        Select Case Tors2DCom.KindPost
            Case 1
                Label1.Text = "等高線図の作成"
            Case 2
                Label1.Text = "解析結果の端数処理"
            Case 3
                Label1.Text = "解析結果の主要値表示"
        End Select
        TextBox1.Text = Tors2DCom.Fm
        If Tors2DCom.Fm <> "" And Tors2DCom.Fy = "" Then
            Call Tors2DCom.FileName(Tors2DCom.Fm, Stn1)
            Tors2DCom.Fy = Stn1 + ".rep"
        End If
        TextBox2.Text = Tors2DCom.Fy


    End Sub

    ''' <summary>
    ''' FileOk is raised only when the user accepts a file. It sets the flag that the caller tests
    ''' after ShowDialog returns.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk _
    (ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Tors2DCom.KfileOK = 1

    End Sub

    Private Sub SaveFileDialog1_FileOk _
  (ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        Tors2DCom.KfileOK = 1
    End Sub


End Class
