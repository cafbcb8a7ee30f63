' Main menu form for a two-dimensional torsion analysis program. It opens the data-entry,
' calculation, drawing and post-processing forms, passing each one its mode through shared
' variables such as InOut, KindPost and Fm that the form reads when it opens. It also manages a
' list of up to six data files shown as menu items, and a backup option that is saved to the
' options file. On load the options are read first, then the file list, and the menu is rebuilt
' again only when KnewUFileB is set.
Option Strict Off
Option Explicit On

Public Class Tors2DMenu

	''' <summary>
	''' Sets kh to 1 if any element lists the side n1-n2-n3 in that direction in its eight-node list
	''' NNelem(n, 1..8), and to 0 otherwise. Corner nodes sit at odd positions and mid-side nodes at
	''' the even position after them.
	''' </summary>
	Private Sub SideSearch(ByRef kh As Integer, ByVal n1 As Integer, ByVal n2 As Integer, ByVal n3 As Integer)

		Dim n, j5 As Integer
		Dim j4, j6 As Integer

		kh = 0

		For n = 1 To Nelem
			For j5 = 1 To 7 Step 2
				If NNelem(n, j5) = n1 Then
					j4 = NNelem(n, j5 + 1)
					' The last corner (position 7) pairs with mid-side node 8 and wraps to corner
					' 1. For example, j5 = 7 gives j4 = NNelem(n, 8) and j6 = 1.
					If j5 < 7 Then
						j6 = j5 + 2
					Else
						j6 = 1
					End If
					If j4 = n2 And NNelem(n, j6) = n3 Then
						kh = 1
						' This Exit For leaves only the inner loop, so the check on kh is needed
						' to stop the outer loop as well.
						Exit For
					End If
				End If
			Next
			If kh > 0 Then Exit For
		Next
	End Sub

	Private Sub UFileBOpen(ByVal i As Integer)
		Dim kh As Integer

		' The same unsaved-data check as the read menu comes first.
		DataStoreCheck(kh)
		If kh = MsgBoxResult.No Then Exit Sub

		' The chosen file name goes into Fm and InOut is set to 0, so AnalDat6 opens exactly as it
		' does from the read menu.
		Fm = UFileB(i)
		InOut = 0
		Dim AnalDat6 As New AnalDat6
		AnalDat6.Show()
	End Sub

	''' <summary>
	''' Each of the six slots becomes an enabled menu item captioned with its index, such as "2:
	''' name". An empty slot is disabled and given blank text.
	''' </summary>
	Private Sub UFileBtreat()

		If UFileB(1) <> "" Then
			UseFileB1.Enabled = True
			UseFileB1.Text = "1: " & UFileB(1)
		Else
			UseFileB1.Enabled = False
			UseFileB1.Text = ""
		End If

		If UFileB(2) <> "" Then
			UseFileB2.Enabled = True
			UseFileB2.Text = "2: " & UFileB(2)
		Else
			UseFileB2.Enabled = False
			UseFileB2.Text = ""
		End If

		If UFileB(3) <> "" Then
			UseFileB3.Enabled = True
			UseFileB3.Text = "3: " & UFileB(3)
		Else
			UseFileB3.Enabled = False
			UseFileB3.Text = ""
		End If


		If UFileB(4) <> "" Then
			UseFileB4.Enabled = True
			UseFileB4.Text = "4: " & UFileB(4)
		Else
			UseFileB4.Enabled = False
			UseFileB4.Text = ""
		End If

		If UFileB(5) <> "" Then
			UseFileB5.Enabled = True
			UseFileB5.Text = "5: " & UFileB(5)
		Else
			UseFileB5.Enabled = False
			UseFileB5.Text = ""
		End If

		If UFileB(6) <> "" Then
			UseFileB6.Enabled = True
			UseFileB6.Text = "6: " & UFileB(6)
		Else
			UseFileB6.Enabled = False
			UseFileB6.Text = ""
		End If

		' Clearing the flag stops the Popup handler from rebuilding the items until something sets
		' KnewUFileB again.
		KnewUFileB = 0

	End Sub

	Private Sub MenuFile0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile0.Click

		Dim kh As Integer

		DataStoreCheck(kh)
		' A No from DataStoreCheck cancels the action; the same check guards the
		' analysis, post-processing and exit.
		If kh = MsgBoxResult.No Then Exit Sub

		InOut = 0
		Dim AnalDat6 As New AnalDat6
		AnalDat6.Show()

	End Sub

	Private Sub MenuFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile1.Click

		Dim Tors2DDat1 As New Tors2DDat1
		Tors2DDat1.Show()

	End Sub

	Private Sub MenuFile3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile3.Click

		' This uses the same AnalDat6 form as the read menu, but with InOut = 1 and without the
		' unsaved-data check.
		InOut = 1
		Dim AnalDat6 As New AnalDat6
		AnalDat6.Show()

	End Sub

	Private Sub MenuFile5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile5.Click

		' Elem2DPrep has to run before the drawing form is created.
		Call Elem2DPrep()
		Dim Frm As New Elem2DDraw
		Frm.Show()

	End Sub

	Private Sub MenuFile6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile6.Click

		Dim AnalDat8 As New AnalDat8
		AnalDat8.Show()

	End Sub

	Private Sub MenuFile7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile7.Click

		Dim Tors2DDat9 As New Tors2DDat9
		Tors2DDat9.Show()

	End Sub

	Private Sub MenuFile8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile8.Click

		Dim kh As Integer

		' The kh result is not used here.
		DataCheck(1, kh)

	End Sub

    Private Sub Tors2DMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim text As String    '表示用文字

        ' DirOpen starts at the executable's folder.
        DirOpen = System.Windows.Forms.Application.StartupPath

        Dim comT1 As String = "一様断面軸の捩り弾性解析"   '表示用文字（共用）
        Dim comT2 As String = "節点の剪断応力を算出"
        Dim comT3 As String = "各種の断面定数も出力"
        Dim comT4 As String = "四角形８節点ｱｲｿﾊﾟﾗﾒﾄﾘｯｸ要素使用"
        Cr = vbCrLf
        text = comT1 & Cr & Cr & comT2 & Cr & Cr & comT3
        Label1.Text = text & Cr & Cr & comT4

        ' KdataBackup defaults to 1 and keeps that value unless OptFileIn changes it. The menu
        ' check then reflects the result.
        KdataBackup = 1
        OptFileIn()
        If KdataBackup > 0 Then
            MenuItem2.Checked = True
        End If

        '使用データファイル名の読み込み

        UseFileBIn()
        UFileBtreat()

    End Sub

    Private Sub MenuCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCal.Click

        Dim kh As Integer

        DataStoreCheck(kh)
        If kh = MsgBoxResult.No Then Exit Sub

        Dim Frm As New Tors2DCalc
        Frm.Show()

    End Sub

    Private Sub MenuContour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuContour.Click

        Dim kh As Integer

        DataStoreCheck(kh)
        If kh = MsgBoxResult.No Then Exit Sub

        ' KindPost is set before the form is shown so that Tors2DPost knows which of its three
        ' outputs (1, 2 or 3) to produce.
        KindPost = 1
        Dim Frm As New Tors2DPost
        Frm.Show()

    End Sub

    Private Sub MenuPostM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostM.Click

        Dim kh As Integer

        DataStoreCheck(kh)
        If kh = MsgBoxResult.No Then Exit Sub

        KindPost = 2
        Dim Frm As New Tors2DPost
        Frm.Show()

    End Sub

    Private Sub MenuPostKD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostKD.Click

        Dim kh As Integer

        DataStoreCheck(kh)
        If kh = MsgBoxResult.No Then Exit Sub

        KindPost = 3
        Dim Frm As New Tors2DPost
        Frm.Show()
    End Sub

    Private Sub MenuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEnd.Click

        Dim kh As Integer

        DataStoreCheck(kh)
        If kh = MsgBoxResult.No Then Exit Sub

        End

    End Sub

    Private Sub UseFileB1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB1.Click
        UFileBOpen(1)
    End Sub
    Private Sub UseFileB2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB2.Click
        UFileBOpen(2)
    End Sub
    Private Sub UseFileB3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB3.Click
        UFileBOpen(3)
    End Sub
    Private Sub UseFileB4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB4.Click
        UFileBOpen(4)
    End Sub
    Private Sub UseFileB5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB5.Click
        UFileBOpen(5)
    End Sub
    Private Sub UseFileB6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB6.Click
        UFileBOpen(6)
    End Sub

    Private Sub UseFileB_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB.Popup
        If KnewUFileB > 0 Then UFileBtreat()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click

        ' The check mark and KdataBackup are flipped together, so the check stays equal to
        ' KdataBackup > 0. OptFileOut then saves the new setting.
        If MenuItem2.Checked Then
            MenuItem2.Checked = False
            KdataBackup = 0
        Else
            MenuItem2.Checked = True
            KdataBackup = 1
        End If

        OptFileOut()

    End Sub

    Private Sub MenuFile11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile11.Click

        ' The deletion form opens only when at least one element and one point exist. Otherwise an
        ' error box reports that no structure data has been entered.
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If

        Dim Tors2DDel1 As New Tors2DDel1
        Tors2DDel1.Show()

    End Sub

End Class
