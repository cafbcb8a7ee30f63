' Shared test helpers: answers message boxes, gives each test its own folder, writes mesh files.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestHelp
    ''' <summary>Captions of the message boxes answered since the last AnswerDialogs call.</summary>
    Public Captions As New List(Of String)
    Private WithEvents Answerer As Timer
    Private Answer As DialogResult

    ''' <summary>Answers every message box that opens from now on with res.</summary>
    Sub AnswerDialogs(ByVal res As DialogResult)
        Captions.Clear()
        Answer = res
        If Answerer Is Nothing Then
            Answerer = New Timer()
            Answerer.Interval = 200
        End If
        ' Restarted so the timer ticks on this test's thread.
        Answerer.Stop()
        Answerer.Start()
    End Sub

    Private Sub Answerer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Answerer.Tick
        Dim boxes As New List(Of Form)
        For Each f As Form In Application.OpenForms
            If f.GetType().Name.Contains("MessageBox") Then boxes.Add(f)
        Next
        ' A file dialog takes the name it was given, once no message box is open over it.
        If boxes.Count = 0 Then
            For Each f As Form In Application.OpenForms
                If f.GetType().Name = "DialogForm" AndAlso f.AcceptButton IsNot Nothing Then boxes.Add(f)
            Next
        End If
        For Each f As Form In boxes
            Captions.Add(f.Text)
            If f.GetType().Name = "DialogForm" Then
                ' Clicked after this tick, so the timer can answer what the click opens.
                Dim b = f.AcceptButton
                f.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
            Else
                f.DialogResult = Answer
            End If
        Next
    End Sub

    ''' <summary>The last opened form of type T.</summary>
    Function Opened(Of T As Form)() As T
        Dim found As T = Nothing
        For Each f As Form In Application.OpenForms
            If TypeOf f Is T Then found = f
        Next
        Return found
    End Function

    ''' <summary>The main menu, shown as at the start; the settings folder is then set back to dir.</summary>
    Function OpenMenu(ByVal dir As String) As Tors2DMenu
        Dim m As New Tors2DMenu
        m.Show()
        DirOpen = dir
        Return m
    End Function

    ''' <summary>A new empty folder, made the settings folder DirOpen, with no model loaded.</summary>
    Function NewDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "t2d" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        DirOpen = d
        Fm = "" : Fy = "" : Fadd = "" : Title = ""
        Npoint = 0 : Nelem = 0 : Gshear = 0 : TMoment = 0 : Ngaus = 0 : Ndim = 0
        KdataChange = 0
        ReDim NNelem(0, 8), X(0), Y(0)
        For i As Integer = 0 To 6
            UFileB(i) = ""
        Next
        Return d
    End Function

    ''' <summary>
    ''' Writes a data file of a w x h rectangle with its lower left corner at (x0, y0), meshed with
    ''' nx x ny eight-node elements, nodes counter-clockwise.
    ''' </summary>
    Sub WriteRect(ByVal file As String, ByVal w As Double, ByVal h As Double, ByVal nx As Integer, ByVal ny As Integer,
                  Optional ByVal x0 As Double = 0, Optional ByVal y0 As Double = 0)
        Dim num(2 * nx, 2 * ny) As Integer
        Dim nodes As New List(Of String), elems As New List(Of String)
        For j As Integer = 0 To 2 * ny
            For i As Integer = 0 To 2 * nx
                If i Mod 2 = 1 And j Mod 2 = 1 Then Continue For
                num(i, j) = nodes.Count + 1
                nodes.Add(num(i, j) & "," & Str(x0 + w * i / (2 * nx)) & "," & Str(y0 + h * j / (2 * ny)))
            Next
        Next
        Dim di() As Integer = {0, 1, 2, 2, 2, 1, 0, 0}
        Dim dj() As Integer = {0, 0, 0, 1, 2, 2, 2, 1}
        For ey As Integer = 0 To ny - 1
            For ex As Integer = 0 To nx - 1
                Dim s As String = CStr(elems.Count + 1)
                For p As Integer = 0 To 7
                    s &= "," & num(2 * ex + di(p), 2 * ey + dj(p))
                Next
                elems.Add(s)
            Next
        Next
        Dim lines As New List(Of String) From {"プログラム名,Torsion2D", "rect", "節点数," & nodes.Count,
            "要素数," & elems.Count, "剪断弾性係数,80000", "捩りモーメント,1000", "ガウス積分点数,3",
            "１節点当り変数の数,1", "要素データ (要素番号、8節点番号)"}
        lines.AddRange(elems)
        lines.Add("節点データ（節点番号、Ｘ座標、Ｙ座標）")
        lines.AddRange(nodes)
        IO.File.WriteAllLines(file, lines)
    End Sub

    ''' <summary>The value after the first comma of the line in a result file that starts with label.</summary>
    Function ResValue(ByVal file As String, ByVal label As String) As String
        For Each l As String In IO.File.ReadAllLines(file)
            If l.StartsWith(label & ",") Then Return l.Split(","c)(1).Trim()
        Next
        Return Nothing
    End Function
End Module
