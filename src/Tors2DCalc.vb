Option Strict Off
Option Explicit On

''' <summary>
''' Dialog before the torsion analysis: names the input data file Fm and the result file Fy, reads
''' and checks the model, then opens Tors2DCal3, which runs the calculation.
''' </summary>
Partial Public Class Tors2DCalc

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim num As Integer

        Fm = TextBox1.Text
        Fy = TextBox2.Text
        ' A file that cannot be opened or read, or is not a data file, stops here with a message.
        If Not DfileInputCheck(Fm) Then Exit Sub
        ' DataCheck shows the errors itself; kdisp 0 keeps the OK message away.
        DataCheck(0, num)
        If num > 0 Then Exit Sub
        TmpFileOut()

        Dim Frm As New Tors2DCal3
        Frm.Show()
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Stn1 As String = ""

        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = TextBox1.Text
        OpenFileDialog1.ShowDialog()

        If KfileOK > 0 Then
            TextBox1.Text = OpenFileDialog1.FileName
            ' A new input file replaces the result file name chosen before.
            FileName(TextBox1.Text, Stn1)
            TextBox2.Text = Stn1 + ".rep"
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        KfileOK = 0
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = TextBox2.Text
        SaveFileDialog1.ShowDialog()

        If KfileOK > 0 Then
            TextBox2.Text = SaveFileDialog1.FileName
        End If

    End Sub

    Private Sub Tors2DCalc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Stn1 As String = ""

        If Fm = "" Then
            TmpFileIn()
        End If
        TextBox1.Text = Fm
        If Fm <> "" And Fy = "" Then
            FileName(Fm, Stn1)
            Fy = Stn1 + ".rep"
        End If
        TextBox2.Text = Fy

    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
