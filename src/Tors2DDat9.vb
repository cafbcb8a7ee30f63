Option Strict Off
Option Explicit On

''' <summary>
''' Joins the model in the file Fadd to the current model: its nodes that lie on nodes of the
''' current model become those nodes, the others and its elements follow the current ones.
''' </summary>
Partial Public Class Tors2DDat9

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim I, J, Np, Ne, Npa, Nea, Nnew As Integer
        Dim Ttl As String = Title
        Dim Gs As Single = Gshear, Tm As Single = TMoment
        Dim Ng As Integer = Ngaus, Nd As Integer = Ndim
        Dim NNc(,) As Integer = NNelem
        Dim Xc() As Single = X, Yc() As Single = Y

        Fadd = TextBox1.Text
        Np = Npoint
        Ne = Nelem
        ' A refused or unreadable file leaves the current model as it was.
        If Not DfileInputCheck(Fadd) Then Exit Sub

        If Ne >= 1 And Np >= 1 Then
            Npa = Npoint
            Nea = Nelem
            Dim NNa(,) As Integer = NNelem
            Dim Xa() As Single = X, Ya() As Single = Y
            Title = Ttl
            Gshear = Gs
            TMoment = Tm
            Ngaus = Ng
            Ndim = Nd
            NNelem = NNc
            X = Xc
            Y = Yc
            Npoint = Np
            Nelem = Ne
            ' Kn holds the joined number of each node of the added model.
            Dim Kn(Npa) As Integer
            Nnew = Np
            For I = 1 To Npa
                For J = 1 To Np
                    If Xc(J) = Xa(I) And Yc(J) = Ya(I) Then
                        Kn(I) = J
                        Exit For
                    End If
                Next J
                If Kn(I) = 0 Then
                    Nnew = Nnew + 1
                    Kn(I) = Nnew
                End If
            Next I
            ModelResize(Nnew, Ne + Nea)
            For I = 1 To Npa
                X(Kn(I)) = Xa(I)
                Y(Kn(I)) = Ya(I)
            Next I
            For I = 1 To Nea
                For J = 1 To 8
                    NNelem(Ne + I, J) = Kn(NNa(I, J))
                Next J
            Next I
        End If
        KdataChange = 1
        MsgBox("構造を合成しました。" & Cr & "要素数" & Str(Nelem) & "、節点数" & Str(Npoint), , "構造の合成")
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = TextBox1.Text
        OpenFileDialog1.ShowDialog()

        If KfileOK > 0 Then
            TextBox1.Text = OpenFileDialog1.FileName
        End If

    End Sub

    Private Sub Tors2DDat9_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = Fadd
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
