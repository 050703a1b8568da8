''' <summary>
''' The geometry and layer rules that the G-code job rests on.
''' </summary>
Public Class GeometryTests

    ''' <summary>
    ''' Column order that the positional row arrays follow; a line row stops after eY, so its
    ''' remaining cells stay empty.
    ''' </summary>
    Private Const Segments = "Tip sX sY eX eY cX cY Rad V sA eA"

    ''' <summary>
    ''' A table as the job's steps hand it on: Tip and the layer columns (Y1, Z1, ...) hold text, V
    ''' a flag, the rest numbers.
    ''' </summary>
    Private Shared Function Table(columns As String, ParamArray rows As Object()()) As DataTable
        Dim t As New DataTable
        For Each c In columns.Split(" "c)
            ' Like "[YZ]#" matches Y or Z plus one digit, so Y1 or Z4 become text columns while a
            ' bare Y or Z stays Double.
            t.Columns.Add(c, If(c = "Tip" OrElse c Like "[YZ]#", GetType(String), If(c = "V", GetType(Boolean), GetType(Double))))
        Next
        For Each r In rows
            t.Rows.Add(r)
        Next
        Return t
    End Function

    ''' <summary>
    ''' Rounds to three decimals so floating-point results compare as text.
    ''' </summary>
    Private Shared Function Ends(t As DataTable) As String()
        Return t.Rows.Cast(Of DataRow).Select(
            Function(r) String.Join(" ", {r("Tip")}.Concat({"sX", "sY", "eX", "eY"}.Select(Function(c) CStr(Math.Round(r(c), 3)))))).ToArray()
    End Function

    <Fact>
    Public Sub DelCollinearJoinsLinesThatGoOnInLine()
        ' Only lines that carry on in the same direction merge: the arc keeps the last line, which
        ' runs on along its chord, apart.
        Dim t = Table(Segments, {"AcDbLine", 0, 0, 0, 5}, {"AcDbLine", 0, 5, 0, 7}, {"AcDbLine", 0, 7, 0, 9},
                        {"AcDbLine", 0, 9, 5, 9}, {"AcDbLine", 5, 9, 8, 9}, {"AcDbLine", 8, 9, 10, 9},
                        {"AcDbArc", 10, 9, 20, 9, 15, 9, 5, True}, {"AcDbLine", 20, 9, 30, 9})
        DelCollinear(t)
        Assert.Equal({"AcDbLine 0 0 0 9", "AcDbLine 0 9 10 9", "AcDbArc 10 9 20 9", "AcDbLine 20 9 30 9"}, Ends(t))
    End Sub

    <Fact>
    Public Sub MoveTo0TakesXFromTheFirstStartAndYFromTheLowestPoint()
        ' The arc's bottom at cY − Rad = 3 − 5 = −2 is the lowest point, so each Y rises by 2 and
        ' each X drops by the first start X of 5.
        Dim t = Table(Segments, {"AcDbLine", 5, 3, 15, 3}, {"AcDbArc", 15, 3, 25, 3, 20, 3, 5, True}, {"AcDbLine", 25, 3, 35, 4})
        MoveTo0(t)
        Assert.Equal({"AcDbLine 0 5 10 5", "AcDbArc 10 5 20 5", "AcDbLine 20 5 30 6"}, Ends(t))
        Assert.Equal({15.0, 5.0}, {t.Rows(1)("cX"), t.Rows(1)("cY")})
    End Sub

    <Fact>
    Public Sub DrawOffsetMovesLinesByTheStepAndJoinsThemAtTheirCrossing()
        Dim source = Table(Segments, {"AcDbLine", 0, 0, 10, 0}, {"AcDbLine", 10, 0, 20, 10})
        Dim offset As New DataTable
        ' Offset ends keep their X: the 45° line y = x − 10 moved by 1 becomes y = x − 11.414,
        ' which meets y = −1 at x = 10.414 and gives 8.586 at x = 20.
        DrawOffset(source, offset, 1)
        Assert.Equal({"AcDbLine 0 -1 10.414 -1", "AcDbLine 10.414 -1 20 8.586"}, Ends(offset))
    End Sub

    <Fact>
    Public Sub DrawOffsetRoundsEachValleyAroundItsOwnCornerAndJoinsEveryPair()
        Dim source = Table(Segments, {"AcDbLine", 0, 10, 1, 0}, {"AcDbLine", 1, 0, 2, 10}, {"AcDbLine", 2, 10, 3, 0}, {"AcDbLine", 3, 0, 4, 10})
        Dim offset As New DataTable
        ' Each valley gets a radius-1 arc about its own corner, with ends 0.995 to each side and
        ' 0.1 below (0.995² + 0.1² ≈ 1); the lines around the peak drop by √101 ≈ 10.05 and meet
        ' at −0.05.
        DrawOffset(source, offset, 1)
        Assert.Equal({"AcDbLine 0 -0.05 0.005 -0.1", "AcDbArc 0.005 -0.1 1.995 -0.1", "AcDbLine 1.995 -0.1 2 -0.05",
                      "AcDbLine 2 -0.05 2.005 -0.1", "AcDbArc 2.005 -0.1 3.995 -0.1", "AcDbLine 3.995 -0.1 4 -0.05"}, Ends(offset))
        Assert.Equal({1.0, 0.0, 3.0, 0.0}, {offset.Rows(1)("cX"), offset.Rows(1)("cY"), offset.Rows(4)("cX"), offset.Rows(4)("cY")})
    End Sub

    <Fact>
    Public Sub DrawOffsetSolvesBothCoordinatesOfEachJoint()
        Dim offset As New DataTable
        ' The joint's Y comes from the moved line at X 19: 0.25 · 19 − √1.0625 = 3.719.
        DrawOffset(Table(Segments, {"AcDbLine", 0, 0, 20, 5}, {"AcDbArc", 20, 5, 40, 5, 30, 5, 10, True, Math.PI, 2 * Math.PI}, {"AcDbLine", 40, 5, 60, 0}), offset, 1)
        Assert.Equal({"AcDbLine 0 -1.031 19 3.719", "AcDbArc 19 3.719 41 3.719", "AcDbLine 41 3.719 60 -1.031"}, Ends(offset))
        ' Reusing offset shows its old rows are replaced; arcs grown from radius 10 to 11 put each
        ' end at −√(11² − 10²) ≈ −4.583.
        DrawOffset(Table(Segments, {"AcDbArc", 0, 0, 20, 0, 10, 0, 10, True, Math.PI, 2 * Math.PI}, {"AcDbArc", 20, 0, 40, 0, 30, 0, 10, True, Math.PI, 2 * Math.PI}), offset, 1)
        Assert.Equal({"AcDbArc 0 -4.583 20 -4.583", "AcDbArc 20 -4.583 40 -4.583"}, Ends(offset))
    End Sub

    <Fact>
    Public Sub LayersShareTheDepthAndTheHeadCutterTakesItsPart()
        Answering(Sub()
                      Dim f = MainForm()
                      Fill(f, "")
                      f.tbQntLayer.Text = "5"
                      Main.lstPnt = Table("X Y Z", {0, 10, 10}, {1, -2, -2})
                      Main.lstPntFn = Table("X Y Z", {0, 0, 0})
                      BldReg1Rez2()
                  End Sub)
        ' The layer columns hold text, hence CDbl.
        Dim layers = Function(j As Integer) Enumerable.Range(1, 4).SelectMany(
            Function(i) {"Y", "Z"}.Select(Function(c) Math.Round(CDbl(Main.lstPnt.Rows(j)(c & i)), 3))).ToArray()
        Assert.Equal({1.5, 3, 5.333, 4.167, 6.5, 7.667, 10, 8.833}, layers(0))
        Assert.All(layers(1), Sub(v) Assert.Equal(-2, v))
    End Sub

    <Fact>
    Public Sub SavingMergesEqualMovesKeepingTheLaterFeedAndShiftsX()
        Dim nc = TempFile("part.nc")
        Answering(Sub()
                      Dim f = MainForm()
                      Fill(f, "")
                      f.tbQntLayer.Text = "2"
                      f.tbOffsetX.Text = "5"
                      Main.lstPnt = Table("X Y Z Y1 Z1", {1, 0, 0, "-2", "-3"}, {10, 0, 0, "1", "1"})
                      Main.lstPntFn = Table("X Y Z", {1, -2, -3}, {10, 1, 1})
                      SaveGkod2r1r()
                  End Sub, nc)
        ' Y and Z are written negated, so both first points land on the base X 1 + 5 = 6, Y 2, Z 3
        ' and merge into one line with F100; both passes at X 15 merge under F50, and the return
        ' to base takes F500.
        Assert.Equal({"G0X6.000Y2.000Z3.000F100", "G1X15.000Y-1.000Z-1.000F50", "G0X6.000Y2.000Z3.000F500"}, File.ReadAllLines(nc))
    End Sub

End Class
