' Cleans and transforms a machining contour held in a DataTable, where each row is a line or an
' arc with start, end, centre, radius and a V flag, and builds an offset contour from it.
' DelCollinear merges neighbouring lines that lie on one vertical or horizontal, and MoveTo0
' translates the contour so the first start X and the lowest counted Y become zero. DrawOffset
' fills a second table with each element moved by Stp, joins neighbouring elements at their
' computed crossings, and then stretches or caps both ends. Even tests parity, and NewVersion
' compares a version string fetched over HTTP with the running assembly's version. Option Compare
' Text makes every string comparison on the Tip column case-insensitive.
Option Compare Text

''' <summary>
''' Every table parameter is ByRef, but each method only edits the rows or schema of the table it is
''' given and never assigns a new table to the parameter.
''' </summary>
Module ModulePublic

    ''' <summary>
    '''  Удаление повторно встречающихся элементов
    ''' </summary>
    Public Sub DelCollinear(ByRef Tbl As DataTable)

        ' Rows are compared only with their direct successor, so collinear lines separated by
        ' another element are never merged.
        Dim i As Int16 = 0

        'Удаление Line-Line
        Do While i <= Tbl.Rows.Count - 2
            'Совпадают по Х
            If Tbl.Rows(i)("Tip") = "AcDbLine" And Tbl.Rows(i + 1)("Tip") = "AcDbLine" And Math.Round(Tbl.Rows(i)("sX"), 3) = Math.Round(Tbl.Rows(i)("eX"), 3) And Math.Round(Tbl.Rows(i)("eX"), 3) = Math.Round(Tbl.Rows(i + 1)("sX"), 3) And Math.Round(Tbl.Rows(i + 1)("sX"), 3) = Math.Round(Tbl.Rows(i + 1)("eX"), 3) Then
                ' Two vertical lines in a row on the same X become one. The first takes the
                ' second's end Y, and the second is removed; the merged line is then compared
                ' with the next one.
                Tbl.Rows(i)("eY") = Tbl.Rows(i + 1)("eY")
                Tbl.Rows(i + 1).Delete()
            Else
                ' The index only moves on when no merge happened, so a run of three collinear
                ' lines ends as one row.
                i += 1
            End If
        Loop

        'Удаление Line-Line
        i = 0
        ' This pass handles horizontal lines. For example, (0,5)-(3,5) followed by (3,5)-(8,5)
        ' becomes (0,5)-(8,5). The Y values are rounded to 3 decimals first, so 5.0004 and 5.0001
        ' count as equal. And does not short-circuit, so every coordinate is read even when Tip
        ' already fails.
        Do While i <= Tbl.Rows.Count - 2
            'Совпадают по Y
            If Tbl.Rows(i)("Tip") = "AcDbLine" And Tbl.Rows(i + 1)("Tip") = "AcDbLine" And Math.Round(Tbl.Rows(i)("sY"), 3) = Math.Round(Tbl.Rows(i)("eY"), 3) And Math.Round(Tbl.Rows(i)("eY"), 3) = Math.Round(Tbl.Rows(i + 1)("sY"), 3) And Math.Round(Tbl.Rows(i + 1)("sY"), 3) = Math.Round(Tbl.Rows(i + 1)("eY"), 3) Then
                ' The merged row keeps its own start point and takes only the follower's end X.
                Tbl.Rows(i)("eX") = Tbl.Rows(i + 1)("eX")
                Tbl.Rows(i + 1).Delete()
            Else
                i += 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Перемещение в ноль
    ''' </summary>
    Public Sub MoveTo0(ByRef Tbl As DataTable)

        'Приведение по Х
        Dim minX As Double = Tbl.Rows(0)("sX")
        ' minX is not a minimum. It is row 0's start X, so X is shifted until the first element
        ' starts at 0, and points left of that start become negative.
        Dim row As Long
        For row = 0 To Tbl.Rows.Count - 1
            ' Start and end X are rounded to 3 decimals after the shift, while cX and all Y values
            ' are shifted without rounding.
            Tbl.Rows(row)("sX") = Math.Round(Tbl.Rows(row)("sX") - minX, 3)
            Tbl.Rows(row)("eX") = Math.Round(Tbl.Rows(row)("eX") - minX, 3)
            If Tbl.Rows(row)("Tip") = "AcDbArc" Then
                Tbl.Rows(row)("cX") = Tbl.Rows(row)("cX") - minX
            End If
        Next


        'Расчитали точку смещшения по Y
        Dim minY As Double = Tbl.Rows(0)("sY")
        ' minY begins at row 0's start Y and becomes the smallest start or end Y over all rows.
        For row = 0 To Tbl.Rows.Count - 1
            minY = Math.Min(minY, Tbl.Rows(row)("sY"))
            minY = Math.Min(minY, Tbl.Rows(row)("eY"))
        Next
        For row = 0 To Tbl.Rows.Count - 1
            If Tbl.Rows(row)("Tip") = "AcDbArc" Then
                ' For an arc with V true, cY - Rad, the lowest Y of its circle, also counts. For
                ' example, centre Y 10 and Rad 4 pull minY down to 6 even when both endpoints sit
                ' at Y 10.
                If Tbl.Rows(row)("V") Then
                    minY = Math.Min(minY, Tbl.Rows(row)("cY") - Tbl.Rows(row)("Rad"))
                End If
            End If
        Next

        'Смещаем
        For row = 0 To Tbl.Rows.Count - 1
            ' After this loop the lowest counted Y is exactly 0 and all other Y values are
            ' positive.
            Tbl.Rows(row)("sY") = Tbl.Rows(row)("sY") - minY
            Tbl.Rows(row)("eY") = Tbl.Rows(row)("eY") - minY
            If Tbl.Rows(row)("Tip") = "AcDbArc" Then
                Tbl.Rows(row)("cY") = Tbl.Rows(row)("cY") - minY
            End If
        Next
    End Sub
    ''' <summary>
    ''' Смещение контура 
    ''' </summary>
    Public Sub DrawOffset(ByRef tbl1 As DataTable, ByRef tbl2 As DataTable, ByVal Stp As Double)

        '----------------------------Формируем новую таблицу для эквидистанты
        tbl2.Reset()
        ' Reset drops tbl2's rows and columns, so the schema is rebuilt on every call. tbl2 gets
        ' no sA or eA columns, which is why the end handling below reads angles from tbl1.
        tbl2.Columns.Add("Tip", Type.GetType("System.String"))
        tbl2.Columns.Add("sX", Type.GetType("System.Double"))
        tbl2.Columns.Add("sY", Type.GetType("System.Double"))
        tbl2.Columns.Add("eX", Type.GetType("System.Double"))
        tbl2.Columns.Add("eY", Type.GetType("System.Double"))
        tbl2.Columns.Add("cX", Type.GetType("System.Double"))
        tbl2.Columns.Add("cY", Type.GetType("System.Double"))
        tbl2.Columns.Add("Rad", Type.GetType("System.Double"))
        tbl2.Columns.Add("V", Type.GetType("System.Boolean"))


        '----------------------------Рисуем точки
        Dim dr As DataRow
        Dim i As Int32
        Dim v As Boolean
        'Если элемента линейный то
        For i = 0 To tbl1.Rows.Count - 1
            ' Rows whose Tip is neither a line nor an arc produce no row in tbl2. The later index
            ' arithmetic that maps tbl2 back to tbl1 assumes a one-to-one match.
            If tbl1.Rows(i)("Tip") = "AcDbLine" Then
                Dim SX As Double
                Dim SY As Double
                Dim EX As Double
                Dim EY As Double
                Dim ox As Double
                Dim oy As Double
                SX = tbl1.Rows(i)("sX")
                EX = tbl1.Rows(i)("eX")
                SY = tbl1.Rows(i)("sY")
                EY = tbl1.Rows(i)("eY")
                'Если линия вертикальная
                If Math.Round(SX, 3) = Math.Round(EX, 3) Then
                    ' A vertical line moves sideways by Stp. If it runs downward (SY > EY), ox is
                    ' -Stp and it moves left; if it runs upward, it moves right.
                    oy = 0
                    If SY > EY Then ox = -Stp Else ox = Stp
                    'Если линия не является вертикальной линией
                Else
                    'Расчитаем угол
                    Dim K As Double = (EY - SY) / (EX - SX)
                    'Перервели в радианы
                    Dim Al As Double = Math.Atan(K)
                    'Расчитаем смещение Х
                    ox = Stp * Math.Sin(Al)
                    'Расчитаем смещение У
                    oy = Stp * Math.Cos(Al)
                End If
                'Записываем новые точки
                dr = tbl2.NewRow
                ' The whole line is translated by (+ox, -oy). For a non-vertical line, Atan gives
                ' an angle between -90 and 90 degrees, so cos is positive and the line always
                ' moves toward lower Y, by Stp measured at right angles to it, whichever way it is
                ' drawn. Example: slope 0 gives ox 0 and oy Stp, so the line drops by Stp. Slope
                ' -1 gives ox = -0.707·Stp and oy = 0.707·Stp, a move perpendicular to (1,-1).
                dr("Tip") = tbl1.Rows(i)("Tip")
                dr("sX") = tbl1.Rows(i)("sX") + ox
                dr("sY") = tbl1.Rows(i)("sY") - oy
                dr("eX") = tbl1.Rows(i)("eX") + ox
                dr("eY") = tbl1.Rows(i)("eY") - oy
                tbl2.Rows.Add(dr)
                'Если точка - часть дуги
            ElseIf tbl1.Rows(i)("Tip") = "AcDbArc" Then
                Dim SX As Double
                Dim SY As Double
                Dim EX As Double
                Dim EY As Double
                Dim cx As Double
                Dim cy As Double
                Dim rad As Double
                Dim sAng As Double
                Dim eAng As Double
                SX = tbl1.Rows(i)("sX")
                SY = tbl1.Rows(i)("sY")
                EX = tbl1.Rows(i)("eX")
                EY = tbl1.Rows(i)("eY")
                cx = tbl1.Rows(i)("cX")
                cy = tbl1.Rows(i)("cY")
                sAng = tbl1.Rows(i)("sA")
                eAng = tbl1.Rows(i)("eA")
                ' sA and eA are angles in radians, as Math.Cos and Math.Sin expect. v is copied to
                ' the new row and decides which half of the circle the joints below use.
                v = tbl1.Rows(i)("V")
                'Если дуга по часовой стрелке
                If v = True Then
                    'Если дуга по часовой стрелке
                    'расчитываем новый радиус
                    rad = tbl1.Rows(i)("Rad") + Stp
                    'Расчитаем смещения по Х и У и стартовую точку
                    Dim ox As Double = rad * Math.Cos(sAng)
                    ' With V true the radius grows by Stp and both ends are recomputed on the
                    ' larger circle at the same angles. Example: centre (10,10), Rad 5, Stp 1 and
                    ' sAng 0 give a start of (16,10).
                    Dim oy As Double = rad * Math.Sin(sAng)
                    SX = cx + ox
                    SY = cy + oy
                    'Расчитаем смещения по Х и У и и конечную точку
                    ox = rad * Math.Cos(eAng)
                    oy = rad * Math.Sin(eAng)
                    EX = cx + ox
                    EY = cy + oy
                Else
                    'расчитываем новый радиус
                    rad = tbl1.Rows(i)("Rad") - Stp
                    'Расчитаем смещения по Х и У и стартовую точку
                    Dim ox As Double = rad * Math.Cos(eAng)
                    ' With V false the radius shrinks by Stp, and the start is taken at eAng and
                    ' the end at sAng, the reverse of the V true branch.
                    Dim oy As Double = rad * Math.Sin(eAng)
                    SX = cx + ox
                    SY = cy + oy
                    'Расчитаем смещения по Х и У и и конечную точку
                    ox = rad * Math.Cos(sAng)
                    oy = rad * Math.Sin(sAng)
                    EX = cx + ox
                    EY = cy + oy
                End If

                'Записываем новые точки
                dr = tbl2.NewRow
                ' The offset arc keeps the source centre. Only its radius and endpoints change.
                dr("Tip") = tbl1.Rows(i)("Tip")
                dr("sX") = SX
                dr("sY") = SY
                dr("eX") = EX
                dr("eY") = EY
                dr("cX") = cx
                dr("cY") = cy
                dr("Rad") = rad
                dr("V") = v
                tbl2.Rows.Add(dr)
            End If
        Next

        '-----------------Строим точки пересечения
        Dim Ux1 As Double
        Dim Uy1 As Double
        Dim Ux2 As Double
        Dim Uy2 As Double
        Dim Dx1 As Double
        Dim Dy1 As Double
        Dim Dx2 As Double
        Dim Dy2 As Double
        Dim Nx As Double
        Dim Ny As Double
        ' The bound is read on every pass, so the pairs behind a row inserted inside the loop
        ' are joined too.
        i = 0
        Do While i <= tbl2.Rows.Count - 2
            'Если элемент линейный и следующий тоже линейный
            If tbl2.Rows(i)("Tip") = "AcDbLine" And tbl2.Rows(i + 1)("Tip") = "AcDbLine" Then
                ' Both lines are read as the segments U (row i) and D (row i + 1). The joint
                ' written below replaces U's end and D's start.
                Ux1 = tbl2.Rows(i)("sX")
                Uy1 = tbl2.Rows(i)("sY")
                Ux2 = tbl2.Rows(i)("eX")
                Uy2 = tbl2.Rows(i)("eY")
                Dx1 = tbl2.Rows(i + 1)("sX")
                Dy1 = tbl2.Rows(i + 1)("sY")
                Dx2 = tbl2.Rows(i + 1)("eX")
                Dy2 = tbl2.Rows(i + 1)("eY")
                ' Two steep offset lines where the first falls and the second rises meet in a
                ' valley. Instead of intersecting them, a corner arc of radius Stp is inserted
                ' around the source corner, which is the end of the tbl1 row that tbl2 row i came
                ' from: tbl2 is ahead of tbl1 by the arcs inserted so far. The arc goes in at i +
                ' 1, so the next pass pairs that arc with the following line.
                If (Math.Abs(Uy2 - Uy1) > Math.Abs(Ux2 - Ux1)) And (Math.Abs(Dy2 - Dy1) > Math.Abs(Dx2 - Dx1)) And (Uy1 > Uy2) And (Dy1 < Dy2) Then
                    dr = tbl2.NewRow
                    dr("Tip") = "AcDbArc"
                    dr("sX") = Ux2
                    dr("sY") = Uy2
                    dr("eX") = Dx1
                    dr("eY") = Dy1
                    ' Example: with tbl1 holding 5 rows and tbl2 holding 6 after one earlier
                    ' corner arc, i = 3 reads tbl1 row 2. dr is not yet in tbl2 when the count is
                    ' taken.
                    dr("cX") = tbl1.Rows(i - tbl2.Rows.Count + tbl1.Rows.Count)("eX")
                    dr("cY") = tbl1.Rows(i - tbl2.Rows.Count + tbl1.Rows.Count)("eY")
                    dr("Rad") = Stp
                    dr("V") = True
                    ' The corner arc's ends are U's end and D's start, so both lines keep their
                    ' own length and the arc bridges the gap between them.
                    tbl2.Rows.InsertAt(dr, i + 1)
                Else
                    ' This intersects the infinite lines through U and D using determinants.
                    ' Example: U from (0,0) to (5,0) and D from (4,-1) to (4,3) give a denominator
                    ' of (-5)(-4) - 0 = 20 and Nx = (0 - (-5)(12 + 4)) / 20 = 4, with Ny = 0, so
                    ' the joint is (4,0).
                    Nx = ((Ux1 * Uy2 - Uy1 * Ux2) * (Dx1 - Dx2) - (Ux1 - Ux2) * (Dx1 * Dy2 - Dy1 * Dx2)) / ((Ux1 - Ux2) * (Dy1 - Dy2) - (Uy1 - Uy2) * (Dx1 - Dx2))
                    Ny = ((Ux1 * Uy2 - Uy1 * Ux2) * (Dy1 - Dy2) - (Uy1 - Uy2) * (Dx1 * Dy2 - Dy1 * Dx2)) / ((Ux1 - Ux2) * (Dy1 - Dy2) - (Uy1 - Uy2) * (Dx1 - Dx2))
                    ' Writing the same point into both rows trims or extends each segment so the
                    ' two meet without a gap or overlap.
                    tbl2.Rows(i)("eX") = Nx
                    tbl2.Rows(i)("eY") = Ny
                    tbl2.Rows(i + 1)("sX") = Nx
                    tbl2.Rows(i + 1)("sY") = Ny
                End If
                'Если элемент линейный, а следующий дуга
            ElseIf tbl2.Rows(i)("Tip") = "AcDbLine" And tbl2.Rows(i + 1)("Tip") = "AcDbArc" Then
                Ux1 = tbl2.Rows(i)("sX")
                Uy1 = tbl2.Rows(i)("sY")
                Ux2 = tbl2.Rows(i)("eX")
                Uy2 = tbl2.Rows(i)("eY")
                Dx1 = tbl2.Rows(i + 1)("sX")
                Dy1 = tbl2.Rows(i + 1)("sY")
                Dx2 = tbl2.Rows(i + 1)("eX")
                Dy2 = tbl2.Rows(i + 1)("eY")
                ' Radius, centre and V are read from the offset arc in tbl2, so the crossing is
                ' found on the already offset circle.
                Dim dRad As Double = tbl2.Rows(i + 1)("Rad")
                Dim dcX As Double = tbl2.Rows(i + 1)("cX")
                Dim dcY As Double = tbl2.Rows(i + 1)("cY")
                Dim dV As Boolean = tbl2.Rows(i + 1)("V")

                'Решаем в цикле
                Dim A As Double = Ux2
                Dim B As Double = Dx1
                Dim XX As Double
                Dim YY1 As Double 'Найденное значение
                Dim YY2 As Double
                Dim D1 As Double
                Dim D2 As Double
                Dim D3 As Double

                Dim loc1 As Double
                Dim loc2 As Double
                Dim loc3 As Double
                Dim loc4 As Double
                ' This is a bisection on X between the line end A and the arc start B. The line
                ' must not be vertical, since its Y is found by dividing by Ux2 - Ux1. The arc is
                ' taken on its lower half when V is true and on its upper half otherwise. A D
                ' value below zero means that X lies outside the circle, so that bound is moved.
                ' When line-minus-arc has the same sign at A and at the midpoint, the crossing
                ' lies in the right half. The loop stops once the interval is under 1e-6 or a
                ' bound lies exactly on the circle's edge; the joint is then that bound, with the
                ' line's Y there (YY2 at A, loc1 at B).
                Do
                    XX = (A + B) / 2
                    ' The line's Y comes from y = ((y2 - y1)·x + (x2·y1 - x1·y2)) / (x2 - x1).
                    ' Example: the line (0,0)-(2,2) at x = 1 gives (2·1 + 0) / 2 = 1.
                    YY2 = ((Uy2 - Uy1) * A + (Ux2 * Uy1 - Ux1 * Uy2)) / (Ux2 - Ux1)
                    YY1 = ((Uy2 - Uy1) * XX + (Ux2 * Uy1 - Ux1 * Uy2)) / (Ux2 - Ux1)
                    loc1 = ((Uy2 - Uy1) * B + (Ux2 * Uy1 - Ux1 * Uy2)) / (Ux2 - Ux1)
                    ' Each D is Rad² - (x - cX)², rounded to 3 decimals, and its root is the
                    ' circle's half-height at x. Example: Rad 5, cX 0 and x 3 give D 16, so the
                    ' arc's Y is cY ± 4.
                    D1 = Math.Round((dRad * dRad - (A - dcX) * (A - dcX)), 3)
                    D2 = Math.Round((dRad * dRad - (XX - dcX) * (XX - dcX)), 3)
                    D3 = Math.Round((dRad * dRad - (B - dcX) * (B - dcX)), 3)
                    ' loc2 is the arc's Y at A, loc4 at XX and loc3 at B. V true picks the lower
                    ' root and V false the upper.
                    If D1 > 0 Then
                        If dV = True Then loc2 = dcY - Math.Sqrt(D1) Else loc2 = dcY + Math.Sqrt(D1)
                    ElseIf D1 = 0 Then
                        loc2 = dcY
                    End If

                    If D2 > 0 Then
                        If dV = True Then loc4 = dcY - Math.Sqrt(D2) Else loc4 = dcY + Math.Sqrt(D2)
                    ElseIf D1 = 0 Then
                        loc4 = dcY
                    End If

                    If D3 > 0 Then
                        If dV = True Then loc3 = dcY - Math.Sqrt(D3) Else loc3 = dcY + Math.Sqrt(D3)
                    ElseIf D3 = 0 Then
                        loc3 = dcY
                    End If

                    If D1 > 0 And D3 > 0 And D2 > 0 Then
                        If Math.Sign(YY2 - loc2) = Math.Sign(YY1 - loc4) Then
                            A = XX
                        Else
                            B = XX
                        End If

                    ElseIf D1 < 0 Then
                        A = XX
                    ElseIf D3 < 0 Then
                        B = XX
                    Else
                        If D1 = 0 Then
                            XX = A
                            YY1 = YY2
                            Exit Do
                        ElseIf D3 = 0 Then
                            XX = B
                            YY1 = loc1
                            Exit Do
                        ElseIf D2 = 0 Then
                            Exit Do
                        End If
                    End If
                Loop While Math.Abs(A - B) > 0.000001

                ' If the loop ends on the interval width, XX is the last midpoint and YY1 the
                ' line's Y there.
                tbl2.Rows(i)("eX") = XX
                tbl2.Rows(i)("eY") = YY1
                tbl2.Rows(i + 1)("sX") = XX
                tbl2.Rows(i + 1)("sY") = YY1
                'Если элемент дуга, а следующий линейный
            ElseIf tbl2.Rows(i)("Tip") = "AcDbArc" And tbl2.Rows(i + 1)("Tip") = "AcDbLine" Then
                ' Here the arc comes first. Its end (Ux2, Uy2) starts the search interval, and the
                ' line's start Dx1 closes it.
                Ux1 = tbl2.Rows(i)("sX")
                Uy1 = tbl2.Rows(i)("sY")
                Ux2 = tbl2.Rows(i)("eX")
                Uy2 = tbl2.Rows(i)("eY")
                Dim uRa As Double = tbl2.Rows(i)("Rad")
                Dim ucX As Double = tbl2.Rows(i)("cX")
                Dim ucY As Double = tbl2.Rows(i)("cY")
                Dim uV As Boolean = tbl2.Rows(i)("V")

                Dx1 = tbl2.Rows(i + 1)("sX")
                Dy1 = tbl2.Rows(i + 1)("sY")
                Dx2 = tbl2.Rows(i + 1)("eX")
                Dy2 = tbl2.Rows(i + 1)("eY")

                Dim loc1 As Double
                Dim loc2 As Double
                Dim loc3 As Double
                Dim loc4 As Double
                Dim A As Double = Ux2
                Dim B As Double = Dx1
                Dim XX As Double
                Dim YY1 As Double 'Найденное значение
                Dim YY2 As Double
                Dim D1 As Double
                Dim D2 As Double
                Dim D3 As Double
                'Если следующая линия вертикальная
                If Math.Round(Dx1, 3) = Math.Round(Dx2, 3) Then
                    Nx = Dx1
                    D2 = Math.Round((uRa * uRa - (Nx - ucX) * (Nx - ucX)), 3)
                    If uV = True Then Ny = ucY - Math.Sqrt(D2) Else Ny = ucY + Math.Sqrt(D2)
                    tbl2.Rows(i)("eX") = Nx
                    tbl2.Rows(i)("eY") = Ny
                    tbl2.Rows(i + 1)("sX") = Nx
                    tbl2.Rows(i + 1)("sY") = Ny
                Else
                    'Решаем в цикле
                    Do
                        XX = (A + B) / 2
                        YY2 = ((Dy2 - Dy1) * A + (Dx2 * Dy1 - Dx1 * Dy2)) / (Dx2 - Dx1)

                        YY1 = ((Dy2 - Dy1) * XX + (Dx2 * Dy1 - Dx1 * Dy2)) / (Dx2 - Dx1)
                        loc1 = ((Dy2 - Dy1) * B + (Dx2 * Dy1 - Dx1 * Dy2)) / (Dx2 - Dx1)
                        D1 = Math.Round((uRa * uRa - (A - ucX) * (A - ucX)), 3)
                        D2 = Math.Round((uRa * uRa - (XX - ucX) * (XX - ucX)), 3)
                        D3 = Math.Round((uRa * uRa - (B - ucX) * (B - ucX)), 3)
                        If D1 > 0 Then
                            If uV = True Then loc2 = ucY - Math.Sqrt(D1) Else loc2 = ucY + Math.Sqrt(D1)
                        ElseIf D1 = 0 Then
                            loc2 = ucY
                        End If

                        If D2 > 0 Then
                            If uV = True Then loc4 = ucY - Math.Sqrt(D2) Else loc4 = ucY + Math.Sqrt(D2)
                        ElseIf D1 = 0 Then
                            loc4 = ucY
                        End If

                        If D3 > 0 Then
                            If uV = True Then loc3 = ucY - Math.Sqrt(D3) Else loc3 = ucY + Math.Sqrt(D3)
                        ElseIf D3 = 0 Then
                            loc3 = ucY
                        End If

                        If D1 > 0 And D3 > 0 And D2 > 0 Then
                            ' An equal sign at A and at the midpoint puts the crossing in the
                            ' right half, so A moves up to XX.
                            If Math.Sign(loc2 - YY2) = Math.Sign(loc4 - YY1) Then
                                A = XX
                            Else
                                B = XX
                            End If

                        ElseIf D1 < 0 Then
                            A = XX
                        ElseIf D3 < 0 Then
                            B = XX
                        Else
                            If D1 = 0 Then
                                XX = A
                                YY1 = YY2
                                Exit Do
                            ElseIf D3 = 0 Then
                                XX = B
                                YY1 = loc1
                                Exit Do
                            ElseIf D2 = 0 Then
                                Exit Do
                            End If
                        End If
                    Loop While Math.Abs(A - B) > 0.000001

                    ' The arc's end and the line's start both move to the crossing.
                    tbl2.Rows(i)("eX") = XX
                    tbl2.Rows(i)("eY") = YY1
                    tbl2.Rows(i + 1)("sX") = XX
                    tbl2.Rows(i + 1)("sY") = YY1
                End If
            ElseIf tbl2.Rows(i)("Tip") = "AcDbArc" And tbl2.Rows(i + 1)("Tip") = "AcDbArc" Then
                Ux1 = tbl2.Rows(i)("sX")
                Uy1 = tbl2.Rows(i)("sY")
                Ux2 = tbl2.Rows(i)("eX")
                Uy2 = tbl2.Rows(i)("eY")
                Dim uRa As Double = tbl2.Rows(i)("Rad")
                Dim ucX As Double = tbl2.Rows(i)("cX")
                Dim ucY As Double = tbl2.Rows(i)("cY")
                Dim uV As Boolean = tbl2.Rows(i)("V")

                Dx1 = tbl2.Rows(i + 1)("sX")
                Dy1 = tbl2.Rows(i + 1)("sY")
                Dx2 = tbl2.Rows(i + 1)("eX")
                Dy2 = tbl2.Rows(i + 1)("eY")
                Dim dRad As Double = tbl2.Rows(i + 1)("Rad")
                Dim dcX As Double = tbl2.Rows(i + 1)("cX")
                Dim dcY As Double = tbl2.Rows(i + 1)("cY")
                Dim dV As Boolean = tbl2.Rows(i + 1)("V")

                'Решаем в цикле
                Dim A As Double = Ux2
                Dim B As Double = Dx1
                Dim XX As Double
                Dim YY1 As Double 'Найденное значение низ
                Dim YY2 As Double 'Найденное значение вверх
                Dim Y0 As Double
                Dim D1 As Double
                Dim D2 As Double
                Dim D3 As Double
                Dim D4 As Double

                ' This is a bisection between the first arc's end X and the second arc's start X.
                ' At each bound both circles give two roots, and the one nearer Y0, the first
                ' arc's end Y, is kept: D1 and D3 are the second circle at A and B, and D2 and D4
                ' are the first circle at A and B.
                Do
                    XX = (A + B) / 2
                    Y0 = Uy2

                    YY2 = dcY + Math.Sqrt(dRad * dRad - (A - dcX) * (A - dcX))
                    YY1 = dcY - Math.Sqrt(dRad * dRad - (A - dcX) * (A - dcX))
                    If Math.Abs(Y0 - YY2) < Math.Abs(Y0 - YY1) Then
                        D1 = YY2
                    Else
                        D1 = YY1
                    End If

                    YY2 = dcY + Math.Sqrt(dRad * dRad - (B - dcX) * (B - dcX))
                    YY1 = dcY - Math.Sqrt(dRad * dRad - (B - dcX) * (B - dcX))
                    If Math.Abs(Y0 - YY2) < Math.Abs(Y0 - YY1) Then
                        D3 = YY2
                    Else
                        D3 = YY1
                    End If

                    YY2 = ucY + Math.Sqrt(uRa * uRa - (A - ucX) * (A - ucX))
                    YY1 = ucY - Math.Sqrt(uRa * uRa - (A - ucX) * (A - ucX))
                    If Math.Abs(Y0 - YY2) < Math.Abs(Y0 - YY1) Then
                        D2 = YY2
                    Else
                        D2 = YY1
                    End If

                    YY2 = ucY + Math.Sqrt(uRa * uRa - (B - ucX) * (B - ucX))
                    YY1 = ucY - Math.Sqrt(uRa * uRa - (B - ucX) * (B - ucX))
                    If Math.Abs(Y0 - YY2) < Math.Abs(Y0 - YY1) Then
                        D4 = YY2
                    Else
                        D4 = YY1
                    End If

                    ' The half next to the bound where the two circles are vertically closer is
                    ' kept. Example: a gap of 0.2 at A and 1.5 at B moves B to XX.
                    If Math.Abs(D1 - D2) < Math.Abs(D3 - D4) Then
                        B = XX
                    Else
                        A = XX
                    End If
                Loop While Math.Abs(A - B) > 0.000001

                ' The joint takes the first circle's Y at XX, on the branch nearer Y0.
                YY2 = ucY + Math.Sqrt(uRa * uRa - (XX - ucX) * (XX - ucX))
                YY1 = ucY - Math.Sqrt(uRa * uRa - (XX - ucX) * (XX - ucX))
                If Math.Abs(Y0 - YY2) < Math.Abs(Y0 - YY1) Then Y0 = YY2 Else Y0 = YY1
                ' Both arcs now share this point, and neither radius nor centre changes.
                tbl2.Rows(i)("eX") = XX
                tbl2.Rows(i)("eY") = Y0
                tbl2.Rows(i + 1)("sX") = XX
                tbl2.Rows(i + 1)("sY") = Y0
            End If
            ' i advances by one on every path. After a corner arc is inserted at i + 1, the next
            ' pass pairs that arc with the line that follows it.
            i += 1
        Loop

        '--------------Удаляем излишки
        'Прибавляем  начальный элемент
        Dim msX As Double = tbl1.Rows(0)("sX") 'Для построения дуги
        ' The first offset element is stretched back to msX, the source start X, which is 0 after
        ' MoveTo0. A vertical first line (Ux1 = Ux2) is left as it is.
        If tbl2.Rows(0)("Tip") = "AcDbLine" Then
            Ux1 = tbl2.Rows(0)("sX")
            Uy1 = tbl2.Rows(0)("sY")
            Ux2 = tbl2.Rows(0)("eX")
            Uy2 = tbl2.Rows(0)("eY")
            If Ux1 <> Ux2 Then
                ' A shallow line, one that changes less in Y than in X, is extended along itself
                ' until it reaches X = msX.
                If (Math.Abs(Uy1 - Uy2) < Math.Abs(Ux1 - Ux2)) Then
                    Ny = ((Uy2 - Uy1) * msX + (Ux2 * Uy1 - Ux1 * Uy2)) / (Ux2 - Ux1)
                    tbl2.Rows(0)("sX") = msX
                    tbl2.Rows(0)("sY") = Ny
                Else
                    ' A steep rising first line instead gets an arc of radius Stp around the
                    ' source start point, inserted in front of it. The arc runs from directly
                    ' below that point up to the line's start. Example: source start (0,0) and Stp
                    ' 2 give an arc from (0,-2) with its centre at (0,0).
                    If (Uy1 < Uy2) Then
                        dr = tbl2.NewRow
                        dr("Tip") = "AcDbArc"
                        dr("sX") = msX
                        dr("sY") = tbl1.Rows(0)("sY") - Stp
                        dr("eX") = Ux1
                        dr("eY") = Uy1
                        dr("cX") = tbl1.Rows(0)("sX")
                        dr("cY") = tbl1.Rows(0)("sY")
                        dr("Rad") = Stp
                        dr("V") = True
                        tbl2.Rows.InsertAt(dr, 0)
                    Else
                        Ny = ((Uy2 - Uy1) * msX + (Ux2 * Uy1 - Ux1 * Uy2)) / (Ux2 - Ux1)
                        tbl2.Rows(0)("sX") = msX
                        tbl2.Rows(0)("sY") = Ny
                    End If
                End If
            End If
        ElseIf tbl2.Rows(0)("Tip") = "AcDbArc" Then
            Ux1 = tbl2.Rows(0)("sX")
            Uy1 = tbl2.Rows(0)("sY")
            Dim Rad As Double = tbl2.Rows(0)("Rad")
            Dim cX As Double = tbl2.Rows(0)("cX")
            Dim cY As Double = tbl2.Rows(0)("cY")
            Dim eA As Double = tbl1.Rows(0)("eA")
            v = tbl1.Rows(0)("V")
            ' With V true the start moves to msX on the lower half of the offset circle, the same
            ' half used by the joints above.
            If v = True Then
                Ny = cY - Math.Sqrt(Rad * Rad - (msX - cX) * (msX - cX))
                tbl2.Rows(0)("sX") = msX
                tbl2.Rows(0)("sY") = Ny
            Else
                ' For a V false arc, the source end angle eA decides between inserting a capping
                ' arc and moving the start onto the upper half of the offset circle.
                If (eA > 2.3561944901925003) Then
                    dr = tbl2.NewRow
                    dr("Tip") = "AcDbArc"
                    dr("sX") = msX
                    dr("sY") = tbl1.Rows(0)("sY") - Stp
                    dr("eX") = Ux1
                    dr("eY") = Uy1
                    dr("cX") = tbl1.Rows(0)("sX")
                    dr("cY") = tbl1.Rows(0)("sY")
                    dr("Rad") = Stp
                    dr("V") = True
                    ' The capping arc ends at the first element's original start (Ux1, Uy1), which
                    ' that element keeps.
                    tbl2.Rows.InsertAt(dr, 0)
                Else
                    Ny = cY + Math.Sqrt(Rad * Rad - (msX - cX) * (msX - cX))
                    tbl2.Rows(0)("sX") = msX
                    tbl2.Rows(0)("sY") = Ny
                End If
            End If
        End If

        'Прибавляем в конец
        Dim meX As Double = tbl1.Rows(tbl1.Rows.Count - 1)("eX") 'Для построения дуги
        ' The end is handled as a mirror of the start: the last element is stretched to meX, the
        ' source end X, and a vertical last line is left unchanged.
        If tbl2.Rows(tbl2.Rows.Count - 1)("Tip") = "AcDbLine" Then
            Ux1 = tbl2.Rows(tbl2.Rows.Count - 1)("sX")
            Uy1 = tbl2.Rows(tbl2.Rows.Count - 1)("sY")
            Ux2 = tbl2.Rows(tbl2.Rows.Count - 1)("eX")
            Uy2 = tbl2.Rows(tbl2.Rows.Count - 1)("eY")
            If Ux1 <> Ux2 Then
                If (Math.Abs(Uy1 - Uy2) < Math.Abs(Ux1 - Ux2)) Then
                    Ny = ((Uy2 - Uy1) * meX + (Ux2 * Uy1 - Ux1 * Uy2)) / (Ux2 - Ux1)
                    tbl2.Rows(tbl2.Rows.Count - 1)("eX") = meX
                    tbl2.Rows(tbl2.Rows.Count - 1)("eY") = Ny
                Else
                    ' A steep falling last line gets an arc of radius Stp around the source end
                    ' point, appended after it, which ends directly below that point.
                    If (Uy2 < Uy1) Then
                        dr = tbl2.NewRow
                        dr("Tip") = "AcDbArc"
                        dr("sX") = Ux2
                        dr("sY") = Uy2
                        dr("eX") = meX
                        dr("eY") = tbl1.Rows(tbl1.Rows.Count - 1)("eY") - Stp
                        dr("cX") = tbl1.Rows(tbl1.Rows.Count - 1)("eX")
                        dr("cY") = tbl1.Rows(tbl1.Rows.Count - 1)("eY")
                        dr("Rad") = Stp
                        dr("V") = True
                        tbl2.Rows.Add(dr)
                    Else
                        Ny = ((Uy2 - Uy1) * meX + (Ux2 * Uy1 - Ux1 * Uy2)) / (Ux2 - Ux1)
                        tbl2.Rows(tbl2.Rows.Count - 1)("eX") = meX
                        tbl2.Rows(tbl2.Rows.Count - 1)("eY") = Ny
                    End If
                End If
            End If
        ElseIf tbl2.Rows(tbl2.Rows.Count - 1)("Tip") = "AcDbArc" Then
            Ux2 = tbl2.Rows(tbl2.Rows.Count - 1)("eX")
            Uy2 = tbl2.Rows(tbl2.Rows.Count - 1)("eY")
            Dim Rad As Double = tbl2.Rows(tbl2.Rows.Count - 1)("Rad")
            Dim cX As Double = tbl2.Rows(tbl2.Rows.Count - 1)("cX")
            Dim cY As Double = tbl2.Rows(tbl2.Rows.Count - 1)("cY")
            ' The tbl1 and tbl2 last rows match here, because the loop and the start step only
            ' insert rows before the last one.
            Dim eA As Double = tbl1.Rows(tbl1.Rows.Count - 1)("eA")
            v = tbl1.Rows(tbl1.Rows.Count - 1)("V")
            If v = True Then
                Ny = cY - Math.Sqrt(Rad * Rad - (meX - cX) * (meX - cX))
                tbl2.Rows(tbl2.Rows.Count - 1)("eX") = meX
                tbl2.Rows(tbl2.Rows.Count - 1)("eY") = Ny
            Else
                ' For a V false arc, the source end angle eA again decides between appending a
                ' capping arc and moving the end onto the upper half of the offset circle.
                If (eA > 0.7853981633975) Then
                    dr = tbl2.NewRow
                    dr("Tip") = "AcDbArc"
                    dr("sX") = Ux2
                    dr("sY") = Uy2
                    dr("eX") = meX
                    dr("eY") = tbl1.Rows(tbl1.Rows.Count - 1)("eY") - Stp
                    dr("cX") = tbl1.Rows(tbl1.Rows.Count - 1)("eX")
                    dr("cY") = tbl1.Rows(tbl1.Rows.Count - 1)("eY")
                    dr("Rad") = Stp
                    dr("V") = True
                    tbl2.Rows.Add(dr)
                Else
                    Ny = cY + Math.Sqrt(Rad * Rad - (meX - cX) * (meX - cX))
                    tbl2.Rows(tbl2.Rows.Count - 1)("eX") = meX
                    tbl2.Rows(tbl2.Rows.Count - 1)("eY") = Ny
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Num / 2 is a floating division and \ 1 turns the result into a whole number, so doubling
    ''' gives back Num only when Num is even. Example: 6 gives 3 and then 6, so True. For 7, 3.5
    ''' becomes a whole number whose double is even and cannot be 7, so False.
    ''' </summary>
    Function Even(ByVal Num As Integer) As Boolean
        Return (Num = ((Num / 2) \ 1) * 2)
    End Function
    ''' <summary>
    ''' Returns True only when the server's version has the same first part as the running one and
    ''' is higher in the second, third or fourth part, compared in that order.
    ''' </summary>
    Public Function NewVersion() As Boolean
        Dim cl As New System.Net.WebClient()
        ' With Proxy set to Nothing, WebClient connects directly instead of through the system
        ' proxy settings.
        cl.Proxy = Nothing
        Dim s As String
        ' The running assembly's version prints as four dot-separated numbers.
        Dim CurVersion As String = My.Application.Info.Version.ToString
        Dim SrvVersionS() As String
        Dim CurVersionS() As String
        Try
            ' Any failure to download, such as no network or an HTTP error, ends the check with
            ' False.
            s = cl.DownloadString("http://updates.example/cncCAM/version.php")
        Catch
            Return False
        Finally
            ' Finally disposes the client on both paths, including after the Return in Catch.
            cl.Dispose()
        End Try

        ' Both versions need at least four dot-separated parts, and these indexes sit outside the
        ' Try. Val reads the leading digits and gives 0 for text.
        SrvVersionS = Split(s, ".")
        CurVersionS = Split(CurVersion, ".")
        If Val(SrvVersionS(0)) = Val(CurVersionS(0)) Then
            If Val(SrvVersionS(1)) > Val(CurVersionS(1)) Then
                Return True
            ElseIf Val(SrvVersionS(1)) = Val(CurVersionS(1)) Then
                If (Val(SrvVersionS(2)) > Val(CurVersionS(2))) Then
                    Return True
                ElseIf Val(SrvVersionS(2)) = Val(CurVersionS(2)) Then
                    ' Equal versions reach this test and return False, since only a strictly
                    ' larger fourth part counts.
                    If (Val(SrvVersionS(3)) > Val(CurVersionS(3))) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function
End Module
