' Shows a window that draws a mesh of eight-node 2D elements into an off-screen bitmap and lets
' the user pan, zoom, select a region to enlarge, undo, print and switch the window size. Every
' full draw goes through DrawExecute. It reads the label options from the controls, refits the
' axis limits when InitFlag is 0, draws each flagged element, and records the shown range and
' options in a history of up to nine slots indexed by Nstore. Wheel zoom and middle-button pan
' only rescale or shift the finished bitmap on screen, tracked by DrawRatio, Xmove and Ymove. A
' confirmed selection or a button press redraws the bitmap and resets them.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Public Class Elem2DDraw

    ''' <summary>
    ''' Off-screen drawing that the picture box shows and that zoom, pan and printing reuse; it is
    ''' recreated whenever the picture box changes size.
    ''' </summary>
    Dim PicImage As Bitmap
    ''' <summary>
    ''' 0 makes the next DrawExecute recompute the axis limits; InitDrawExe sets it to 1, so later
    ''' repaints keep the same limits.
    ''' </summary>
    Dim InitFlag As Integer
    Dim KmouseDrag As Integer
    ''' <summary>
    ''' Index of the current history slot, 0 to 8; DrawExecute writes the displayed state into this
    ''' slot on every draw.
    ''' </summary>
    Dim Nstore As Integer
    ''' <summary>
    ''' Screen scale of the bitmap under wheel zoom; 1 after every full draw.
    ''' </summary>
    Dim DrawRatio As Single
    ''' <summary>
    ''' Middle-button pan: Xm0/Ym0 is the press point and Xm1/Ym1 the last position that passed the
    ''' move threshold.
    ''' </summary>
    Dim Xm0, Ym0, Xm1, Ym1 As Single
    Dim Xmb, Ymb As Single
    ' Press point of a left-button drag, the fixed corner of the selection.
    Dim Xma, Yma As Single
    ''' <summary>
    ''' Screen offset of the bitmap's top-left corner, committed only when a pan ends or the wheel
    ''' turns.
    ''' </summary>
    Dim Xmove, Ymove As Single
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' Per-slot copy of the element draw flags, indexed (slot, element); only the KE1..KE2 range of
    ''' a slot is written or restored.
    ''' </summary>
    Dim KdrawStore(,) As Integer
    Dim KE1Store(8), KE2Store(8), KdispStore(8), KsizeStore(8) As Integer

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Printing runs PrintDocument1_PrintPage, which prints the bitmap as it is, without the
        ' wheel zoom or pan.
        PrintDocument1.Print()

        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim K2 As Integer

        ' Selects every element and starts a new history slot; InitFlag 0 refits the axes to the
        ' full mesh.
        KE1 = 1
        KE2 = Nelem
        For K2 = 1 To Nelem
            KdrawElem(K2) = 1
        Next K2

        Nstore = Nstore + 1

        InitFlag = 0
        InitDrawExe()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        ' Starts a new history slot and redraws with whatever size and label choice the controls
        ' now hold; InitFlag stays as it is, so the axis limits are kept after the first draw.
        Nstore = Nstore + 1

        InitDrawExe()

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim K2 As Integer

        ' Undo. Each draw saved its state at the then-current Nstore, so stepping back one slot
        ' gives the previous view. For example, after loading (slot 0) and one enlarge (slot 1),
        ' undo restores slot 0.
        If Nstore > 0 Then

            Nstore = Nstore - 1

            KE1 = KE1Store(Nstore)
            KE2 = KE2Store(Nstore)
            KnumDisp = KdispStore(Nstore)
            KnumSize = KsizeStore(Nstore)

            ' The restored options must be put back into the controls first, because DrawExecute
            ' reads them again through ParamInp.
            ParamDisp()

            For K2 = KE1 To KE2
                KdrawElem(K2) = KdrawStore(Nstore, K2)
            Next K2

            InitFlag = 0

            InitDrawExe()

        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        ' Kscreen 0 fills the screen's working area; any other value uses a fixed 800x595 window
        ' with a 600x450 picture box.
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        OptFileOut()

        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 184, ClientSize.Height - 104)
        Else
            Me.SetDesktopBounds(0, 0, 800, 595)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If

        DrawAreaSet()

        ' The bitmap must match the new picture box size. InitFlag and Nstore are not changed, so
        ' the axis limits are kept and the current history slot is overwritten.
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        InitDrawExe()

    End Sub


    Private Sub DrawAreaSet()

        ' Leaves a 40-pixel margin on each side. For example, a 600x450 box gives a 520x370 plot
        ' area.
        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40

    End Sub

    Private Sub DrawExecute(ByRef gr As System.Drawing.Graphics)
        Dim K2, K6, K7, K8, K9 As Integer
        Dim XNode, YNode, XS0, YS0, XS1, YS1, FCut As Single
        Dim Xdpi, Ydpi, Xscale, Yscale As Single
        Dim FNT1, FNTb As System.Drawing.Font
        Dim Strng As String

        ' The label options come from the controls on every draw, so a repaint also picks up edits
        ' that the user has not yet applied.
        ParamInp()

        ' A size of 0, as Val returns for non-numeric text, or a negative size falls back to 8.
        ' The bold element-number font is about 1.2 times larger, so size 8 gives 10.1 before it
        ' is stored in KnumSb.
        If KnumSize < 1 Then KnumSize = 8
        KnumSb = KnumSize * 1.2 + 0.5

        'フォント定義
        FNT1 = New Font("ＭＳ ゴシック", KnumSize)
        FNTb = New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)
        Dim Fntc As Font = New Font("ＭＳ ゴシック", 10)
        Dim mybrush As Brush = New SolidBrush(Color.Black)

        Xdpi = gr.DpiX
        Ydpi = gr.DpiY

        Xscale = Xupper - Xlower
        Yscale = Yupper - Ylower

        ' Axis limits are refitted only on a fresh draw, so repaints from ReDrawExe or ResizeEnd
        ' with InitFlag 1 keep the current view.
        If InitFlag = 0 Then
            FCut = 1.2
            Call AxisCheck2D(K6, KE1, KE2, FCut, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        End If

        DrawScale(Kaxis, Xdpi, Ydpi, Xscale, Yscale, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

        Strng = "X座標 " + Str(XaxisMin) + "～" + Str(XaxisMax)
        Strng = Strng + "    Y座標 " + Str(YaxisMin) + "～" + Str(YaxisMax)
        If Kaxis > 0 Then
            Strng = Strng + "      ＜右直角回転で表示＞"
        End If

        gr.DrawString(Strng, Fntc, mybrush, 10, 10)


        For K7 = KE1 To KE2
            If KdrawElem(K7) > 0 Then

                XS0 = 0
                YS0 = 0

                ' The outline starts at node 8 and then visits nodes 1 to 8, so the first segment
                ' (8 to 1) closes the loop and the last one ends back at node 8.
                K8 = NNelem(K7, 8)
                XS1 = X(K8)
                YS1 = Y(K8)
                Call XYCalc2(Kaxis, XS1, YS1)

                For K9 = 1 To 8

                    K2 = NNelem(K7, K9)

                    ' The centroid sums untransformed coordinates; only their average goes through
                    ' XYCalc2 below.
                    XS0 = XS0 + X(K2)
                    YS0 = YS0 + Y(K2)
                    XNode = X(K2)
                    YNode = Y(K2)
                    Call XYCalc2(Kaxis, XNode, YNode)

                    If KnumDisp > 0 Then gr.DrawString(LTrim(K2), FNT1, mybrush, XNode, YNode)

                    gr.DrawLine(System.Drawing.Pens.Black, XS1, YS1, XNode, YNode)
                    XS1 = XNode
                    YS1 = YNode

                Next K9

                If KnumDisp > 0 Then
                    ' The element number is placed at the mean of its eight nodes.
                    XS0 = XS0 / 8
                    YS0 = YS0 / 8
                    Call XYCalc2(Kaxis, XS0, YS0)
                    gr.DrawString(LTrim(K7), FNTb, mybrush, XS0, YS0)
                End If

            End If
        Next K7

        ' At most nine slots (0 to 8) are kept. When Nstore reaches 9, slots 1 to 8 move down to 0
        ' to 7, the oldest state is dropped, and the current view is saved in slot 8.
        If Nstore > 8 Then
            Nstore = 8
            For K8 = 1 To Nstore
                K9 = K8 - 1
                For K7 = 1 To Nelem
                    KdrawStore(K9, K7) = KdrawStore(K8, K7)
                Next K7
                KE1Store(K9) = KE1Store(K8)
                KE2Store(K9) = KE2Store(K8)
                KdispStore(K9) = KdispStore(K8)
                KsizeStore(K9) = KsizeStore(K8)
            Next K8
        End If

        ' Only the displayed range is saved; Button5 restores the same KE1..KE2 range it reads
        ' back from the slot.
        For K7 = KE1 To KE2
            KdrawStore(Nstore, K7) = KdrawElem(K7)
        Next K7
        KE1Store(Nstore) = KE1
        KE2Store(Nstore) = KE2
        KdispStore(Nstore) = KnumDisp
        KsizeStore(Nstore) = KnumSize

        FNT1.Dispose()
        FNTb.Dispose()
        Fntc.Dispose()
        mybrush.Dispose()

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Draws the selection frame in screen coordinates with a reversible XOR frame, so drawing the
    ''' same rectangle twice erases it. The corners are sorted first so that a drag in any direction
    ''' gives a positive width and height.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim rect As Rectangle
        Dim p1, p2 As Point

        If Xmouse(1) <= Xmouse(2) Then
            p1.X = Xmouse(1)
            p2.X = Xmouse(2)
        Else
            p1.X = Xmouse(2)
            p2.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            p1.Y = Ymouse(1)
            p2.Y = Ymouse(2)
        Else
            p1.Y = Ymouse(2)
            p2.Y = Ymouse(1)
        End If

        p1 = PictureBox1.PointToScreen(p1)
        p2 = PictureBox1.PointToScreen(p2)
        rect.X = p1.X
        rect.Y = p1.Y
        rect.Width = p2.X - p1.X
        rect.Height = p2.Y - p1.Y
        ControlPaint.DrawReversibleFrame(rect, Color.DarkGray, FrameStyle.Dashed)

    End Sub

    ''' <summary>
    ''' Full redraw. It clears the bitmap, draws it at scale 1 with no offset, and marks the axis
    ''' limits as set.
    ''' </summary>
    Private Sub InitDrawExe()
        Dim gr As System.Drawing.Graphics

        PictureBox1.Image = PicImage

        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)

        DrawExecute(gr)

        DrawRatio = 1.0#
        InitFlag = 1
        Xmove = 0
        Ymove = 0

        gr.Dispose()

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Copies the label size and number-display choice into the text box and radio buttons.
    ''' </summary>
    Private Sub ParamDisp()

        TextBox1.Text = Str(KnumSize)
        If KnumDisp = 0 Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

    End Sub

    Private Sub ParamInp()

        KnumSize = Val(TextBox1.Text)
        If RadioButton1.Checked = True Then
            KnumDisp = 0
        Else
            KnumDisp = 1
        End If

    End Sub

    ''' <summary>
    ''' Redraws the bitmap with the current axis limits. It then repaints the box at the current
    ''' zoom and pan, which also clears a leftover selection frame.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim Widthx, Heightx As Integer
        Dim gr As System.Drawing.Graphics

        PictureBox1.Image = PicImage

        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)

        DrawExecute(gr)

        gr.Dispose()

        gr = PictureBox1.CreateGraphics()

        Widthx = DrawRatio * PicImage.Width
        Heightx = DrawRatio * PicImage.Height
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, Widthx, Heightx)

        gr.Dispose()

        Application.DoEvents()
    End Sub


    Private Sub Elem2DDraw_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Slots 1 and 2 hold the two selection corners; slot 0 is not used here.
        ReDim Xmouse(2), Ymouse(2)

        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 184, ClientSize.Height - 104)
        Else
            Me.SetDesktopBounds(0, 0, 800, 595)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If

        Label1.Text = Title

        ParamDisp()

        ' One row per history slot 0 to 8, one column per element.
        ReDim KdrawStore(8, Nelem)
        Nstore = 0

        KmouseDrag = 0
        InitFlag = 0

        DrawAreaSet()

        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        InitDrawExe()

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Presses on the box's edge pixels or outside the box are ignored, so no drag starts
            ' from them.
            If e.X > 0 And e.Y > 0 _
                        And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then

                Xmb = e.X
                Ymb = e.Y
                Xma = e.X
                Yma = e.Y

                Xmouse(1) = Xmb
                Ymouse(1) = Ymb
                ' KmouseDrag はマウスドラッグがある場合2以上になる
                KmouseDrag = 1

            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            If e.X > 0 And e.Y > 0 _
                                    And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                Xm0 = e.X
                Ym0 = e.Y
                Xm1 = e.X
                Ym1 = e.Y
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Select()

    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim N2 As Integer

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' A drag frame is updated only when the pointer has moved and stays inside the box.
            If (e.X <> Xmb Or e.Y <> Ymb) And e.X > 0 And e.Y > 0 _
                        And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then

                ' The previous frame is drawn again here so that the reversible drawing erases it
                ' before the new one appears.
                If KmouseDrag > 1 Then
                    Call DrawFocusRect2()
                    KmouseDrag = 1
                End If

                Xmb = e.X
                Ymb = e.Y

                ' The ordering below may have moved the press point to slot 2, so it is put back.
                Xmouse(1) = Xma
                Ymouse(1) = Yma
                Xmouse(2) = Xmb
                Ymouse(2) = Ymb

                If Xmouse(1) > Xmouse(2) Then
                    N2 = Xmouse(1)
                    Xmouse(1) = Xmouse(2)
                    Xmouse(2) = N2
                End If
                If Ymouse(1) > Ymouse(2) Then
                    N2 = Ymouse(1)
                    Ymouse(1) = Ymouse(2)
                    Ymouse(2) = N2
                End If

                XYfocus.X = Xmouse(1)
                XYfocus.Y = Ymouse(1)
                XYfocus.Width = Xmouse(2) - Xmouse(1)
                XYfocus.Height = Ymouse(2) - Ymouse(1)

                Call DrawFocusRect2()

                KmouseDrag = 2

            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            ' Middle-drag repaints only after the pointer is more than 5 pixels from both the
            ' press point and the last repaint, which cuts down on redraws.
            N2 = 5
            If (Math.Abs(e.X - Xm0) > N2 Or Math.Abs(e.Y - Ym0) > N2) _
                And (Math.Abs(e.X - Xm1) > N2 Or Math.Abs(e.Y - Ym1) > N2) _
                And e.X > 0 And e.Y > 0 _
                        And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then

                Xm1 = e.X
                Ym1 = e.Y
                ' Tentative offset that is not yet stored. For example, with Xmove 10, a press at
                ' 100 and the pointer now at 130, the bitmap is drawn at 40.
                Dim Wmoveb As Single = Xmove + Xm1 - Xm0
                Dim Hmoveb As Single = Ymove + Ym1 - Ym0
                Dim gr As System.Drawing.Graphics
                Dim Widthx, Heightx As Integer

                gr = PictureBox1.CreateGraphics()
                Widthx = DrawRatio * PicImage.Width
                Heightx = DrawRatio * PicImage.Height
                gr.Clear(Color.White)

                gr.DrawImage(PicImage, Wmoveb, Hmoveb, Widthx, Heightx)

                gr.Dispose()

            End If
        End If
    End Sub


    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim Flag, i, js, je, ir As Integer
        Dim Xm3, Xm4, Ym3, Ym4 As Single
        Dim Kmemo() As Integer
        Dim gr As System.Drawing.Graphics

        ' Only a drag selects a region; a plain click leaves KmouseDrag at 1.
        If e.Button = Windows.Forms.MouseButtons.Left And KmouseDrag > 1 Then

            gr = PictureBox1.CreateGraphics()
            Flag = 0

            Call DrawFocusRect(gr)

            ' The selected corners are in screen pixels of the zoomed and shifted view.
            Xm3 = Xmouse(1)
            Ym3 = Ymouse(1)
            Xm4 = Xmouse(2)
            Ym4 = Ymouse(2)

            ir = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")
            If ir = MsgBoxResult.Yes Then
                ' Undoes pan and zoom to get bitmap pixels: bitmap = (screen - move) / ratio. For
                ' example, with Xmove -20 and ratio 1.1, screen 200 maps to 200.
                Xmouse(1) = (Xm3 - Xmove) / DrawRatio
                Ymouse(1) = (Ym3 - Ymove) / DrawRatio
                Xmouse(2) = (Xm4 - Xmove) / DrawRatio
                Ymouse(2) = (Ym4 - Ymove) / DrawRatio

                Call MouseCalc2()
                js = KE1
                je = KE2
                ' Keeps the current flags so that they can be put back if the search finds
                ' nothing.
                ReDim Kmemo(Nelem)
                For i = js To je
                    Kmemo(i) = KdrawElem(i)
                Next i
                Call ElemSearch2(KE1, KE2)
                ' KE1 below 1 means no element was found; the previous range and flags are
                ' restored, so the view stays unchanged.
                If KE1 < 1 Then
                    ir = MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                    KE1 = js
                    KE2 = je
                    For i = js To je
                        KdrawElem(i) = Kmemo(i)
                    Next i
                Else
                    Flag = 1
                End If
            End If

            ' If the user said No or nothing was found, the view is only repainted. Otherwise a
            ' new history slot gets a fresh bitmap and refitted axes.
            If Flag = 0 Then

                Call ReDrawExe()
            Else

                Nstore = Nstore + 1

                KmouseDrag = 0
                InitFlag = 0

                PicImage.Dispose()
                PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

                InitDrawExe()

            End If

            KmouseDrag = 0

            gr.Dispose()

        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            ' The pan offset is committed here, adding the distance from the press point to the
            ' last position that passed the threshold.
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If

    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim gr As System.Drawing.Graphics
        Dim Widthx, Heightx As Integer
        Dim ScaleRatio As Single
        Dim Zx, Zy As Integer

        If e.Delta <> 0 Then
            If e.Delta > 0 Then
                ScaleRatio = 1.1
            Else
                ScaleRatio = 0.9
            End If
            ' Zoom is anchored at the cursor. Zx and Zy are the cursor's distance from the bitmap
            ' origin, and scaling that distance keeps the same bitmap point under the cursor. For
            ' example, with Xmove 0 and the cursor at 200, zooming in gives Xmove 200 - 220 = -20,
            ' and -20 + 1.1*200 = 200.
            Zx = e.X - Xmove
            Zy = e.Y - Ymove
            ' Each wheel notch multiplies the scale by 1.1 or 0.9, so the scale can grow or shrink
            ' without limit.
            DrawRatio = ScaleRatio * DrawRatio
            Xmove = e.X - ScaleRatio * Zx
            Ymove = e.Y - ScaleRatio * Zy

            gr = PictureBox1.CreateGraphics()
            Widthx = DrawRatio * PicImage.Width
            Heightx = DrawRatio * PicImage.Height
            gr.Clear(Color.White)

            gr.DrawImage(PicImage, Xmove, Ymove, Widthx, Heightx)

            gr.Dispose()

        End If
    End Sub


    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim Strng As String
        Dim gr As System.Drawing.Graphics = e.Graphics
        Dim Fnthead As Font = New Font("ＭＳ ゴシック", 12)
        Dim Fntc As Font = New Font("ＭＳ ゴシック", 10)
        Dim mybrush As Brush = New SolidBrush(Color.Black)

        gr.DrawString(Title, Fnthead, mybrush, 20, 20)

        If Kaxis > 0 Then
            Strng = "    ＜右直角回転で表示＞"
            gr.DrawString(Strng, Fntc, mybrush, 20, 40)
        End If

        ' The bitmap is stretched to 600x450 whatever its size, so a full-screen view prints with
        ' a changed aspect ratio.
        gr.DrawImage(PictureBox1.Image, 20, 60, 600, 450)


    End Sub

    Private Sub Elem2DDraw_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Dim gr As System.Drawing.Graphics

        ' Skips resizes that happen before the first full draw, such as the window setup in Load.
        If InitFlag > 0 Then

            ' Keeps the window at least 800x595 so that the picture box, sized with 184 and 104
            ' pixel margins, stays usable.
            If Me.Width < 800 Then Me.Width = 800
            If Me.Height < 595 Then Me.Height = 595

            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 184, ClientSize.Height - 104)

            ' Refits the axes to the new area and resets zoom and pan, but no history slot is
            ' added; the current slot is overwritten.
            InitFlag = 0

            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage

            gr = Graphics.FromImage(PictureBox1.Image)
            Call DrawAreaSet()
            gr.Clear(Color.White)

            Call DrawExecute(gr)

            DrawRatio = 1.0#
            Xmove = 0
            Ymove = 0

            gr.Dispose()
            InitFlag = 1
        End If

    End Sub

End Class
