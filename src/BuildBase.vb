' Builds two shifted profiles and turns them into a list of paired heights. BldOffsetBase copies
' the profile in lstB1 into lstB2, shifted right by a user distance, and closes both profiles with
' lines at the negative safety distance. BldPointXBase then collects every distinct breakpoint X
' into lstX and records in lstStr which lstB1 and lstB2 elements are active from each X.
' BldPointBase samples those pairs into lstPnt as X, Y from lstB1 and Z from lstB2, then calls
' BldReg1Rez2. Each step resets and refills the shared table that the next step reads, and all
' settings come from FormSet text boxes. Option Compare Text makes the "Tip" string tests
' case-insensitive.
Option Compare Text

Imports System.Math

Module BuildBase

    ''' <summary>
    ''' Starts the chain. lstB1 must already hold at least one row, because the closing lines are
    ''' built from its last row's end point.
    ''' </summary>
    Public Sub BldOffsetBase()
        ' Reset drops both rows and columns, so the schema has to be added again on every call.
        lstB2.Reset()

        lstB2.Columns.Add("Tip", Type.GetType("System.String"))
        lstB2.Columns.Add("sX", Type.GetType("System.Double"))
        lstB2.Columns.Add("sY", Type.GetType("System.Double"))
        lstB2.Columns.Add("eX", Type.GetType("System.Double"))
        lstB2.Columns.Add("eY", Type.GetType("System.Double"))
        lstB2.Columns.Add("cX", Type.GetType("System.Double"))
        lstB2.Columns.Add("cY", Type.GetType("System.Double"))
        lstB2.Columns.Add("Rad", Type.GetType("System.Double"))
        lstB2.Columns.Add("V", Type.GetType("System.Boolean"))

        Dim i As Integer
        Dim dRow As DataRow
        Dim dtmp As Double
        Dim dSft As Double

        ' Val returns 0 for empty or non-numeric text, which means no shift.
        dSft = Val(FormSet.tbRezBetween.Text)
        For i = 0 To lstB1.Rows.Count - 1
            dRow = lstB2.NewRow
            dRow("Tip") = lstB1.Rows(i)("Tip")
            ' Only X is shifted, and it is rounded to 3 decimals so that later exact equality
            ' tests on X can match. For example, sX 12.34567 with a shift of 5 gives 17.346, and Y
            ' is copied unchanged.
            dRow("sX") = Round(lstB1.Rows(i)("sX") + dSft, 3)
            dRow("sY") = lstB1.Rows(i)("sY")
            dRow("eX") = Round(lstB1.Rows(i)("eX") + dSft, 3)
            dRow("eY") = lstB1.Rows(i)("eY")
            ' Only arcs carry centre, radius and the V side flag; line rows leave those columns
            ' DBNull. The arc centre X is shifted but not rounded.
            If dRow("Tip") = "AcDbArc" Then
                dRow("cX") = lstB1.Rows(i)("cX") + dSft
                dRow("cY") = lstB1.Rows(i)("cY")
                dRow("Rad") = lstB1.Rows(i)("Rad")
                dRow("V") = lstB1.Rows(i)("V")
            End If
            lstB2.Rows.Add(dRow)
        Next

        ' The Y level of all closing lines is the safety distance taken as negative.
        dtmp = -Val(FormSet.tbSafetyDist.Text)

        ' 1
        dRow = lstB1.NewRow
        dRow("Tip") = "AcDbLine"
        dRow("sX") = lstB1.Rows(lstB1.Rows.Count - 1)("eX")
        dRow("sY") = lstB1.Rows(lstB1.Rows.Count - 1)("eY")
        dRow("eX") = lstB1.Rows(lstB1.Rows.Count - 1)("eX")
        dRow("eY") = dtmp
        lstB1.Rows.Add(dRow)

        ' 2
        dRow = lstB1.NewRow
        dRow("Tip") = "AcDbLine"
        dRow("sX") = lstB1.Rows(lstB1.Rows.Count - 1)("eX")
        dRow("sY") = dtmp
        dRow("eX") = lstB1.Rows(lstB1.Rows.Count - 1)("eX") + dSft
        dRow("eY") = dtmp
        lstB1.Rows.Add(dRow)

        ' 3
        dRow = lstB2.NewRow
        dRow("Tip") = "AcDbLine"
        dRow("sX") = 0
        dRow("sY") = dtmp
        dRow("eX") = dSft
        dRow("eY") = dtmp
        ' Inserted at index 0, so lstB2 begins with a lead-in at dtmp from X=0 to the shift. The
        ' row inserted at index 1 then climbs vertically from dtmp to Y=0.
        lstB2.Rows.InsertAt(dRow, 0)

        ' 4
        dRow = lstB2.NewRow
        dRow("Tip") = "AcDbLine"
        dRow("sX") = dSft
        dRow("sY") = dtmp
        dRow("eX") = dSft
        dRow("eY") = 0
        lstB2.Rows.InsertAt(dRow, 1)

        'breape edge1
        DelCollinear(lstB1)

        'breape edge2
        DelCollinear(lstB2)

        ' Both tables must be complete before the breakpoint stage reads them.
        BldPointXBase()
    End Sub

    Public Sub BldPointXBase()
        'lstX
        lstX.Reset()
        ' lstX gets one column, the X of every segment start and end from both profiles.
        lstX.Columns.Add("X", Type.GetType("System.Double"))

        Dim i, j As Integer
        Dim dRow As DataRow
        Dim iMax As Integer
        Dim dX As Double

        For i = 0 To lstB1.Rows.Count - 1
            ' Rounded X values are written back into lstB1 because the closing rows were added
            ' unrounded. The lstStr tests below compare against these stored values.
            lstB1.Rows(i)("sX") = Round(lstB1.Rows(i)("sX"), 3)
            lstB1.Rows(i)("eX") = Round(lstB1.Rows(i)("eX"), 3)

            dRow = lstX.NewRow
            dRow("X") = lstB1.Rows(i)("sX")
            lstX.Rows.Add(dRow)

            dRow = lstX.NewRow
            dRow("X") = lstB1.Rows(i)("eX")
            lstX.Rows.Add(dRow)
        Next

        For i = 0 To lstB2.Rows.Count - 1
            lstB2.Rows(i)("sX") = Round(lstB2.Rows(i)("sX"), 3)
            lstB2.Rows(i)("eX") = Round(lstB2.Rows(i)("eX"), 3)

            dRow = lstX.NewRow
            dRow("X") = lstB2.Rows(i)("sX")
            lstX.Rows.Add(dRow)

            dRow = lstX.NewRow
            dRow("X") = lstB2.Rows(i)("eX")
            lstX.Rows.Add(dRow)
        Next

        'accend sort lstX
        lstX = SortTable(lstX)

        ' delete same values
        iMax = lstX.Rows.Count - 1
        ' Removes adjacent duplicates after the sort. For example, 0,0,5,5,5,10 becomes 0,5,10.
        i = 0
        Do
            While lstX.Rows(i)("X") = lstX.Rows(i + 1)("X")
                ' Delete on a row still in the Added state removes it from the collection at once,
                ' so Rows(i+1) then refers to the next value. iMax tracks the last remaining
                ' index.
                lstX.Rows(i + 1).Delete()
                iMax -= 1
                ' Stops when i reaches the last remaining row, so Rows(i+1) is not read past the
                ' end.
                If i = iMax Then Exit While
            End While
            i += 1
        Loop While i < iMax

        'lstStr
        lstStr.Reset()
        ' For each breakpoint X, Str1 and Str2 hold the index of the lstB1 and lstB2 element in
        ' effect there. A value of -1 marks a vertical element of the other profile at that X.
        lstStr.Columns.Add("X", Type.GetType("System.Double"))
        lstStr.Columns.Add("Str1", Type.GetType("System.Int32"))
        lstStr.Columns.Add("Str2", Type.GetType("System.Int32"))

        For i = 0 To lstX.Rows.Count - 1
            dX = lstX.Rows(i)("X")

            dRow = lstStr.NewRow
            dRow("X") = dX
            lstStr.Rows.Add(dRow)

            For j = 0 To lstB1.Rows.Count - 1
                ' This is a vertical lstB1 element at dX. If the current row is already used, a
                ' new row is inserted before the last one, so the interval row for dX stays last.
                If dX = lstB1.Rows(j)("sX") And dX = lstB1.Rows(j)("eX") Then
                    If IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1)("Str1")) And IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1)("Str2")) Then
                        lstStr.Rows(lstStr.Rows.Count - 1)("Str1") = j
                        lstStr.Rows(lstStr.Rows.Count - 1)("Str2") = -1
                    Else
                        dRow = lstStr.NewRow
                        dRow("X") = dX
                        dRow("Str1") = j
                        dRow("Str2") = -1
                        lstStr.Rows.InsertAt(dRow, lstStr.Rows.Count - 1)
                    End If
                End If
                ' The test is half-open, [sX, eX). A segment belongs to the interval that starts
                ' at dX, not to the one that ends there, and a segment whose eX is less than its
                ' sX never matches.
                If dX >= lstB1.Rows(j)("sX") And dX < lstB1.Rows(j)("eX") Then
                    If IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1)("Str1")) Then                       ' если нет
                        lstStr.Rows(lstStr.Rows.Count - 1)("Str1") = j
                    Else
                        dRow = lstStr.NewRow
                        dRow("X") = dX
                        dRow("Str1") = j
                        lstStr.Rows.Add(dRow)
                    End If
                End If
            Next

            For j = 0 To lstB2.Rows.Count - 1
                ' Same handling for lstB2, with the roles of Str1 and Str2 swapped.
                If dX = lstB2.Rows(j)("sX") And dX = lstB2.Rows(j)("eX") Then
                    If IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1)("Str1")) And IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1)("Str2")) Then
                        lstStr.Rows(lstStr.Rows.Count - 1)("Str1") = -1
                        lstStr.Rows(lstStr.Rows.Count - 1)("Str2") = j
                    Else
                        dRow = lstStr.NewRow
                        dRow("X") = dX
                        dRow("Str1") = -1
                        dRow("Str2") = j
                        lstStr.Rows.InsertAt(dRow, lstStr.Rows.Count - 1)
                    End If
                End If

                If dX >= lstB2.Rows(j)("sX") And dX < lstB2.Rows(j)("eX") Then
                    If IsDBNull(lstStr.Rows(lstStr.Rows.Count - 1)("Str2")) Then                       ' если нет
                        lstStr.Rows(lstStr.Rows.Count - 1)("Str2") = j
                    Else
                        dRow = lstStr.NewRow
                        dRow("X") = dX
                        dRow("Str2") = j
                        lstStr.Rows.Add(dRow)
                    End If
                End If
            Next
        Next

        BldPointBase()
    End Sub

    ''' <summary>
    ''' Converts each lstStr row into points: X, Y on the lstB1 element and Z on the lstB2 element.
    ''' </summary>
    Public Sub BldPointBase()
        Dim dX, dY, dZ As Double
        Dim iStr1, iStr2, i As Long
        Dim dRow As DataRow
        Dim X1, Y1, X2, Y2, X3, Y3, X4, Y4, RSX, RSY, RR, CX, CY, CR As Double
        Dim lV1, lV2 As Boolean
        Dim dPrc As Double

        ' dPrc is the X step for sampling arcs. It must be positive for those loops to advance,
        ' and Val gives 0 for an empty box.
        dPrc = Val(FormSet.tbPrecision.Text)

        lstPnt.Reset()
        lstPnt.Columns.Add("X", Type.GetType("System.Double"))
        lstPnt.Columns.Add("Y", Type.GetType("System.Double"))
        lstPnt.Columns.Add("Z", Type.GetType("System.Double"))

        ' 0
        dRow = lstPnt.NewRow
        ' The first point is at base X, with both Y and Z at the negative safety distance.
        dRow("X") = Val(FormSet.tbBaseX.Text)
        dRow("Y") = -Val(FormSet.tbSafetyDist.Text)
        dRow("Z") = -Val(FormSet.tbSafetyDist.Text)
        lstPnt.Rows.Add(dRow)

        For i = 0 To lstStr.Rows.Count - 1
            ' Processing stops at the first row without a partner, such as an X past the end of
            ' one profile. Later rows are not processed.
            If IsDBNull(lstStr.Rows(i)("Str1")) Then Exit For
            If IsDBNull(lstStr.Rows(i)("Str2")) Then Exit For

            dX = lstStr.Rows(i)("X")
            iStr1 = lstStr.Rows(i)("Str1")
            iStr2 = lstStr.Rows(i)("Str2")

            ' Both profiles have a non-vertical element over the interval from dX to the next
            ' breakpoint.
            If iStr1 <> -1 And iStr2 <> -1 Then
                ' LINE
                If lstB1.Rows(iStr1)("Tip") = "AcDbLine" And lstB2.Rows(iStr2)("Tip") = "AcDbLine" Then
                    X1 = lstB1.Rows(iStr1)("sX")
                    Y1 = lstB1.Rows(iStr1)("sY")
                    X2 = lstB1.Rows(iStr1)("eX")
                    Y2 = lstB1.Rows(iStr1)("eY")
                    X3 = lstB2.Rows(iStr2)("sX")
                    Y3 = lstB2.Rows(iStr2)("sY")
                    X4 = lstB2.Rows(iStr2)("eX")
                    Y4 = lstB2.Rows(iStr2)("eY")
                    ' This is the line through two points evaluated at dX. For (0,0)-(10,5) at
                    ' x=4, it gives (5*4+0)/10 = 2.
                    dY = ((Y2 - Y1) * dX + (X2 * Y1 - X1 * Y2)) / (X2 - X1)
                    dZ = ((Y4 - Y3) * dX + (X4 * Y3 - X3 * Y4)) / (X4 - X3)
                    dRow = lstPnt.NewRow
                    dRow("X") = dX
                    dRow("Y") = dY
                    dRow("Z") = dZ
                    lstPnt.Rows.Add(dRow)

                    ' The second point is at the next breakpoint's X, so row i+1 must exist.
                    dX = lstStr.Rows(i + 1)("X")
                    dY = ((Y2 - Y1) * dX + (X2 * Y1 - X1 * Y2)) / (X2 - X1)
                    dZ = ((Y4 - Y3) * dX + (X4 * Y3 - X3 * Y4)) / (X4 - X3)
                    dRow = lstPnt.NewRow
                    dRow("X") = dX
                    dRow("Y") = dY
                    dRow("Z") = dZ
                    lstPnt.Rows.Add(dRow)
                    ' ARC
                ElseIf lstB1.Rows(iStr1)("Tip") = "AcDbArc" And lstB2.Rows(iStr2)("Tip") = "AcDbArc" Then
                    X1 = lstB1.Rows(iStr1)("sX")
                    Y1 = lstB1.Rows(iStr1)("sY")
                    X2 = lstB1.Rows(iStr1)("eX")
                    Y2 = lstB1.Rows(iStr1)("eY")
                    CX = lstB1.Rows(iStr1)("cX")
                    CY = lstB1.Rows(iStr1)("cY")
                    CR = lstB1.Rows(iStr1)("Rad")
                    lV1 = lstB1.Rows(iStr1)("V")
                    X3 = lstB2.Rows(iStr2)("sX")
                    Y3 = lstB2.Rows(iStr2)("sY")
                    X4 = lstB2.Rows(iStr2)("eX")
                    Y4 = lstB2.Rows(iStr2)("eY")
                    RSX = lstB2.Rows(iStr2)("cX")
                    RSY = lstB2.Rows(iStr2)("cY")
                    RR = lstB2.Rows(iStr2)("Rad")
                    lV2 = lstB2.Rows(iStr2)("V")
                    ' The loop uses a Double step, so the last sample can stop short of the
                    ' interval end. The end point is therefore added after the loop. For example,
                    ' 10 to 11 with step 0.3 samples 10, 10.3, 10.6 and 10.9, and then 11.
                    For dX = lstStr.Rows(i)("X") To lstStr.Rows(i + 1)("X") Step dPrc
                        ' V True takes the lower half of the circle (centre minus the root) and
                        ' False the upper half. With centre (0,0), r=5 and x=3, that gives -4 or
                        ' 4.
                        If Not lV1 Then dY = CY + Sqrt(CR ^ 2 - (dX - CX) ^ 2) Else dY = CY - Sqrt(CR ^ 2 - (dX - CX) ^ 2)
                        If Not lV2 Then dZ = RSY + Sqrt(RR ^ 2 - (dX - RSX) ^ 2) Else dZ = RSY - Sqrt(RR ^ 2 - (dX - RSX) ^ 2)
                        dRow = lstPnt.NewRow
                        dRow("X") = dX
                        dRow("Y") = dY
                        dRow("Z") = dZ
                        lstPnt.Rows.Add(dRow)
                    Next
                    dX = lstStr.Rows(i + 1)("X")
                    If Not lV1 Then dY = CY + Sqrt(CR ^ 2 - (dX - CX) ^ 2) Else dY = CY - Sqrt(CR ^ 2 - (dX - CX) ^ 2)
                    If Not lV2 Then dZ = RSY + Sqrt(RR ^ 2 - (dX - RSX) ^ 2) Else dZ = RSY - Sqrt(RR ^ 2 - (dX - RSX) ^ 2)
                    dRow = lstPnt.NewRow
                    dRow("X") = dX
                    dRow("Y") = dY
                    dRow("Z") = dZ
                    lstPnt.Rows.Add(dRow)

                    ' ARC-LINE
                ElseIf lstB1.Rows(iStr1)("Tip") = "AcDbArc" And lstB2.Rows(iStr2)("Tip") = "AcDbLine" Then
                    ' Arc against line: Y is sampled on the arc and Z on the straight line.
                    X1 = lstB1.Rows(iStr1)("sX")
                    Y1 = lstB1.Rows(iStr1)("sY")
                    X2 = lstB1.Rows(iStr1)("eX")
                    Y2 = lstB1.Rows(iStr1)("eY")
                    CX = lstB1.Rows(iStr1)("cX")
                    CY = lstB1.Rows(iStr1)("cY")
                    CR = lstB1.Rows(iStr1)("Rad")
                    lV1 = lstB1.Rows(iStr1)("V")
                    X3 = lstB2.Rows(iStr2)("sX")
                    Y3 = lstB2.Rows(iStr2)("sY")
                    X4 = lstB2.Rows(iStr2)("eX")
                    Y4 = lstB2.Rows(iStr2)("eY")
                    ' Step through the interval at dPrc; the exact end point is added after the
                    ' loop.
                    For dX = lstStr.Rows(i)("X") To lstStr.Rows(i + 1)("X") Step dPrc
                        If Not lV1 Then dY = CY + Sqrt(CR ^ 2 - (dX - CX) ^ 2) Else dY = CY - Sqrt(CR ^ 2 - (dX - CX) ^ 2)
                        dZ = ((Y4 - Y3) * dX + (X4 * Y3 - X3 * Y4)) / (X4 - X3)
                        dRow = lstPnt.NewRow
                        dRow("X") = dX
                        dRow("Y") = dY
                        dRow("Z") = dZ
                        lstPnt.Rows.Add(dRow)
                    Next

                    dX = lstStr.Rows(i + 1)("X")
                    If Not lV1 Then dY = CY + Sqrt(CR ^ 2 - (dX - CX) ^ 2) Else dY = CY - Sqrt(CR ^ 2 - (dX - CX) ^ 2)
                    dZ = ((Y4 - Y3) * dX + (X4 * Y3 - X3 * Y4)) / (X4 - X3)
                    dRow = lstPnt.NewRow
                    dRow("X") = dX
                    dRow("Y") = dY
                    dRow("Z") = dZ
                    lstPnt.Rows.Add(dRow)

                    ' LINE - ARC
                ElseIf lstB1.Rows(iStr1)("Tip") = "AcDbLine" And lstB2.Rows(iStr2)("Tip") = "AcDbArc" Then
                    ' Line against arc: Y comes from the line formula and Z from the circle.
                    X1 = lstB1.Rows(iStr1)("sX")
                    Y1 = lstB1.Rows(iStr1)("sY")
                    X2 = lstB1.Rows(iStr1)("eX")
                    Y2 = lstB1.Rows(iStr1)("eY")
                    X3 = lstB2.Rows(iStr2)("sX")
                    Y3 = lstB2.Rows(iStr2)("sY")
                    X4 = lstB2.Rows(iStr2)("eX")
                    Y4 = lstB2.Rows(iStr2)("eY")
                    RSX = lstB2.Rows(iStr2)("cX")
                    RSY = lstB2.Rows(iStr2)("cY")
                    RR = lstB2.Rows(iStr2)("Rad")
                    lV2 = lstB2.Rows(iStr2)("V")
                    For dX = lstStr.Rows(i)("X") To lstStr.Rows(i + 1)("X") Step dPrc
                        dY = ((Y2 - Y1) * dX + (X2 * Y1 - X1 * Y2)) / (X2 - X1)
                        If Not lV2 Then dZ = RSY + Sqrt(RR ^ 2 - (dX - RSX) ^ 2) Else dZ = RSY - Sqrt(RR ^ 2 - (dX - RSX) ^ 2)
                        dRow = lstPnt.NewRow
                        dRow("X") = dX
                        dRow("Y") = dY
                        dRow("Z") = dZ
                        lstPnt.Rows.Add(dRow)
                    Next

                    dX = lstStr.Rows(i + 1)("X")
                    dY = ((Y2 - Y1) * dX + (X2 * Y1 - X1 * Y2)) / (X2 - X1)
                    If Not lV2 Then dZ = RSY + Sqrt(RR ^ 2 - (dX - RSX) ^ 2) Else dZ = RSY - Sqrt(RR ^ 2 - (dX - RSX) ^ 2)
                    dRow = lstPnt.NewRow
                    dRow("X") = dX
                    dRow("Y") = dY
                    dRow("Z") = dZ
                    lstPnt.Rows.Add(dRow)
                End If
            End If

            ' LINE
            If lstStr.Rows(i)("Str1") <> -1 And lstStr.Rows(i)("Str2") = -1 Then
                X1 = lstB1.Rows(iStr1)("sX")
                Y1 = lstB1.Rows(iStr1)("sY")
                X2 = lstB1.Rows(iStr1)("eX")
                Y2 = lstB1.Rows(iStr1)("eY")

                dRow = lstPnt.NewRow
                dRow("X") = dX
                dRow("Y") = Y1
                dRow("Z") = lstPnt.Rows(lstPnt.Rows.Count - 1)("Z")
                lstPnt.Rows.Add(dRow)

                dRow = lstPnt.NewRow
                dRow("X") = dX
                dRow("Y") = Y2
                dRow("Z") = lstPnt.Rows(lstPnt.Rows.Count - 1)("Z")
                lstPnt.Rows.Add(dRow)
            End If

            ' A vertical lstB2 element holds Y from the previous point, while Z goes from the
            ' element's start Y to its end Y.
            If lstStr.Rows(i)("Str1") = -1 And lstStr.Rows(i)("Str2") <> -1 Then
                X3 = lstB2.Rows(iStr2)("sX")
                Y3 = lstB2.Rows(iStr2)("sY")
                X4 = lstB2.Rows(iStr2)("eX")
                Y4 = lstB2.Rows(iStr2)("eY")

                dRow = lstPnt.NewRow
                dRow("X") = dX
                dRow("Y") = lstPnt.Rows(lstPnt.Rows.Count - 1)("Y")
                dRow("Z") = Y3
                lstPnt.Rows.Add(dRow)

                dRow = lstPnt.NewRow
                dRow("X") = dX
                dRow("Y") = lstPnt.Rows(lstPnt.Rows.Count - 1)("Y")
                dRow("Z") = Y4
                lstPnt.Rows.Add(dRow)

            End If
        Next

        ' lstPnt is complete here and is handed to the next stage.
        BldReg1Rez2()
    End Sub

    ''' <summary>
    ''' Sorts on column X only, so the table must have that column. The rows are copied, the
    ''' original is cleared and then refilled in order, and the same instance is returned.
    ''' </summary>
    Private Function SortTable(ByRef _table As DataTable) As DataTable
        Dim _tempTable As DataTable = _table.Copy
        _table.Clear()

        ' An empty filter selects every row, and "X ASC" orders them ascending.
        For Each row As DataRow In _tempTable.Select("", "X ASC")
            _table.ImportRow(row)
        Next

        _tempTable.Clear()
        Return _table
    End Function

End Module
