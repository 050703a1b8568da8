' Builds the roughing layers of a toolpath from the point table Main.lstPnt, then writes them with
' the finishing pass from Main.lstPntFn as a G-code file. BldReg1Rez2 reads the layer count and
' two percentages from FormSet, adds one Y/Z column pair per roughing layer, fills each pair from
' the row's own Y and Z, and then calls SaveGkod2r1r. SaveGkod2r1r walks those columns layer by
' layer in alternating direction and adds moves to and from the base point. It then merges
' consecutive rows at the same position and writes G0/G1 lines to a file the user picks. The
' column names built from Str(i) must match between the two methods.
Option Compare Text

Module Regim1Rez2

    Sub BldReg1Rez2()
        Dim i&
        Dim j%
        Dim t1#
        Dim y1#, z1#
        Dim dly1#
        Dim qntL%
        Dim yValue$
        Dim zValue$
        Dim m#

        ' Both percentages become fractions, so 50 in either box gives 0.5.
        t1 = Val(FormSet.tbLayerFirst.Text) / 100 'поправка на первый слой 
        'глубина уменьшения подачи
        m = Val(FormSet.tbRezOne.Text) / 100
        'добавим колонки в таблицу 
        qntL = Val(FormSet.tbQntLayer.Text)

        ' Layers 1 to qntL-1 are roughing layers, and the last layer is the finishing pass read
        ' later from Main.lstPntFn, so a count of 4 adds Y1..Y3 and Z1..Z3.
        For i = 1 To Val(FormSet.tbQntLayer.Text) - 1
            yValue = "Y" + Trim(Str(i))
            zValue = "Z" + Trim(Str(i))
            Main.lstPnt.Columns.Add(yValue, Type.GetType("System.String"))
            Main.lstPnt.Columns.Add(zValue, Type.GetType("System.String"))
        Next


        ' One layer is the finishing pass alone, with no Y1 and Z1 columns to fill.
        If qntL > 1 Then
            ' Layer 1 takes the first-layer fraction of each coordinate, with Y also scaled by m,
            ' and zero or negative values are copied unchanged; with Y = 10, Z = 10, t1 = 0.5 and
            ' m = 0.5 this gives Y1 = 2.5 and Z1 = 5.
            For j = 0 To Main.lstPnt.Rows.Count - 1
                y1 = Main.lstPnt.Rows(j)("Y")
                If y1 > 0 Then
                    y1 = y1 * t1 * m
                End If
                Main.lstPnt.Rows(j)("Y1") = y1

                z1 = Main.lstPnt.Rows(j)("Z")
                If z1 > 0 Then
                    z1 = z1 * t1
                End If
                Main.lstPnt.Rows(j)("Z1") = z1


            Next
        End If

        If qntL > 2 Then

            ' The part of each coordinate beyond the first layer, (1 - t1) times it, is split into
            ' qntL-2 equal steps dly1. On each layer one axis is at step i-1 while the other
            ' trails at step i-2 plus the fraction m of a step, and the axes swap roles every
            ' layer. Continuing with qntL = 4 and dly1 = 2.5, layer 2 gives Y2 = 7.5 and Z2 =
            ' 6.25, and layer 3 gives Y3 = 8.75 and Z3 = 10.
            For i = 2 To qntL - 1
                yValue = "Y" + Trim(Str(i))
                zValue = "Z" + Trim(Str(i))
                If Even(i) Then ' если слой чётный

                    For j = 0 To Main.lstPnt.Rows.Count - 1
                        z1 = Main.lstPnt.Rows(j)("Z")
                        If z1 > 0 Then
                            dly1 = (z1 - z1 * t1) / (qntL - 2)
                            z1 = z1 * t1 + dly1 * (i - 2) + dly1 * m
                        End If
                        Main.lstPnt.Rows(j)(zValue) = z1

                        y1 = Main.lstPnt.Rows(j)("Y")

                        If y1 > 0 Then
                            dly1 = (y1 - y1 * t1) / (qntL - 2)
                            y1 = y1 * t1 + dly1 * (i - 1)
                        End If
                        Main.lstPnt.Rows(j)(yValue) = y1
                    Next
                Else ' нечётные слои

                    For j = 0 To Main.lstPnt.Rows.Count - 1
                        y1 = Main.lstPnt.Rows(j)("Y")
                        If y1 > 0 Then
                            dly1 = (y1 - y1 * t1) / (qntL - 2)
                            y1 = y1 * t1 + dly1 * (i - 2) + dly1 * m
                        End If
                        Main.lstPnt.Rows(j)(yValue) = y1

                        z1 = Main.lstPnt.Rows(j)("Z")

                        If z1 > 0 Then
                            dly1 = (z1 - z1 * t1) / (qntL - 2)
                            z1 = z1 * t1 + dly1 * (i - 1)
                        End If
                        Main.lstPnt.Rows(j)(zValue) = z1
                    Next

                End If
            Next


        End If

        ' The output stage reads the columns filled above, so it must run after them.
        SaveGkod2r1r()


    End Sub


    Sub SaveGkod2r1r()
        Dim dt As New DataTable
        Dim i As Integer
        Dim j As Long
        Dim mystream As System.IO.StreamWriter
        Dim y1, z1, ch As String
        Dim r As DataRow
        Dim sfd As New SaveFileDialog
        Dim new_path As String
        Dim mergedFeed As UShort
        Dim rowIndexLast As Long

        ' F stays DBNull except where a feed is set, and only those rows get an F word in the
        ' file.
        dt.Columns.Add("X", Type.GetType("System.Double"))
        dt.Columns.Add("Y", Type.GetType("System.Double"))
        dt.Columns.Add("Z", Type.GetType("System.Double"))
        dt.Columns.Add("F", Type.GetType("System.Double"))

        ' добавляем начальную строку
        r = dt.NewRow
        r("X") = Val(FormSet.tbBaseX.Text)
        r("Y") = Val(FormSet.tbBaseY.Text)
        r("Z") = Val(FormSet.tbBaseZ.Text)
        r("F") = Val(FormSet.tbSpeedFast.Text)

        dt.Rows.Add(r)
        ' добавляем из основной таблицы

        For i = 1 To Val(FormSet.tbQntLayer.Text) - 1
            y1 = "Y" + Trim(Str(i))
            z1 = "Z" + Trim(Str(i))
            For j = 0 To Main.lstPnt.Rows.Count - 1
                r = dt.NewRow
                r("X") = Math.Round(Main.lstPnt.Rows(j)("X"), 3)
                ' Y and Z are negated when copied in, while the base point and the check row use
                ' the box values unchanged.
                r("Y") = Math.Round(-Main.lstPnt.Rows(j)(y1), 3)
                r("Z") = Math.Round(-Main.lstPnt.Rows(j)(z1), 3)
                ' Only the first point of layer 1 carries a feed, and later G1 lines keep it as
                ' the modal feed.
                If i = 1 And j = 0 Then
                    r("F") = Val(FormSet.tbSpeedFirst.Text)
                End If
                dt.Rows.Add(r)

            Next
            i = i + 1 ' переход на нечётный
            ' This check skips the backward pass when the last roughing layer is odd.
            If i <= Val(FormSet.tbQntLayer.Text) - 1 Then
                y1 = "Y" + Trim(Str(i))
                z1 = "Z" + Trim(Str(i))
                For j = Main.lstPnt.Rows.Count - 1 To 0 Step -1

                    r = dt.NewRow
                    r("X") = Math.Round(Main.lstPnt.Rows(j)("X"), 3)
                    r("Y") = Math.Round(-Main.lstPnt.Rows(j)(y1), 3)
                    r("Z") = Math.Round(-Main.lstPnt.Rows(j)(z1), 3)

                    If i = 2 And j = Main.lstPnt.Rows.Count - 1 Then
                        r("F") = Val(FormSet.tbSpeedBtw.Text)
                    End If

                    dt.Rows.Add(r)

                Next
            End If

        Next

        y1 = "Y"
        z1 = "Z"

        ' The finishing pass continues the zigzag. With an even layer count the last roughing
        ' layer is odd and ran forward, so the finish runs backward, and with an odd count it runs
        ' forward; its first emitted point carries the final feed.
        If Even(Val(FormSet.tbQntLayer.Text)) Then
            For j = Main.lstPntFn.Rows.Count - 1 To 0 Step -1
                r = dt.NewRow
                r("X") = Math.Round(Main.lstPntFn.Rows(j)("X"), 3)
                r("Y") = Math.Round(-Main.lstPntFn.Rows(j)(y1), 3)
                r("Z") = Math.Round(-Main.lstPntFn.Rows(j)(z1), 3)

                If j = Main.lstPntFn.Rows.Count - 1 Then
                    r("F") = Val(FormSet.tbSpeedFinal.Text)
                End If

                dt.Rows.Add(r)

            Next
        Else
            For j = 0 To Main.lstPntFn.Rows.Count - 1
                r = dt.NewRow
                r("X") = Math.Round(Main.lstPntFn.Rows(j)("X"), 3)
                r("Y") = Math.Round(-Main.lstPntFn.Rows(j)(y1), 3)
                r("Z") = Math.Round(-Main.lstPntFn.Rows(j)(z1), 3)
                If j = 0 Then
                    r("F") = Val(FormSet.tbSpeedFinal.Text)
                End If
                dt.Rows.Add(r)

            Next
        End If

        ' строка проверки
        r = dt.NewRow
        ' The check row retracts to the base Y and Z at the X where cutting ended, at the fast
        ' feed, before the last row returns to the full base point.
        r("X") = dt.Rows(dt.Rows.Count - 1)("X")
        r("Y") = Val(FormSet.tbBaseY.Text)
        r("Z") = Val(FormSet.tbBaseZ.Text)
        r("F") = Val(FormSet.tbSpeedFast.Text)
        dt.Rows.Add(r)
        ' последняя строка
        r = dt.NewRow
        r("X") = Val(FormSet.tbBaseX.Text)
        r("Y") = Val(FormSet.tbBaseY.Text)
        r("Z") = Val(FormSet.tbBaseZ.Text)

        dt.Rows.Add(r)
        'проверка
        rowIndexLast = dt.Rows.Count - 1
        ' Adjacent rows with equal X, Y and Z are merged: the next row is deleted, and if both
        ' rows had a feed the later one wins, so F300 followed by F500 at one spot leaves one row
        ' with F500. Deleting a newly added row removes it from the collection, so the following
        ' row shifts to i+1 and is compared again, while rowIndexLast tracks the shrinking last
        ' index.
        i = 0
        Do
            mergedFeed = 0

            While dt.Rows(i)("X") = dt.Rows(i + 1)("X") And dt.Rows(i)("Y") = dt.Rows(i + 1)("Y") _
        And dt.Rows(i)("Z") = dt.Rows(i + 1)("Z")


                If Not IsDBNull(dt.Rows(i)("F")) Then
                    mergedFeed = dt.Rows(i)("F")
                End If

                If Not IsDBNull(dt.Rows(i + 1)("F")) Then
                    mergedFeed = dt.Rows(i + 1)("F")
                End If

                dt.Rows(i + 1).Delete()
                If mergedFeed > 0 Then
                    dt.Rows(i)("F") = mergedFeed
                End If


                rowIndexLast = rowIndexLast - 1
                If i = rowIndexLast Then
                    Exit While
                End If


            End While


            i = i + 1

            If i >= rowIndexLast Then
                Exit Do
            End If
        Loop

        ' The offset is applied after merging, only when positive, to every row including the
        ' start and end points.
        If Val(FormSet.tbOffsetX.Text) > 0 Then
            For i = 0 To dt.Rows.Count - 1
                dt.Rows(i)("X") = dt.Rows(i)("X") + Val(FormSet.tbOffsetX.Text)
            Next
        End If

        sfd.InitialDirectory = Environment.ExpandEnvironmentVariables("%USERPROFILE%\desktop\")
        sfd.Filter = "Файлы NC (*.nc) |*.nc"
        sfd.RestoreDirectory = True
        sfd.AddExtension = True
        sfd.DefaultExt = "nc"
        ' Cancelling the dialog returns without writing anything.
        If sfd.ShowDialog = DialogResult.OK Then
            new_path = sfd.FileName
        Else
            Exit Sub
        End If
        mystream = New System.IO.StreamWriter(new_path)
        For i = 0 To dt.Rows.Count - 1
            ' The first and last rows are rapid G0 moves, and all the others are G1 cuts.
            If i = 0 Or i = dt.Rows.Count - 1 Then
                ch = "G0"
            Else
                ch = "G1"
            End If

            ch = ch + "X" + Format(dt.Rows(i)("X"), "###0.000")
            ch = ch + "Y" + Format(dt.Rows(i)("Y"), "###0.000")
            ch = ch + "Z" + Format(dt.Rows(i)("Z"), "###0.000")
            If Not IsDBNull(dt.Rows(i)("F")) Then
                ch = ch + "F" + Format(dt.Rows(i)("F"), "####0")
            End If
            ' Format follows the current culture, so a comma decimal separator is replaced to give
            ' the dot that G-code expects.
            ch = Replace(ch, ",", ".")


            mystream.WriteLine(ch)  ' Записываем строку в файл.


        Next i
        mystream.Close() ' Закрываем файл.


        MsgBox("Готово", MsgBoxStyle.Information)

    End Sub


End Module
