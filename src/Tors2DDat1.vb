Option Strict Off
Option Explicit On

''' <summary>
''' Header values of the model (title, counts, shear modulus, torque); leads to the element and node
''' grids of Tors2DDat2.
''' </summary>
Partial Public Class Tors2DDat1

    Private Function DataStore() As Boolean
        Dim Np, Ne As Integer
        Dim Gs, Tm As Single

        Np = Val(TextBox2.Text)
        Ne = Val(TextBox3.Text)
        Gs = Val(TextBox4.Text)
        Tm = Val(TextBox5.Text)
        ' Tors2DDat2 needs at least one row in each grid.
        If Np < 1 Or Ne < 1 Then
            MsgBox("節点数と要素数は１以上を入力してください！", , "データエラー")
            Return False
        End If
        If Title <> TextBox1.Text Or Np <> Npoint Or Ne <> Nelem Or Gs <> Gshear Or Tm <> TMoment Then
            KdataChange = 1
        End If
        Title = TextBox1.Text
        If Np <> Npoint Or Ne <> Nelem Then ModelResize(Np, Ne)
        Gshear = Gs
        TMoment = Tm
        ' Tors2DCal3 uses Ndim in BandWidth2 before InitialSet1 sets it.
        If Ndim = 0 Then Ndim = 1
        If Ngaus = 0 Then Ngaus = 3
        Return True
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not DataStore() Then Exit Sub
        Dim Tors2DDat2 As New Tors2DDat2
        Tors2DDat2.Show()
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not DataStore() Then Exit Sub
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub Tors2DDat1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = Title
        TextBox2.Text = LTrim(Str(Npoint))
        TextBox3.Text = LTrim(Str(Nelem))
        TextBox4.Text = LTrim(Str(Gshear))
        TextBox5.Text = LTrim(Str(TMoment))
    End Sub

End Class
