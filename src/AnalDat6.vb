Option Strict Off
Option Explicit On

''' <summary>
''' Reads the data file Fm into the model (InOut = 0) or saves the model to it (InOut = 1), and
''' puts the file first in the recently used list.
''' </summary>
Partial Public Class AnalDat6

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Stn1 As String = ""

        If TextBox1.Text = "" Then
            MsgBox("ファイル名が指定されていません！", , "ファイル名エラー")
            Exit Sub
        End If
        Fm = TextBox1.Text
        FileName(Fm, Stn1)

        If InOut = 0 Then
            ' A refused or unreadable file leaves the model as it was.
            If Not DfileInputCheck(Fm) Then Exit Sub
        Else
            If Nelem < 1 Or Npoint < 1 Then
                MsgBox("構造データが入力されていません！", , "データエラー")
                Exit Sub
            End If
            ' The old file is kept beside the new one as name.bak.
            If KdataBackup > 0 And System.IO.File.Exists(Fm) Then
                System.IO.File.Copy(Fm, Stn1 + ".bak", True)
            End If
            DfileOutU(Fm)
        End If
        ' The result file name follows the input file name.
        Fy = Stn1 + ".rep"
        KdataChange = 0

        UFileB(0) = Fm
        UFileAddB()
        KnewUFileB = 1
        TmpFileOut()
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Dlg As FileDialog

        If InOut = 0 Then
            Dlg = OpenFileDialog1
        Else
            Dlg = SaveFileDialog1
        End If
        KfileOK = 0
        Dlg.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        Dlg.FilterIndex = 2
        Dlg.FileName = TextBox1.Text
        Dlg.ShowDialog()

        If KfileOK > 0 Then
            TextBox1.Text = Dlg.FileName
        End If

    End Sub

    Private Sub AnalDat6_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If InOut = 0 Then
            Label1.Text = "データファイル読み込み"
        Else
            Label1.Text = "ファイルへ保存"
        End If
        TextBox1.Text = Fm

    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
