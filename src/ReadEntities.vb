' Reads a DXF drawing into the shared table Main.lstDXF as a list of line and arc segments and
' then checks that list. ReadDXF rebuilds the table's columns, confirms the file is DXF, and walks
' the ENTITIES section one group code at a time. LINE, ARC and LWPOLYLINE entities become rows,
' and a polyline's bulged segments become arcs with a computed centre, radius and angles. It then
' sorts the rows by start X with SortTable, flips vertical lines so they join their neighbours,
' and hands the table to DelCollinear. Proverka works on the table that ReadDXF leaves, relying on
' its left-to-right order, and Option Compare Text makes every string test here case-insensitive.
Option Compare Text
Module ReadEntities
    Public Sub ReadDXF()
        Dim X1, Y1, X2, Y2, x0, y0, angleS, angleE, Radius, Bulge As Double
        Dim Deg As Boolean
        Dim tblLine As New DataTable
        Dim Entity, strDXF As String
        Dim reader As System.IO.StreamReader
        Dim row As DataRow
        Dim i As Long
        Dim phi, c, D, A, ChordX, ChordY, dX, dY, Chord As Double
        ' Reset drops rows and columns alike, so every call rebuilds the schema from scratch; in
        ' every row sX is never larger than eX.
        Main.lstDXF.Reset()
        Main.lstDXF.Columns.Add("Tip", Type.GetType("System.String")) 'Тип элемента
        Main.lstDXF.Columns.Add("sX", Type.GetType("System.Double")) 'X точки начала элемента
        Main.lstDXF.Columns.Add("sY", Type.GetType("System.Double")) 'Y точки начала элемента
        Main.lstDXF.Columns.Add("eX", Type.GetType("System.Double")) 'X точки конца элемента
        Main.lstDXF.Columns.Add("eY", Type.GetType("System.Double")) 'Y точки конца элемента
        Main.lstDXF.Columns.Add("cX", Type.GetType("System.Double")) 'X центра элемента
        Main.lstDXF.Columns.Add("cY", Type.GetType("System.Double")) 'Y центра элемента
        Main.lstDXF.Columns.Add("Rad", Type.GetType("System.Double")) 'Радиус элемента
        Main.lstDXF.Columns.Add("sA", Type.GetType("System.Double")) 'Угол начала элемента
        Main.lstDXF.Columns.Add("eA", Type.GetType("System.Double")) 'Угол конца элемента
        Main.lstDXF.Columns.Add("V", Type.GetType("System.Boolean")) 'Направление элемента
        reader = New System.IO.StreamReader(FormSet.tbFileDWG.Text)
        ' Deg is reused as a "marker not found yet" flag; it becomes False only when a line equals
        ' $ACADVER.
        Deg = True
        'Проверим, это файл DXF или нет
        While reader.Peek > -1
            strDXF = reader.ReadLine
            If strDXF = "$ACADVER" Then
                Deg = False
                Exit While
            End If
        End While
        If Deg Then
            MsgBox("Это не файл DXF!", MsgBoxStyle.Critical)
            reader.Close()
            Exit Sub
        End If
        'Найдем начало чертежа
        While reader.Peek > -1
            strDXF = reader.ReadLine
            If strDXF = "ENTITIES" Then Exit While
            If strDXF = "EOF" Then
                MsgBox("Нет чертежа!", MsgBoxStyle.Critical)
                reader.Close()
                Exit Sub
            End If
        End While
        ' Skips the line right after ENTITIES, which is the "  0" group code before the first
        ' entity, so the read at the top of the Do loop gets the entity name.
        strDXF = reader.ReadLine
        'Начнем читать чертеж
        Do
            X1 = 0
            Y1 = 0
            X2 = 0
            Y2 = 0
            x0 = 0
            y0 = 0
            angleS = 0
            angleE = 0
            Radius = 0
            ' The vertex table is rebuilt for every entity. Its V column holds the raw bulge as a
            ' Double, unlike the Boolean V of lstDXF.
            tblLine.Reset()
            tblLine.Columns.Add("X", Type.GetType("System.Double")) 'Временная таблица
            tblLine.Columns.Add("Y", Type.GetType("System.Double"))
            tblLine.Columns.Add("V", Type.GetType("System.Double"))
            strDXF = reader.ReadLine
            Entity = strDXF
            ' Known codes read their value line inside their own case, and Case Else consumes one
            ' line per pass. An entity therefore ends at the first line equal to "  0", which
            ' leaves strDXF ready for the next entity name. Codes match only in the
            ' three-character right-aligned form written here.
            While strDXF <> "  0"
                If Entity = "LINE" Then
                    Select Case strDXF
                        Case " 10"
                            X1 = Val(reader.ReadLine)
                            strDXF = reader.ReadLine
                        Case " 20"
                            Y1 = Val(reader.ReadLine)
                            strDXF = reader.ReadLine
                        Case " 11"
                            X2 = Val(reader.ReadLine)
                            strDXF = reader.ReadLine
                        Case " 21"
                            Y2 = Val(reader.ReadLine)
                            strDXF = reader.ReadLine
                        Case Else
                            strDXF = reader.ReadLine
                    End Select
                ElseIf Entity = "ARC" Then
                    Select Case strDXF
                        Case " 10"
                            x0 = Val(reader.ReadLine)
                            strDXF = reader.ReadLine
                        Case " 20"
                            y0 = Val(reader.ReadLine)
                            strDXF = reader.ReadLine
                        Case " 40"
                            Radius = Val(reader.ReadLine)
                            strDXF = reader.ReadLine
                        Case " 50"
                            ' Angles are stored in radians, for example 90 degrees becomes about
                            ' 1.5708.
                            angleS = Val(reader.ReadLine) * 3.14159265359 / 180
                            strDXF = reader.ReadLine
                        Case " 51"
                            angleE = Val(reader.ReadLine) * 3.14159265359 / 180
                            strDXF = reader.ReadLine
                        Case Else
                            strDXF = reader.ReadLine
                    End Select
                ElseIf Entity = "LWPOLYLINE" Then
                    ' Deg now means "a vertex has been started". Each new 10 code first stores the
                    ' previous vertex with the bulge read after it. The bulge therefore belongs to
                    ' the segment leaving that vertex.
                    Deg = False
                    While True
                        Select Case strDXF
                            Case " 10"
                                If Deg Then
                                    row = tblLine.NewRow
                                    row("X") = X1
                                    row("Y") = Y1
                                    row("V") = Bulge
                                    tblLine.Rows.Add(row)
                                End If
                                Deg = True
                                X1 = Val(reader.ReadLine)
                                strDXF = reader.ReadLine
                                Bulge = 0
                            Case " 20"
                                Y1 = Val(reader.ReadLine)
                                strDXF = reader.ReadLine
                            Case " 42"
                                Bulge = Val(reader.ReadLine)
                                strDXF = reader.ReadLine
                            ' The final vertex is stored here, and the inner While exits with
                            ' strDXF still "  0", which also ends the outer While. Only codes 10,
                            ' 20 and 42 are used.
                            Case "  0"
                                row = tblLine.NewRow
                                row("X") = X1
                                row("Y") = Y1
                                row("V") = Bulge
                                tblLine.Rows.Add(row)
                                Exit While
                            Case Else
                                strDXF = reader.ReadLine
                        End Select
                    End While
                ElseIf Entity = "ENDSEC" Then
                    Exit Do
                Else
                    ' Any other entity is read through to the next "  0" and left out.
                    strDXF = reader.ReadLine
                End If
            End While
            ' Endpoints are ordered by X rounded to 3 decimals, so X1 = 5.0004 and X2 = 5.0001
            ' count as equal and keep the file's order.
            If Entity = "LINE" Then
                row = Main.lstDXF.NewRow
                row("Tip") = "AcDbLine"
                If Math.Round(X1, 3) <= Math.Round(X2, 3) Then
                    row("sX") = X1
                    row("sY") = Y1
                    row("eX") = X2
                    row("eY") = Y2
                Else
                    row("sX") = X2
                    row("sY") = Y2
                    row("eX") = X1
                    row("eY") = Y1
                End If
                Main.lstDXF.Rows.Add(row)
            ElseIf Entity = "ARC" Then
                row = Main.lstDXF.NewRow
                row("Tip") = "AcDbArc"
                row("cX") = x0
                row("cY") = y0
                row("sA") = angleS
                row("eA") = angleE
                row("Rad") = Radius
                ' Start and end points come from the centre, radius and the two angles. sA and eA
                ' stay as read even when the points are swapped below.
                X1 = x0 + Radius * Math.Cos(angleS)
                Y1 = y0 + Radius * Math.Sin(angleS)
                X2 = x0 + Radius * Math.Cos(angleE)
                Y2 = y0 + Radius * Math.Sin(angleE)
                ' V is True when the point at the start angle is the left one, for example centre
                ' (0,0), R = 1, angles 0 and pi/2 give X1 = 1 and X2 = 0, so V is False and the
                ' start becomes (0,1).
                If X2 > X1 Then
                    row("V") = True
                    row("sX") = X1
                    row("sY") = Y1
                    row("eX") = X2
                    row("eY") = Y2
                Else
                    row("V") = False
                    row("sX") = X2
                    row("sY") = Y2
                    row("eX") = X1
                    row("eY") = Y1
                End If
                Main.lstDXF.Rows.Add(row)
            ElseIf Entity = "LWPOLYLINE" Then
                ' Each pair of consecutive vertices gives one row, so n vertices give n - 1 rows
                ' and a single vertex gives none.
                For i = 0 To tblLine.Rows.Count - 2
                    row = Main.lstDXF.NewRow
                    If tblLine.Rows(i)("V") = 0 Then
                        X1 = tblLine.Rows(i)("X")
                        Y1 = tblLine.Rows(i)("Y")
                        X2 = tblLine.Rows(i + 1)("X")
                        Y2 = tblLine.Rows(i + 1)("Y")
                        row("Tip") = "AcDbLine"
                        If Math.Round(X1, 3) <= Math.Round(X2, 3) Then
                            row("sX") = X1
                            row("sY") = Y1
                            row("eX") = X2
                            row("eY") = Y2
                        Else
                            row("sX") = X2
                            row("sY") = Y2
                            row("eX") = X1
                            row("eY") = Y1
                        End If
                    Else
                        X1 = tblLine.Rows(i)("X")
                        Y1 = tblLine.Rows(i)("Y")
                        X2 = tblLine.Rows(i + 1)("X")
                        Y2 = tblLine.Rows(i + 1)("Y")
                        ChordX = Math.Abs(X1 - X2)
                        ChordY = Math.Abs(Y1 - Y2)
                        Chord = Math.Sqrt(ChordX * ChordX + ChordY * ChordY)
                        ' A bulge is tan(angle/4), so phi is the signed included angle. A negative
                        ' bulge gives a negative Radius, which A squares away and which the Rad
                        ' column later takes as an absolute value.
                        phi = Math.Atan(tblLine.Rows(i)("V")) * 4
                        Radius = Chord / (2 * Math.Sin(phi / 2))
                        ' A is the distance from the chord midpoint to the centre along the
                        ' chord's normal. An arc larger than a half circle (bulge beyond 1) has its
                        ' centre on the other side of the chord.
                        A = Math.Sqrt(Radius * Radius - Chord / 2 * (Chord / 2))
                        If Math.Abs(tblLine.Rows(i)("V")) > 1 Then A = -A
                        ' The centre is the chord midpoint moved by A along the chord's left
                        ' normal for a positive bulge and the right one for a negative bulge. For
                        ' example P1 = (0,0), P2 = (2,0) and bulge tan(pi/8) give phi = pi/2,
                        ' Radius about 1.4142, A = 1 and centre (1,1). The X1 < X2 branches differ
                        ' only in V, which follows the ARC rule by treating the counterclockwise
                        ' start point as the start.
                        If tblLine.Rows(i)("V") > 0 Then
                            If X1 < X2 Then
                                c = X1 + (X2 - X1) / 2 - A * (Y2 - Y1) / Chord
                                D = Y1 + (Y2 - Y1) / 2 + A * (X2 - X1) / Chord
                                row("V") = True
                            Else
                                c = X1 + (X2 - X1) / 2 - A * (Y2 - Y1) / Chord
                                D = Y1 + (Y2 - Y1) / 2 + A * (X2 - X1) / Chord
                                row("V") = False
                            End If
                        ElseIf tblLine.Rows(i)("V") < 0 Then
                            If X1 < X2 Then
                                c = X1 + (X2 - X1) / 2 + A * (Y2 - Y1) / Chord
                                D = Y1 + (Y2 - Y1) / 2 - A * (X2 - X1) / Chord
                                row("V") = False
                            Else
                                c = X1 + (X2 - X1) / 2 + A * (Y2 - Y1) / Chord
                                D = Y1 + (Y2 - Y1) / 2 - A * (X2 - X1) / Chord
                                row("V") = True
                            End If
                        End If
                        row("Tip") = "AcDbArc"
                        row("cX") = c
                        row("cY") = D
                        row("Rad") = Math.Abs(Radius)
                        dX = X1 - c
                        dY = Y1 - D
                        ' Atan2(|dX|, |dY|) measures from the Y axis. The branches below turn it
                        ' into the angle from +X in the range 0..2*pi. For dX = dY = 1 the angle
                        ' is pi/4; for dX = -1, dY = 1 it is 3*pi/4. A point on an axis through
                        ' the centre falls into one of them too: dX = -1, dY = 0 gives pi.
                        angleS = Math.Atan2(Math.Abs(dX), Math.Abs(dY))
                        ' Each condition tests dX and dY rather than angleS, and the four cases do
                        ' not overlap, so exactly one of them adjusts the angle.
                        If dX > 0 And dY < 0 Then angleS = 3.14159265359 + 3.14159265359 / 2 + angleS
                        If dX <= 0 And dY < 0 Then angleS = 3.14159265359 + 3.14159265359 / 2 - angleS
                        If dX < 0 And dY >= 0 Then angleS = 3.14159265359 / 2 + angleS
                        If dX >= 0 And dY >= 0 Then angleS = 3.14159265359 / 2 - angleS
                        ' The end point goes through the same mapping from its own offset to the
                        ' centre.
                        dX = X2 - c
                        dY = Y2 - D
                        angleE = Math.Atan2(Math.Abs(dX), Math.Abs(dY))
                        If dX > 0 And dY < 0 Then angleE = 3.14159265359 + 3.14159265359 / 2 + angleE
                        If dX <= 0 And dY < 0 Then angleE = 3.14159265359 + 3.14159265359 / 2 - angleE
                        If dX < 0 And dY >= 0 Then angleE = 3.14159265359 / 2 + angleE
                        If dX >= 0 And dY >= 0 Then angleE = 3.14159265359 / 2 - angleE

                        ' The smaller angle always goes to sA, whatever the bulge sign.
                        If angleS < angleE Then
                            row("sA") = angleS
                            row("eA") = angleE
                        Else
                            row("sA") = angleE
                            row("eA") = angleS
                        End If
                        ' Unlike straight segments, this comparison is not rounded.
                        If X2 > X1 Then
                            row("sX") = X1
                            row("sY") = Y1
                            row("eX") = X2
                            row("eY") = Y2
                        Else
                            row("sX") = X2
                            row("sY") = Y2
                            row("eX") = X1
                            row("eY") = Y1
                        End If
                    End If
                    Main.lstDXF.Rows.Add(row)
                Next
            End If
        Loop
        reader.Close()
        ' The rows are sorted by start X and then end X. The later neighbour checks and Proverka
        ' rely on this order.
        Main.lstDXF = SortTable(Main.lstDXF)
        For i = 0 To (Main.lstDXF.Rows.Count - 1)
            ' A vertical line, whose X values match to 3 decimals, is flipped so its Y values
            ' continue from its neighbour. X1 serves only as a swap temporary.
            If Main.lstDXF.Rows(i)("Tip") = "AcDbLine" And Math.Round(Main.lstDXF.Rows(i)("sX"), 3) = Math.Round(Main.lstDXF.Rows(i)("eX"), 3) Then
                If i = 0 Then
                    ' The first row has no predecessor, so it is flipped when its start Y matches
                    ' either Y of the next row. The flip puts the shared Y into eY.
                    If Main.lstDXF.Rows.Count > 1 AndAlso (Math.Round(Main.lstDXF.Rows(i)("sY"), 3) = Math.Round(Main.lstDXF.Rows(i + 1)("sY"), 3) Or Math.Round(Main.lstDXF.Rows(i)("sY"), 3) = Math.Round(Main.lstDXF.Rows(i + 1)("eY"), 3)) Then
                        X1 = Main.lstDXF.Rows(i)("eY")
                        Main.lstDXF.Rows(i)("eY") = Main.lstDXF.Rows(i)("sY")
                        Main.lstDXF.Rows(i)("sY") = X1
                    End If
                Else
                    ' A later row is flipped when its end Y equals the previous row's end Y. For
                    ' example, if the previous row ends at Y = 5, a vertical line with sY = 0 and
                    ' eY = 5 becomes sY = 5 and eY = 0.
                    If Math.Round(Main.lstDXF.Rows(i)("eY"), 3) = Math.Round(Main.lstDXF.Rows(i - 1)("eY"), 3) Then
                        X1 = Main.lstDXF.Rows(i)("eY")
                        Main.lstDXF.Rows(i)("eY") = Main.lstDXF.Rows(i)("sY")
                        Main.lstDXF.Rows(i)("sY") = X1
                    End If
                End If
            End If
        Next
        'Удаляем прямые без информации
        DelCollinear(Main.lstDXF)
    End Sub

    ''' <summary>
    ''' Returns True unless a check fails, showing a message box for each failure. Later checks
    ''' still run after most failures, but a gap ends the check at once.
    ''' </summary>
    Public Function Proverka() As Boolean
        Proverka = True
        Dim i As Integer
        'Проверка чертежа
        If Main.lstDXF.Rows.Count < 2 Then
            MsgBox("В чертеже только одна линия!", MsgBoxStyle.Critical)
            Proverka = False
            ' With no rows, the code stops here because the tests below read row 0. With one row,
            ' the check goes on.
            If Main.lstDXF.Rows.Count = 0 Then Exit Function
        End If
        If Math.Round(Main.lstDXF.Rows(0)("sX"), 3) = Math.Round(Main.lstDXF.Rows(0)("eX"), 3) Then
            MsgBox("Чертеж не должен начинаться с линии, перпендикулярной оси Х!", MsgBoxStyle.Critical)
            Proverka = False
        End If
        ' Each row must end at the X where the next row starts, to 3 decimals. Only X is compared,
        ' so rows that meet in X but differ in Y pass.
        For i = 0 To (Main.lstDXF.Rows.Count - 2)
            If Math.Round(Main.lstDXF.Rows(i)("eX"), 3) <> Math.Round(Main.lstDXF.Rows(i + 1)("sX"), 3) Then
                MsgBox("Разрыв в чертеже!", MsgBoxStyle.Critical)
                Proverka = False
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Copies the table, clears the original, which keeps its columns, and imports the rows back in
    ''' sX then eX order. The same object is returned, so the caller's assignment keeps the same
    ''' instance.
    ''' </summary>
    Private Function SortTable(ByRef tbl As DataTable) As DataTable
        Dim Tablica As DataTable = tbl.Copy
        tbl.Clear()
        'Sort DataTable
        Dim rows() As DataRow
        rows = Tablica.Select("", "sX ASC, eX ASC")
        For Each row As DataRow In rows
            tbl.ImportRow(row)
        Next
        Tablica.Clear()
        SortTable = tbl
    End Function

    ''' <summary>
    ''' Works the same way as SortTable, but for a table with an X column, ordering its rows by X
    ''' alone.
    ''' </summary>
    Private Function SortPLN(ByRef tbl As DataTable) As DataTable
        Dim newtable As DataTable = tbl.Copy
        tbl.Clear()
        'Sort DataTable
        Dim rows() As DataRow
        rows = newtable.Select("", "X ASC")
        For Each row As DataRow In rows
            tbl.ImportRow(row)
        Next
        newtable.Clear()
        SortPLN = tbl
    End Function

End Module
