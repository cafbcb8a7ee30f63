Option Strict Off
Option Explicit On

''' <summary>
''' Moves the whole model by the distances given in X and Y.
''' </summary>
Partial Public Class AnalDat8

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim I As Integer
        Dim Xm, Ym As Single

        ' Both counts must be at least one, so with no model the data error shows and neither the
        ' coordinates nor KdataChange change.
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If
        ' Val gives 0 for an empty or non-numeric box, so a blank box leaves that direction
        ' unmoved.
        Xm = Val(TextBox1.Text)
        Ym = Val(TextBox2.Text)
        For I = 1 To Npoint
            X(I) = X(I) + Xm
            Y(I) = Y(I) + Ym
        Next I
        KdataChange = 1
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
