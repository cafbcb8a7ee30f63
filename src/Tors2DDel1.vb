Option Strict Off
Option Explicit On

''' <summary>
''' Deletes the elements whose numbers are given, and the nodes no remaining element uses; the rest
''' are numbered again in their old order.
''' </summary>
Partial Public Class Tors2DDel1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim I, J, K, Ne, Np As Integer
        Dim Swd() As String = TextBox1.Text.Split(New Char() {","c, " "c}, StringSplitOptions.RemoveEmptyEntries)

        ReDim Kdel(Nelem)
        Ndel = 0
        For I = 0 To Swd.Length - 1
            K = Val(Swd(I))
            If K < 1 Or K > Nelem Then
                MsgBox("要素番号" & Str(K) & "はありません！", , "データエラー")
                Exit Sub
            End If
            If Kdel(K) = 0 Then Ndel = Ndel + 1
            Kdel(K) = 1
        Next I
        If Ndel = 0 Then
            MsgBox("削除する要素番号が入力されていません！", , "データエラー")
            Exit Sub
        End If

        ' Knew first marks the nodes still used, then holds their new numbers.
        Dim Knew(Npoint) As Integer
        Ne = 0
        For I = 1 To Nelem
            If Kdel(I) = 0 Then
                Ne = Ne + 1
                For J = 1 To 8
                    NNelem(Ne, J) = NNelem(I, J)
                    Knew(NNelem(I, J)) = 1
                Next J
            End If
        Next I
        Np = 0
        For I = 1 To Npoint
            If Knew(I) > 0 Then
                Np = Np + 1
                Knew(I) = Np
                X(Np) = X(I)
                Y(Np) = Y(I)
            End If
        Next I
        For I = 1 To Ne
            For J = 1 To 8
                NNelem(I, J) = Knew(NNelem(I, J))
            Next J
        Next I
        ModelResize(Np, Ne)
        KdataChange = 1
        MsgBox("要素を削除しました。" & Cr & "要素数" & Str(Nelem) & "、節点数" & Str(Npoint), , "要素の削除")
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
