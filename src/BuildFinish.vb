' Turns two profile tables, lstFnl1 and lstFnl2, whose rows are AcDbLine or AcDbArc segments, into
' a sampled point table lstPntFn through a fixed chain of calls. MoveTo0Finish shifts the profiles
' (and lstB1) so lstFnl2 starts at X 0 with its lowest Y at 0. BldFinish then offsets one profile
' and closes both with lines down to a safety level. BuildFinishPointX pairs every distinct
' endpoint X with the segment of each profile covering it in lstStr, and BuildFinishGkod evaluates
' both profiles at those X values before calling BldOffsetBase. All tables are module-level state,
' so each sub depends on the previous one having filled them; Option Compare Text makes the Tip
' string tests case-insensitive.
Option Compare Text

Module BuildFinish

    ''' <summary>
    ''' Uses lstFnl2 as the reference for both shifts and applies the same offsets to lstFnl1 and
    ''' lstB1, so all three tables keep their positions relative to each other; entry point of the
    ''' chain.
    ''' </summary>
    Public Sub MoveTo0Finish()
        Dim i As Long, smy As Double, smxr As Double
        ' Read once before the loops, because the first loop sets lstFnl2 row 0's own sX to 0.
        smxr = lstFnl2.Rows(0).Item("sX")
        For i = 0 To lstFnl2.Rows.Count - 1
            lstFnl2.Rows.Item(i).Item("sX") = lstFnl2.Rows.Item(i).Item("sX") - smxr
            lstFnl2.Rows.Item(i).Item("eX") = lstFnl2.Rows.Item(i).Item("eX") - smxr
            ' Only arcs carry a centre, so cX is shifted just for them; skipping it would detach
            ' the centre from its endpoints.
            If lstFnl2.Rows(i).Item("Tip") = "AcDbArc" Then
                lstFnl2.Rows.Item(i).Item("cX") = lstFnl2.Rows.Item(i).Item("cX") - smxr
            End If
        Next i
        For i = 0 To lstFnl1.Rows.Count - 1
            lstFnl1.Rows.Item(i).Item("sX") = lstFnl1.Rows.Item(i).Item("sX") - smxr
            lstFnl1.Rows.Item(i).Item("eX") = lstFnl1.Rows.Item(i).Item("eX") - smxr
            If lstFnl1.Rows(i).Item("Tip") = "AcDbArc" Then
                lstFnl1.Rows.Item(i).Item("cX") = lstFnl1.Rows.Item(i).Item("cX") - smxr
            End If
        Next i
        For i = 0 To lstB1.Rows.Count - 1
            lstB1.Rows.Item(i).Item("sX") = lstB1.Rows.Item(i).Item("sX") - smxr
            lstB1.Rows.Item(i).Item("eX") = lstB1.Rows.Item(i).Item("eX") - smxr
            If lstB1.Rows(i).Item("Tip") = "AcDbArc" Then
                lstB1.Rows.Item(i).Item("cX") = lstB1.Rows.Item(i).Item("cX") - smxr
            End If
        Next i

        ' The minimum is searched over lstFnl2 alone, starting from its first start Y.
        smy = lstFnl2.Rows(0).Item("sY")
        For i = 0 To lstFnl2.Rows.Count - 1
            smy = Math.Min(smy, lstFnl2.Rows(i).Item("sY"))
            smy = Math.Min(smy, lstFnl2.Rows(i).Item("eY"))
        Next i

        For i = 0 To lstFnl2.Rows.Count - 1
            ' An arc flagged V is the lower half of its circle (BuildFinishGkod uses the minus
            ' root for it), so its bottom cY - Rad can lie below both endpoints; e.g. centre Y 5,
            ' radius 3, endpoints at Y 4 gives a candidate of 2.
            If lstFnl2.Rows(i).Item("Tip") = "AcDbArc" Then
                If lstFnl2.Rows(i).Item("V") Then
                    smy = Math.Min(smy, lstFnl2.Rows(i).Item("cY") - lstFnl2.Rows(i).Item("Rad"))
                End If
            End If
        Next i
        ' After this shift the lowest point of lstFnl2 sits at Y 0, which the negative safety
        ' level in BldFinish is measured from.
        For i = 0 To lstFnl2.Rows.Count - 1
            lstFnl2.Rows.Item(i).Item("sY") = lstFnl2.Rows.Item(i).Item("sY") - smy
            lstFnl2.Rows.Item(i).Item("eY") = lstFnl2.Rows.Item(i).Item("eY") - smy
            If lstFnl2.Rows(i).Item("Tip") = "AcDbArc" Then
                lstFnl2.Rows.Item(i).Item("cY") = lstFnl2.Rows.Item(i).Item("cY") - smy
            End If
        Next i
        For i = 0 To lstFnl1.Rows.Count - 1
            lstFnl1.Rows.Item(i).Item("sY") = lstFnl1.Rows.Item(i).Item("sY") - smy
            lstFnl1.Rows.Item(i).Item("eY") = lstFnl1.Rows.Item(i).Item("eY") - smy
            If lstFnl1.Rows(i).Item("Tip") = "AcDbArc" Then
                lstFnl1.Rows.Item(i).Item("cY") = lstFnl1.Rows.Item(i).Item("cY") - smy
            End If
        Next i
        For i = 0 To lstB1.Rows.Count - 1
            lstB1.Rows.Item(i).Item("sY") = lstB1.Rows.Item(i).Item("sY") - smy
            lstB1.Rows.Item(i).Item("eY") = lstB1.Rows.Item(i).Item("eY") - smy
            If lstB1.Rows(i).Item("Tip") = "AcDbArc" Then
                lstB1.Rows.Item(i).Item("cY") = lstB1.Rows.Item(i).Item("cY") - smy
            End If
        Next i
        BldFinish()
    End Sub
    ''' <summary>
    ''' Shifts one profile sideways by the gap setting, then frames both profiles with closing lines
    ''' at Y = -safety distance: the shifted profile gets a lead-in from X 0, and the other gets a
    ''' lead-out that ends under the shifted profile's last point.
    ''' </summary>
    Public Sub BldFinish()

        Dim nr As Integer

        ' Val yields 0 for text that is not a number, so an empty gap field leaves the profiles
        ' where they are.
        Dim rez As Double = Val(FormSet.tbRezBetween.Text)
        ' With an even layer count lstFnl1 is the one moved; with an odd count it is lstFnl2, and
        ' the same parity picks the branch below and the Y/Z order in BuildFinishGkod.
        If Even(Val(FormSet.tbQntLayer.Text)) Then
            For nr = 0 To lstFnl1.Rows.Count - 1
                lstFnl1.Rows.Item(nr).Item("sX") = lstFnl1.Rows.Item(nr).Item("sX") + rez
                lstFnl1.Rows.Item(nr).Item("eX") = lstFnl1.Rows.Item(nr).Item("eX") + rez
                If lstFnl1.Rows.Item(nr).Item("Tip") = "AcDbArc" Then
                    lstFnl1.Rows.Item(nr).Item("cX") = lstFnl1.Rows.Item(nr).Item("cX") + rez
                End If
            Next nr
        Else
            For nr = 0 To lstFnl2.Rows.Count - 1
                lstFnl2.Rows.Item(nr).Item("sX") = lstFnl2.Rows.Item(nr).Item("sX") + rez
                lstFnl2.Rows.Item(nr).Item("eX") = lstFnl2.Rows.Item(nr).Item("eX") + rez
                If lstFnl2.Rows.Item(nr).Item("Tip") = "AcDbArc" Then
                    lstFnl2.Rows.Item(nr).Item("cX") = lstFnl2.Rows.Item(nr).Item("cX") + rez
                End If
            Next nr
        End If

        ' Negative, so the closing lines run below the Y 0 floor that MoveTo0Finish set.
        Dim tY As Double = -Val(FormSet.tbSafetyDist.Text)

        Dim NewRow As DataRow
        If Even(Val(FormSet.tbQntLayer.Text)) Then
            ' A vertical line from (first start X, tY) up to the profile's first start point,
            ' placed at index 0.
            NewRow = lstFnl1.NewRow
            NewRow.Item("Tip") = "AcDbLine"
            NewRow.Item("sX") = lstFnl1.Rows(0).Item("sX")
            NewRow.Item("sY") = tY
            NewRow.Item("eX") = lstFnl1.Rows(0).Item("sX")
            NewRow.Item("eY") = lstFnl1.Rows(0).Item("sY")
            lstFnl1.Rows.InsertAt(NewRow, 0)
            ' Inserted ahead of the vertical one, this horizontal runs from X 0 to its foot;
            ' Rows(0) here is already the vertical line, whose sX equals the old first start.
            ' Example: start (2, 0.5) and safety 3 give (0,-3)-(2,-3) then (2,-3)-(2,0.5).
            NewRow = lstFnl1.NewRow
            NewRow.Item("Tip") = "AcDbLine"
            NewRow.Item("sX") = 0
            NewRow.Item("sY") = tY
            NewRow.Item("eX") = lstFnl1.Rows(0).Item("sX")
            NewRow.Item("eY") = tY
            lstFnl1.Rows.InsertAt(NewRow, 0)

            ' The other profile gets a vertical drop from its last end point to tY.
            NewRow = lstFnl2.NewRow
            NewRow.Item("Tip") = "AcDbLine"
            NewRow.Item("sX") = lstFnl2.Rows(lstFnl2.Rows.Count - 1).Item("eX")
            NewRow.Item("sY") = lstFnl2.Rows(lstFnl2.Rows.Count - 1).Item("eY")
            NewRow.Item("eX") = lstFnl2.Rows(lstFnl2.Rows.Count - 1).Item("eX")
            NewRow.Item("eY") = tY
            lstFnl2.Rows.Add(NewRow)
            ' Then a horizontal at tY to lstFnl1's last eX; nothing was appended to lstFnl1 in
            ' this branch, so that is still its original last end.
            NewRow = lstFnl2.NewRow
            NewRow.Item("Tip") = "AcDbLine"
            NewRow.Item("sX") = lstFnl2.Rows(lstFnl2.Rows.Count - 1).Item("eX")
            NewRow.Item("sY") = tY
            NewRow.Item("eX") = lstFnl1.Rows(lstFnl1.Rows.Count - 1).Item("eX")
            NewRow.Item("eY") = tY
            lstFnl2.Rows.Add(NewRow)
        Else
            ' Mirror of the even branch with the roles of lstFnl1 and lstFnl2 swapped.
            NewRow = lstFnl2.NewRow
            NewRow.Item("Tip") = "AcDbLine"
            NewRow.Item("sX") = lstFnl2.Rows(0).Item("sX")
            NewRow.Item("sY") = tY
            NewRow.Item("eX") = lstFnl2.Rows(0).Item("sX")
            NewRow.Item("eY") = lstFnl2.Rows(0).Item("sY")
            lstFnl2.Rows.InsertAt(NewRow, 0)
            NewRow = lstFnl2.NewRow
            NewRow.Item("Tip") = "AcDbLine"
            NewRow.Item("sX") = 0
            NewRow.Item("sY") = tY
            NewRow.Item("eX") = lstFnl2.Rows(0).Item("sX")
            NewRow.Item("eY") = tY
            lstFnl2.Rows.InsertAt(NewRow, 0)

            NewRow = lstFnl1.NewRow
            NewRow.Item("Tip") = "AcDbLine"
            NewRow.Item("sX") = lstFnl1.Rows(lstFnl1.Rows.Count - 1).Item("eX")
            NewRow.Item("sY") = lstFnl1.Rows(lstFnl1.Rows.Count - 1).Item("eY")
            NewRow.Item("eX") = lstFnl1.Rows(lstFnl1.Rows.Count - 1).Item("eX")
            NewRow.Item("eY") = tY
            lstFnl1.Rows.Add(NewRow)
            NewRow = lstFnl1.NewRow
            NewRow.Item("Tip") = "AcDbLine"
            NewRow.Item("sX") = lstFnl1.Rows(lstFnl1.Rows.Count - 1).Item("eX")
            NewRow.Item("sY") = tY
            NewRow.Item("eX") = lstFnl2.Rows(lstFnl2.Rows.Count - 1).Item("eX")
            NewRow.Item("eY") = tY
            lstFnl1.Rows.Add(NewRow)
        End If

        ' Runs only after the closing lines exist, and before BuildFinishPointX collects X values
        ' from both tables.
        DelCollinear(lstFnl1)
        DelCollinear(lstFnl2)
        BuildFinishPointX()
    End Sub

    ''' <summary>
    ''' Builds lstX, the sorted distinct endpoint X values of both profiles, then lstStr, which
    ''' pairs each X with the index of the segment in each profile that starts at or crosses it, or
    ''' marks a vertical segment there with -1 for the other profile.
    ''' </summary>
    Public Sub BuildFinishPointX()
        Dim i, i1, i2, nr1 As Integer, xS As Double
        Dim newRW As DataRow
        ' Reset also removes columns, so the X column has to be added again on every run.
        lstX.Reset()
        lstX.Columns.Add("X", Type.GetType("System.Double"))
        For i = 0 To lstFnl1.Rows.Count - 1
            ' Rounding to 3 decimals makes endpoints that coincide after the earlier shifts
            ' compare exactly equal, which the duplicate removal and the xS = sX tests below
            ' depend on.
            lstFnl1.Rows(i).Item("sX") = Math.Round(lstFnl1.Rows(i).Item("sX"), 3)
            lstFnl1.Rows(i).Item("eX") = Math.Round(lstFnl1.Rows(i).Item("eX"), 3)
            newRW = lstX.NewRow
            newRW.Item("X") = lstFnl1.Rows(i).Item("sX")
            lstX.Rows.Add(newRW)
            newRW = lstX.NewRow
            newRW.Item("X") = lstFnl1.Rows(i).Item("eX")
            lstX.Rows.Add(newRW)
        Next i
        For i = 0 To lstFnl2.Rows.Count - 1
            lstFnl2.Rows(i).Item("sX") = Math.Round(lstFnl2.Rows(i).Item("sX"), 3)
            lstFnl2.Rows(i).Item("eX") = Math.Round(lstFnl2.Rows(i).Item("eX"), 3)
            newRW = lstX.NewRow
            newRW.Item("X") = lstFnl2.Rows(i).Item("sX")
            lstX.Rows.Add(newRW)
            newRW = lstX.NewRow
            newRW.Item("X") = lstFnl2.Rows(i).Item("eX")
            lstX.Rows.Add(newRW)
        Next i
        ' SortTableX returns the same table instance it was given, now in ascending X order.
        lstX = SortTableX(lstX)
        ' nr1 is the index of the last remaining row and shrinks with each deletion; e.g. 0, 0, 5,
        ' 5, 5, 10 is reduced to 0, 5, 10.
        nr1 = lstX.Rows.Count - 1
        i = 0
        Do
            ' These rows were added without AcceptChanges, so Delete removes each one from the
            ' collection at once and the next row slides into position i + 1 for the next
            ' comparison.
            While lstX.Rows(i).Item("X") = lstX.Rows(i + 1).Item("X")
                lstX.Rows(i + 1).Delete()
                nr1 -= 1
                ' Stops when the deletions have reached the end of the table, so Rows(i + 1) is
                ' not read past the last row.
                If i = nr1 Then
                    Exit While
                End If
            End While
            i += 1
        Loop While i < nr1

        ' One row per segment pairing: X, Str1 as the lstFnl1 row index and Str2 as the lstFnl2
        ' row index, with -1 meaning the other profile is vertical at this X.
        lstStr.Reset()
        lstStr.Columns.Add("X", Type.GetType("System.Double"))
        lstStr.Columns.Add("Str1", Type.GetType("System.Int32"))
        lstStr.Columns.Add("Str2", Type.GetType("System.Int32"))
        For i = 0 To lstX.Rows.Count - 1
            xS = lstX.Rows(i).Item("X")

            ' A row is always started for the X, even if neither profile later matches it.
            newRW = lstStr.NewRow
            newRW.Item("X") = xS
            lstStr.Rows.Add(newRW)
            For i1 = 0 To lstFnl1.Rows.Count - 1
                ' A segment with sX = eX = xS is vertical at this X.
                If xS = lstFnl1.Rows(i1).Item("sX") And xS = lstFnl1.Rows(i1).Item("eX") Then
                    ' If the row for this X is still empty, it becomes the vertical row; otherwise
                    ' a separate one is made.
                    If IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1).Item("Str1")) And IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1).Item("Str2")) Then
                        lstStr.Rows(lstStr.Rows.Count - 1).Item("Str1") = i1
                        lstStr.Rows(lstStr.Rows.Count - 1).Item("Str2") = -1
                    Else
                        newRW = lstStr.NewRow
                        newRW.Item("X") = xS
                        newRW.Item("Str1") = i1
                        newRW.Item("Str2") = -1
                        ' InsertAt Count - 1 puts the vertical row before the row holding this X's
                        ' spanning segments, so its points come first in BuildFinishGkod.
                        lstStr.Rows.InsertAt(newRW, lstStr.Rows.Count - 1)
                    End If
                End If
                ' Half-open test: a segment ending at xS does not match, only one starting at or
                ' crossing it, assuming sX < eX; vertical segments never pass it. E.g. segments
                ' 0-5 and 5-10 give X 5 only the second.
                If xS >= lstFnl1.Rows(i1).Item("sX") And xS < lstFnl1.Rows(i1).Item("eX") Then
                    ' Fills the row's first slot; a second lstFnl1 match at the same X gets a row
                    ' of its own.
                    If IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1).Item("Str1")) Then
                        lstStr.Rows(lstStr.Rows.Count - 1).Item("Str1") = i1
                    Else
                        newRW = lstStr.NewRow
                        newRW.Item("X") = xS
                        newRW.Item("Str1") = i1
                        lstStr.Rows.Add(newRW)
                    End If
                End If
            Next i1

            ' Same matching for the second profile, writing Str2 and -1 in Str1 for its vertical
            ' segments.
            For i2 = 0 To lstFnl2.Rows.Count - 1
                If xS = lstFnl2.Rows(i2).Item("sX") And xS = lstFnl2.Rows(i2).Item("eX") Then
                    ' Both slots must be empty, since a lstFnl1 match may already have filled Str1
                    ' on this row.
                    If IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1).Item("Str1")) And IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1).Item("Str2")) Then
                        lstStr.Rows(lstStr.Rows.Count - 1).Item("Str1") = -1
                        lstStr.Rows(lstStr.Rows.Count - 1).Item("Str2") = i2
                    Else
                        newRW = lstStr.NewRow
                        newRW.Item("X") = xS
                        newRW.Item("Str1") = -1
                        newRW.Item("Str2") = i2
                        lstStr.Rows.InsertAt(newRW, lstStr.Rows.Count - 1)
                    End If
                End If

                If xS >= lstFnl2.Rows(i2).Item("sX") And xS < lstFnl2.Rows(i2).Item("eX") Then
                    ' Str2 is filled on the same row that already holds the lstFnl1 match, pairing
                    ' the two profiles over the same X interval.
                    If IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1).Item("Str2")) Then
                        lstStr.Rows(lstStr.Rows.Count - 1).Item("Str2") = i2
                    Else
                        newRW = lstStr.NewRow
                        newRW.Item("X") = xS
                        newRW.Item("Str2") = i2
                        lstStr.Rows.Add(newRW)
                    End If
                End If
            Next i2

        Next i

        ' The largest X has no segment starting at it, so its row keeps DBNull in both slots;
        ' BuildFinishGkod stops there.
        BuildFinishGkod()
    End Sub

    ''' <summary>
    ''' Walks lstStr in X order and, for each interval between consecutive X values, writes points
    ''' (X, Y, Z) carrying both profiles' heights; lines get two points, arcs are sampled at
    ''' ArcStep, and vertical segments add two points at a fixed X.
    ''' </summary>
    Public Sub BuildFinishGkod()

        Dim Str, Str1, Str2 As Long
        Dim newRw As DataRow
        Dim Pnt1X, Pnt1Y2 As Double
        Dim Pnt2X, Pnt2Y1, Pnt2Y2, Pnt2Xe, Pnt2Ye As Double
        Dim X1Ln, Y1Ln, X2Ln, Y2Ln As Double

        Dim C1x, C1y, R1 As Double, V1 As Boolean
        Dim C2x, C2y, R2 As Double, V2 As Boolean
        ' Spacing of arc samples along X; it must be positive, since a zero step never advances
        ' the For loops below and a negative one skips them.
        Dim ArcStep As Double = Val(FormSet.tbPrecision.Text)

        lstPntFn.Reset()
        lstPntFn.Columns.Add("X", Type.GetType("System.Double"))
        lstPntFn.Columns.Add("Y", Type.GetType("System.Double"))
        lstPntFn.Columns.Add("Z", Type.GetType("System.Double"))
        For Str = 0 To lstStr.Rows.Count - 1
            ' The first row with an empty slot ends the walk, which normally is the last X row
            ' that no segment starts at.
            If IsDBNull(lstStr.Rows(Str).Item("Str1")) Then
                Exit For
            End If
            If IsDBNull(lstStr.Rows(Str).Item("Str2")) Then
                Exit For
            End If
            ' Also the X used by the vertical cases further down, unless an arc loop or line
            ' branch has reassigned it.
            Pnt1X = lstStr.Rows(Str).Item("X")
            Str1 = lstStr.Rows(Str).Item("Str1")
            Str2 = lstStr.Rows(Str).Item("Str2")

            ' Both profiles have a segment over this interval; the four branches cover each
            ' line/arc combination.
            If Not Str1 = -1 And Not Str2 = -1 Then
                If lstFnl1.Rows(Str1).Item("Tip") = "AcDbLine" And lstFnl2.Rows(Str2).Item("Tip") = "AcDbLine" Then
                    X1Ln = lstFnl1.Rows(Str1).Item("sX")
                    Y1Ln = lstFnl1.Rows(Str1).Item("sY")
                    X2Ln = lstFnl1.Rows(Str1).Item("eX")
                    Y2Ln = lstFnl1.Rows(Str1).Item("eY")
                    Pnt2X = lstFnl2.Rows(Str2).Item("sX")
                    Pnt2Y1 = lstFnl2.Rows(Str2).Item("sY")
                    Pnt2Xe = lstFnl2.Rows(Str2).Item("eX")
                    Pnt2Ye = lstFnl2.Rows(Str2).Item("eY")
                    ' Height of the line through (X1Ln, Y1Ln) and (X2Ln, Y2Ln) at Pnt1X; e.g.
                    ' (0,0)-(10,5) at X 4 gives (5*4 + 0) / 10 = 2.
                    Pnt1Y2 = ((Y2Ln - Y1Ln) * Pnt1X + (X2Ln * Y1Ln - X1Ln * Y2Ln)) / (X2Ln - X1Ln)
                    Pnt2Y2 = ((Pnt2Ye - Pnt2Y1) * Pnt1X + (Pnt2Xe * Pnt2Y1 - Pnt2X * Pnt2Ye)) / (Pnt2Xe - Pnt2X)
                    newRw = lstPntFn.NewRow
                    newRw.Item("X") = Pnt1X
                    ' With an even layer count lstFnl2's height goes to Y and lstFnl1's to Z; odd
                    ' swaps them.
                    If Even(Val(FormSet.tbQntLayer.Text)) Then
                        newRw.Item("Y") = Pnt2Y2
                        newRw.Item("Z") = Pnt1Y2
                    Else
                        newRw.Item("Y") = Pnt1Y2
                        newRw.Item("Z") = Pnt2Y2
                    End If
                    lstPntFn.Rows.Add(newRw)
                    ' Second point at the next X row, closing the interval; Str + 1 exists because
                    ' a later row carries the end X.
                    Pnt1X = lstStr.Rows(Str + 1).Item("X")
                    Pnt1Y2 = ((Y2Ln - Y1Ln) * Pnt1X + (X2Ln * Y1Ln - X1Ln * Y2Ln)) / (X2Ln - X1Ln)
                    Pnt2Y2 = ((Pnt2Ye - Pnt2Y1) * Pnt1X + (Pnt2Xe * Pnt2Y1 - Pnt2X * Pnt2Ye)) / (Pnt2Xe - Pnt2X)
                    newRw = lstPntFn.NewRow
                    newRw.Item("X") = Pnt1X
                    If Even(Val(FormSet.tbQntLayer.Text)) Then
                        newRw.Item("Y") = Pnt2Y2
                        newRw.Item("Z") = Pnt1Y2
                    Else
                        newRw.Item("Y") = Pnt1Y2
                        newRw.Item("Z") = Pnt2Y2
                    End If
                    lstPntFn.Rows.Add(newRw)
                ElseIf lstFnl1.Rows(Str1).Item("Tip") = "AcDbArc" And lstFnl2.Rows(Str2).Item("Tip") = "AcDbArc" Then
                    X1Ln = lstFnl1.Rows(Str1).Item("sX")
                    Y1Ln = lstFnl1.Rows(Str1).Item("sY")
                    X2Ln = lstFnl1.Rows(Str1).Item("eX")
                    Y2Ln = lstFnl1.Rows(Str1).Item("eY")
                    C1x = lstFnl1.Rows(Str1).Item("cX")
                    C1y = lstFnl1.Rows(Str1).Item("cY")
                    R1 = lstFnl1.Rows(Str1).Item("Rad")
                    V1 = lstFnl1.Rows(Str1).Item("V")
                    Pnt2X = lstFnl2.Rows(Str2).Item("sX")
                    Pnt2Y1 = lstFnl2.Rows(Str2).Item("sY")
                    Pnt2Xe = lstFnl2.Rows(Str2).Item("eX")
                    Pnt2Ye = lstFnl2.Rows(Str2).Item("eY")
                    C2x = lstFnl2.Rows(Str2).Item("cX")
                    C2y = lstFnl2.Rows(Str2).Item("cY")
                    R2 = lstFnl2.Rows(Str2).Item("Rad")
                    V2 = lstFnl2.Rows(Str2).Item("V")
                    Dim LsX1 As Double = lstStr.Rows(Str).Item("X")
                    Dim LsX2 As Double = lstStr.Rows(Str + 1).Item("X")
                    ' Arc height uses the circle equation y = cY ± sqrt(R^2 - (x - cX)^2); V picks
                    ' the lower root.
                    For Pnt1X = LsX1 To LsX2 Step ArcStep
                        If Not (V1) Then
                            Pnt1Y2 = C1y + Math.Sqrt(R1 ^ 2 - (Pnt1X - C1x) ^ 2)
                        Else
                            Pnt1Y2 = C1y - Math.Sqrt(R1 ^ 2 - (Pnt1X - C1x) ^ 2)
                        End If
                        If Not (V2) Then
                            Pnt2Y2 = C2y + Math.Sqrt(R2 ^ 2 - (Pnt1X - C2x) ^ 2)
                        Else
                            Pnt2Y2 = C2y - Math.Sqrt(R2 ^ 2 - (Pnt1X - C2x) ^ 2)
                        End If
                        newRw = lstPntFn.NewRow
                        newRw.Item("X") = Pnt1X
                        If Even(Val(FormSet.tbQntLayer.Text)) Then
                            newRw.Item("Y") = Pnt2Y2
                            newRw.Item("Z") = Pnt1Y2
                        Else
                            newRw.Item("Y") = Pnt1Y2
                            newRw.Item("Z") = Pnt2Y2
                        End If
                        lstPntFn.Rows.Add(newRw)
                    Next Pnt1X
                    ' The For loop stops at the last step not exceeding LsX2, so the exact end X
                    ' is added separately.
                    Pnt1X = lstStr.Rows(Str + 1).Item("X")
                    If Not (V1) Then
                        Pnt1Y2 = C1y + Math.Sqrt(R1 ^ 2 - (Pnt1X - C1x) ^ 2)
                    Else
                        Pnt1Y2 = C1y - Math.Sqrt(R1 ^ 2 - (Pnt1X - C1x) ^ 2)
                    End If
                    If Not (V2) Then
                        Pnt2Y2 = C2y + Math.Sqrt(R2 ^ 2 - (Pnt1X - C2x) ^ 2)
                    Else
                        Pnt2Y2 = C2y - Math.Sqrt(R2 ^ 2 - (Pnt1X - C2x) ^ 2)
                    End If
                    newRw = lstPntFn.NewRow
                    newRw.Item("X") = Pnt1X
                    If Even(Val(FormSet.tbQntLayer.Text)) Then
                        newRw.Item("Y") = Pnt2Y2
                        newRw.Item("Z") = Pnt1Y2
                    Else
                        newRw.Item("Y") = Pnt1Y2
                        newRw.Item("Z") = Pnt2Y2
                    End If
                    lstPntFn.Rows.Add(newRw)
                ElseIf lstFnl1.Rows(Str1).Item("Tip") = "AcDbArc" And lstFnl2.Rows(Str2).Item("Tip") = "AcDbLine" Then
                    X1Ln = lstFnl1.Rows(Str1).Item("sX")
                    Y1Ln = lstFnl1.Rows(Str1).Item("sY")
                    X2Ln = lstFnl1.Rows(Str1).Item("eX")
                    Y2Ln = lstFnl1.Rows(Str1).Item("eY")
                    C1x = lstFnl1.Rows(Str1).Item("cX")
                    C1y = lstFnl1.Rows(Str1).Item("cY")
                    R1 = lstFnl1.Rows(Str1).Item("Rad")
                    V1 = lstFnl1.Rows(Str1).Item("V")
                    Pnt2X = lstFnl2.Rows(Str2).Item("sX")
                    Pnt2Y1 = lstFnl2.Rows(Str2).Item("sY")
                    Pnt2Xe = lstFnl2.Rows(Str2).Item("eX")
                    Pnt2Ye = lstFnl2.Rows(Str2).Item("eY")
                    Dim LsX1 As Double = lstStr.Rows(Str).Item("X")
                    Dim LsX2 As Double = lstStr.Rows(Str + 1).Item("X")
                    For Pnt1X = LsX1 To LsX2 Step ArcStep
                        If Not (V1) Then
                            Pnt1Y2 = C1y + Math.Sqrt(R1 ^ 2 - (Pnt1X - C1x) ^ 2)
                        Else
                            Pnt1Y2 = C1y - Math.Sqrt(R1 ^ 2 - (Pnt1X - C1x) ^ 2)
                        End If
                        Pnt2Y2 = ((Pnt2Ye - Pnt2Y1) * Pnt1X + (Pnt2Xe * Pnt2Y1 - Pnt2X * Pnt2Ye)) / (Pnt2Xe - Pnt2X)
                        newRw = lstPntFn.NewRow
                        newRw.Item("X") = Pnt1X
                        If Even(Val(FormSet.tbQntLayer.Text)) Then
                            newRw.Item("Y") = Pnt2Y2
                            newRw.Item("Z") = Pnt1Y2
                        Else
                            newRw.Item("Y") = Pnt1Y2
                            newRw.Item("Z") = Pnt2Y2
                        End If
                        lstPntFn.Rows.Add(newRw)
                    Next Pnt1X
                    Pnt1X = lstStr.Rows(Str + 1).Item("X")
                    If Not (V1) Then
                        Pnt1Y2 = C1y + Math.Sqrt(R1 ^ 2 - (Pnt1X - C1x) ^ 2)
                    Else
                        Pnt1Y2 = C1y - Math.Sqrt(R1 ^ 2 - (Pnt1X - C1x) ^ 2)
                    End If
                    Pnt2Y2 = ((Pnt2Ye - Pnt2Y1) * Pnt1X + (Pnt2Xe * Pnt2Y1 - Pnt2X * Pnt2Ye)) / (Pnt2Xe - Pnt2X)
                    newRw = lstPntFn.NewRow
                    newRw.Item("X") = Pnt1X
                    If Even(Val(FormSet.tbQntLayer.Text)) Then
                        newRw.Item("Y") = Pnt2Y2
                        newRw.Item("Z") = Pnt1Y2
                    Else
                        newRw.Item("Y") = Pnt1Y2
                        newRw.Item("Z") = Pnt2Y2
                    End If
                    lstPntFn.Rows.Add(newRw)
                ElseIf lstFnl1.Rows(Str1).Item("Tip") = "AcDbLine" And lstFnl2.Rows(Str2).Item("Tip") = "AcDbArc" Then
                    X1Ln = lstFnl1.Rows(Str1).Item("sX")
                    Y1Ln = lstFnl1.Rows(Str1).Item("sY")
                    X2Ln = lstFnl1.Rows(Str1).Item("eX")
                    Y2Ln = lstFnl1.Rows(Str1).Item("eY")
                    Pnt2X = lstFnl2.Rows(Str2).Item("sX")
                    Pnt2Y1 = lstFnl2.Rows(Str2).Item("sY")
                    Pnt2Xe = lstFnl2.Rows(Str2).Item("eX")
                    Pnt2Ye = lstFnl2.Rows(Str2).Item("eY")
                    C2x = lstFnl2.Rows(Str2).Item("cX")
                    C2y = lstFnl2.Rows(Str2).Item("cY")
                    R2 = lstFnl2.Rows(Str2).Item("Rad")
                    V2 = lstFnl2.Rows(Str2).Item("V")
                    Dim LsX1 As Double = lstStr.Rows(Str).Item("X")
                    Dim LsX2 As Double = lstStr.Rows(Str + 1).Item("X")
                    For Pnt1X = LsX1 To LsX2 Step ArcStep
                        Pnt1Y2 = ((Y2Ln - Y1Ln) * Pnt1X + (X2Ln * Y1Ln - X1Ln * Y2Ln)) / (X2Ln - X1Ln)
                        If Not (V2) Then
                            Pnt2Y2 = C2y + Math.Sqrt(R2 ^ 2 - (Pnt1X - C2x) ^ 2)
                        Else
                            Pnt2Y2 = C2y - Math.Sqrt(R2 ^ 2 - (Pnt1X - C2x) ^ 2)
                        End If
                        newRw = lstPntFn.NewRow
                        newRw.Item("X") = Pnt1X
                        If Even(Val(FormSet.tbQntLayer.Text)) Then
                            newRw.Item("Y") = Pnt2Y2
                            newRw.Item("Z") = Pnt1Y2
                        Else
                            newRw.Item("Y") = Pnt1Y2
                            newRw.Item("Z") = Pnt2Y2
                        End If
                        lstPntFn.Rows.Add(newRw)
                    Next Pnt1X
                    Pnt1X = lstStr.Rows(Str + 1).Item("X")
                    Pnt1Y2 = ((Y2Ln - Y1Ln) * Pnt1X + (X2Ln * Y1Ln - X1Ln * Y2Ln)) / (X2Ln - X1Ln)
                    If Not (V2) Then
                        Pnt2Y2 = C2y + Math.Sqrt(R2 ^ 2 - (Pnt1X - C2x) ^ 2)
                    Else
                        Pnt2Y2 = C2y - Math.Sqrt(R2 ^ 2 - (Pnt1X - C2x) ^ 2)
                    End If
                    newRw = lstPntFn.NewRow
                    newRw.Item("X") = Pnt1X
                    If Even(Val(FormSet.tbQntLayer.Text)) Then
                        newRw.Item("Y") = Pnt2Y2
                        newRw.Item("Z") = Pnt1Y2
                    Else
                        newRw.Item("Y") = Pnt1Y2
                        newRw.Item("Z") = Pnt2Y2
                    End If
                    lstPntFn.Rows.Add(newRw)
                End If
            End If

            ' Vertical segment in lstFnl1 at X Pnt1X: two points at the same X, climbing from its
            ' sY to its eY.
            If lstStr.Rows(Str).Item("Str1") <> -1 And lstStr.Rows(Str).Item("Str2") = -1 Then
                X1Ln = lstFnl1.Rows(Str1).Item("sX")
                Y1Ln = lstFnl1.Rows(Str1).Item("sY")
                X2Ln = lstFnl1.Rows(Str1).Item("eX")
                Y2Ln = lstFnl1.Rows(Str1).Item("eY")

                newRw = lstPntFn.NewRow
                newRw.Item("X") = Pnt1X
                If Even(Val(FormSet.tbQntLayer.Text)) Then
                    ' The other profile's coordinate is carried over from the last point written,
                    ' since it does not change along the vertical.
                    newRw.Item("Y") = lstPntFn.Rows(lstPntFn.Rows.Count - 1).Item("Y")
                    newRw.Item("Z") = Y1Ln
                Else
                    newRw.Item("Y") = Y1Ln
                    newRw.Item("Z") = lstPntFn.Rows(lstPntFn.Rows.Count - 1).Item("Z")
                End If
                lstPntFn.Rows.Add(newRw)
                newRw = lstPntFn.NewRow
                newRw.Item("X") = Pnt1X
                If Even(Val(FormSet.tbQntLayer.Text)) Then
                    newRw.Item("Y") = lstPntFn.Rows(lstPntFn.Rows.Count - 1).Item("Y")
                    newRw.Item("Z") = Y2Ln
                Else
                    newRw.Item("Y") = Y2Ln
                    newRw.Item("Z") = lstPntFn.Rows(lstPntFn.Rows.Count - 1).Item("Z")
                End If
                lstPntFn.Rows.Add(newRw)
            End If

            ' Vertical segment in lstFnl2, handled the same way with its start and end Y values.
            If lstStr.Rows(Str).Item("Str1") = -1 And lstStr.Rows(Str).Item("Str2") <> -1 Then
                Pnt2X = lstFnl2.Rows(Str2).Item("sX")
                Pnt2Y1 = lstFnl2.Rows(Str2).Item("sY")
                Pnt2Xe = lstFnl2.Rows(Str2).Item("eX")
                Pnt2Ye = lstFnl2.Rows(Str2).Item("eY")
                newRw = lstPntFn.NewRow
                newRw.Item("X") = Pnt1X
                If Even(Val(FormSet.tbQntLayer.Text)) Then
                    newRw.Item("Y") = Pnt2Y1
                    newRw.Item("Z") = lstPntFn.Rows(lstPntFn.Rows.Count - 1).Item("Z")
                Else
                    newRw.Item("Y") = lstPntFn.Rows(lstPntFn.Rows.Count - 1).Item("Y")
                    newRw.Item("Z") = Pnt2Y1
                End If
                lstPntFn.Rows.Add(newRw)
                newRw = lstPntFn.NewRow
                newRw.Item("X") = Pnt1X
                If Even(Val(FormSet.tbQntLayer.Text)) Then
                    newRw.Item("Y") = Pnt2Ye
                    newRw.Item("Z") = lstPntFn.Rows(lstPntFn.Rows.Count - 1).Item("Z")
                Else
                    newRw.Item("Y") = lstPntFn.Rows(lstPntFn.Rows.Count - 1).Item("Y")
                    newRw.Item("Z") = Pnt2Ye
                End If
                lstPntFn.Rows.Add(newRw)
            End If

        Next Str

        ' Hands over once lstPntFn holds the points for every interval up to the last X.
        BldOffsetBase()
    End Sub

    ''' <summary>
    ''' Sorts _table in place by X ascending and returns the same instance, so the caller's
    ''' reassignment keeps the same object.
    ''' </summary>
    Private Function SortTableX(ByRef _table As DataTable) As DataTable
        'тут таблица сортируется
        ' The copy is made first because Clear empties the rows that Select reads.
        Dim vToSort As DataTable = _table.Copy()
        ' From here _table is empty and is refilled from the sorted rows of the copy.
        _table.Clear()

        'array of data rows to iterate over sorted datatable
        Dim sortedRows As DataRow() = vToSort.Select("", "X ASC")

        'iterate over sorted data rows and add them to your original/target datatable
        For Each row As DataRow In sortedRows
            ' ImportRow copies the row with its values and row state into _table.
            _table.ImportRow(row)
        Next

        vToSort.Clear()
        ' Returns the argument itself, now ordered by X.
        Return _table
    End Function

End Module
