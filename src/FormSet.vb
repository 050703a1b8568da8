' The form loads saved machining settings into its text boxes, checks the required inputs before
' calling Start, and writes the boxes back to the application settings when the user asks it to. A
' separate handler reads a CNC program and plots its toolpath in the picture box. It reads the
' file twice: the first pass finds the coordinate extents that set the scale, and the second
' builds and draws the point lists. Key-press handlers limit numeric boxes to digits, and some
' boxes also accept one decimal point. Option Compare Text makes plain string comparisons here,
' such as the empty-text checks, case-insensitive.
Option Compare Text
Imports System.IO
Public Class FormSet

    Private Sub FormSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "cncCAM " & My.Application.Info.Version.ToString

        tbBaseX.Text = My.Settings.BaseX
        tbBaseY.Text = My.Settings.BaseY
        tbBaseZ.Text = My.Settings.BaseZ
        tbLayerFinal.Text = My.Settings.FinalLayer
        tbLayerFirst.Text = My.Settings.FirstLayer
        tbOffsetX.Text = My.Settings.OffsetX
        tbPrecision.Text = My.Settings.StepCurve
        tbRezBetween.Text = My.Settings.BetweenCutter
        tbRezOne.Text = My.Settings.FirstCatterSublayer
        tbRezRadius.Text = My.Settings.RadiusCutter

        tbSafetyDist.Text = My.Settings.SafetyDistance
        tbSpeedBtw.Text = My.Settings.SpeedOtherLayer
        tbSpeedFast.Text = My.Settings.HighSpeed
        tbSpeedFinal.Text = My.Settings.SpeedFinalLayer
        tbSpeedFirst.Text = My.Settings.SpeedFirstLayer

        ' This runs after the settings load, so the saved OffsetX value is overwritten on every
        ' start, while btnSetSave still stores whatever the box holds.
        tbOffsetX.Text = "0"
        ' Focus goes to the pass count, which is not filled from settings.
        tbQntLayer.Select()

    End Sub

    Private Sub btnNewVer_Click(sender As Object, e As EventArgs) Handles btnNewVer.Click
        If NewVersion() Then
            MsgBox("Доступна новая версия!", MsgBoxStyle.Information)
        Else
            MsgBox("Нет новой версии!", MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub btnStartKod_Click(sender As Object, e As EventArgs) Handles btnStartKod.Click
        ' The checks run in order and only the first failure is reported. Val returns 0 for empty
        ' or non-numeric text, so such text also fails the precision check.
        If tbFileDWG.Text = "" Then
            MsgBox("Не задан DXF файл!", MsgBoxStyle.Critical)
        ElseIf tbQntLayer.Text = "" Then
            MsgBox("Не задано количество проходов!", MsgBoxStyle.Critical)
        ElseIf Val(tbPrecision.Text) = 0 Then
            ' A zero step would never advance along an arc.
            MsgBox("Не задана точность расчёта траектории!", MsgBoxStyle.Critical)
        Else
            Call Start()
        End If
    End Sub

    Private Sub btnOpenFile_Click(sender As Object, e As EventArgs) Handles btnOpenFile.Click
        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.InitialDirectory = Environment.ExpandEnvironmentVariables("%USERPROFILE%\desktop\")
        openFileDialog1.Filter = "Файлы CAD (*.dxf) |*.dxf"
        openFileDialog1.RestoreDirectory = True

        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            tbFileDWG.Text = openFileDialog1.FileName
        End If

    End Sub

    ''' <summary>
    ''' Green shows X against Y. Red shows X shifted left by tbRezBetween against Z. Both traces
    ''' share one scale, so they can be compared directly.
    ''' </summary>
    Private Sub btnDrawKod_Click(sender As Object, e As EventArgs) Handles btnDrawKod.Click
        Dim filename, str As String
        ' These hold 1-based positions from InStr, or 0 when a letter is absent.
        Dim x1, y1, z1, f1 As Integer
        Dim xkp, ykp, zkp, xkp2 As Double
        ' Extents start at 0, so the origin is always inside the bounds. For example, X values
        ' from 10 to 50 still give Xmin = 0.
        Dim Xmax As Double = 0
        Dim Ymax As Double = 0
        Dim Xmin As Double = 0
        Dim Ymin As Double = 0
        Dim MaxObX As Double = 0
        Dim MaxObY As Double = 0
        Dim L1 As New List(Of Point)
        Dim L2 As New List(Of Point)

        Dim L1_, L2_ As New List(Of Point)

        Dim myPen_, mypalka_ As Pen
        Dim Canv_ As Graphics
        Dim objectBitMap_ As Bitmap
        Dim Xcng_ As Double
        ' Fixed left margin in pixels, added to every plotted X.
        Xcng_ = 25

        objectBitMap_ = New Bitmap(picBox.Width, picBox.Height)
        Dim col_ As Color = Color.Black
        myPen_ = New Pen(col_, 1)
        mypalka_ = New Pen(col_, 1)
        Canv_ = Graphics.FromImage(objectBitMap_)

        ' This starting value is replaced by the computed scale before any point uses it.
        Dim Uvel_ As Double = 5

        Dim objStreamReader As StreamReader
        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.InitialDirectory = Environment.ExpandEnvironmentVariables("%USERPROFILE%\desktop\")
        openFileDialog1.Filter = "Файлы CNC (*.nc; *.tap |*.nc; *.tap"
        openFileDialog1.RestoreDirectory = True

        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            filename = openFileDialog1.FileName
        Else
            Exit Sub
        End If

        objStreamReader = New StreamReader(filename)

        Do While objStreamReader.Peek() >= 0
            str = objStreamReader.ReadLine()

            ' For "G1 X10.5 Y-3 Z-1 F300", x1=4, y1=10, z1=14 and f1=18. The Mid calls below then
            ' take "10.5 ", "-3 " and "-1 ", which Val reads as 10.5, -3 and -1. Parsing assumes
            ' the order X, Y, Z, then F.
            x1 = InStr(1, str, "X", CompareMethod.Text)
            y1 = InStr(1, str, "Y", CompareMethod.Text)
            z1 = InStr(1, str, "Z", CompareMethod.Text)
            f1 = InStr(1, str, "F", CompareMethod.Text)
            ' A line without all three coordinates, such as a header or a tool command, is skipped.
            If x1 = 0 Or y1 = 0 Or z1 = 0 Then Continue Do

            xkp = Val(Mid$(str, x1 + 1, y1 - x1 - 1))
            ' X for the second trace, moved left by the cutter spacing.
            xkp2 = xkp - Val(tbRezBetween.Text)
            ykp = Val(Mid$(str, y1 + 1, z1 - y1 - 1))

            If f1 <> 0 Then
                zkp = Val(Mid$(str, z1 + 1, f1 - z1 - 1))
            Else
                zkp = Val(Mid$(str, z1 + 1))
            End If

            Xmax = Math.Max(Xmax, xkp)
            Ymax = Math.Max(Ymax, ykp)
            ' Z is folded into the Y extents so both traces fit one vertical range.
            Ymax = Math.Max(Ymax, zkp)

            Xmin = Math.Min(Xmin, xkp)
            Ymin = Math.Min(Ymin, ykp)
            Ymin = Math.Min(Ymin, zkp)

        Loop

        ' Width includes the spacing because the shifted trace reaches Xmin minus that amount.
        MaxObX = Xmax - Xmin + Val(tbRezBetween.Text)
        MaxObY = Ymax - Ymin

        ' A 50-pixel margin is reserved, and the smaller ratio keeps the aspect. For a 650x450 box
        ' and a 120x40 span, the ratios are 600/120=5 and 400/40=10, so the scale is 5. A zero Y
        ' span gives an infinite ratio, leaving the width ratio to decide.
        Uvel_ = Math.Min((picBox.Width - 50) / MaxObX, (picBox.Height - 50) / MaxObY)

        ' The reader has already buffered ahead, so its buffer must be dropped before seeking.
        ' Otherwise the second pass would read stale data.
        objStreamReader.DiscardBufferedData()
        objStreamReader.BaseStream.Seek(0, SeekOrigin.Begin)

        ' MaxObX is reused as a pixel offset: Xmin lands at 25 px, plus Xcng_, which gives 50.
        MaxObX = 25 - Xmin * Uvel_
        ' This centres the Y/Z range: Ymax maps to Height/2 plus half the span, and Ymin to
        ' Height/2 minus it. Screen Y grows downward, so larger values plot lower.
        MaxObY = picBox.Height / 2 + ((Ymax - Ymin) * Uvel_ / 2 - Ymax * Uvel_)

        Do While objStreamReader.Peek() >= 0
            str = objStreamReader.ReadLine()

            x1 = InStr(1, str, "X", CompareMethod.Text)
            y1 = InStr(1, str, "Y", CompareMethod.Text)
            z1 = InStr(1, str, "Z", CompareMethod.Text)
            f1 = InStr(1, str, "F", CompareMethod.Text)
            If x1 = 0 Or y1 = 0 Or z1 = 0 Then Continue Do

            xkp = Val(Mid$(str, x1 + 1, y1 - x1 - 1))
            xkp2 = xkp - Val(tbRezBetween.Text)
            ykp = Val(Mid$(str, y1 + 1, z1 - y1 - 1))

            If f1 <> 0 Then
                zkp = Val(Mid$(str, z1 + 1, f1 - z1 - 1))
            Else
                zkp = Val(Mid$(str, z1 + 1))
            End If

            ' Point takes integers, so the scaled coordinates are rounded to whole pixels.
            L1.Add(New Point(xkp * Uvel_ + Xcng_ + MaxObX, ykp * Uvel_ + MaxObY))
            L2.Add(New Point(xkp2 * Uvel_ + Xcng_ + MaxObX, zkp * Uvel_ + MaxObY))

        Loop

        objStreamReader.Close()

        ' The bitmap is attached first, and the lines below are drawn into that same bitmap.
        picBox.Image = objectBitMap_

        myPen_.DashStyle = Drawing2D.DashStyle.Solid
        ' Setting Brush replaces the black colour the pen was created with.
        myPen_.Brush = Brushes.Green
        mypalka_.DashStyle = Drawing2D.DashStyle.Solid
        mypalka_.Brush = Brushes.Red
        Canv_.DrawLines(myPen_, L1.ToArray)
        Canv_.DrawLines(mypalka_, L2.ToArray)
        ' Only the drawing tools are disposed; the bitmap stays in use as the picture box image.
        Canv_.Dispose()
        myPen_.Dispose()
        mypalka_.Dispose()

    End Sub

    ''' <summary>
    ''' This accepts digits (48-57), backspace (8) and 127. Any other key becomes Chr(0), which
    ''' cancels it.
    ''' </summary>
    Private Sub tbBaseX_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbBaseX.KeyPress
        Dim Key = Asc(e.KeyChar)
        If (Key >= 48 And Key <= 57) Or Key = 8 Or Key = 127 Then Return
        e.KeyChar = ChrW(0)
    End Sub

    Private Sub tbBaseY_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbBaseY.KeyPress
        Dim Key = Asc(e.KeyChar)
        If (Key >= 48 And Key <= 57) Or Key = 8 Or Key = 127 Then Return
        e.KeyChar = ChrW(0)
    End Sub

    Private Sub tbBaseZ_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbBaseZ.KeyPress
        Dim Key = Asc(e.KeyChar)
        If (Key >= 48 And Key <= 57) Or Key = 8 Or Key = 127 Then Return
        e.KeyChar = ChrW(0)
    End Sub

    ''' <summary>
    ''' A comma or period is turned into a period and kept only while the box has no period yet, so
    ''' a second separator is dropped.
    ''' </summary>
    Private Sub tbRezRadius_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbRezRadius.KeyPress
        Dim Key = Asc(e.KeyChar)
        If (Key >= 48 And Key <= 57) Or (Key = 8 Or Key = 127) Then Return
        If Key = 44 Or Key = 46 Then
            e.KeyChar = "."c
            If (InStr(1, sender.Text, ".") = 0) Then Return
        End If
        e.KeyChar = ChrW(0)
    End Sub

    ''' <summary>
    ''' Same decimal filter as tbRezRadius.
    ''' </summary>
    Private Sub tbLayerFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbLayerFinal.KeyPress
        Dim Key = Asc(e.KeyChar)
        If (Key >= 48 And Key <= 57) Or (Key = 8 Or Key = 127) Then Return
        If Key = 44 Or Key = 46 Then
            e.KeyChar = "."c
            If (InStr(1, sender.Text, ".") = 0) Then Return
        End If
        e.KeyChar = ChrW(0)
    End Sub

    ''' <summary>
    ''' Same integer-only filter as tbBaseX.
    ''' </summary>
    Private Sub tbLayerFirst_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbLayerFirst.KeyPress
        Dim Key = Asc(e.KeyChar)
        If (Key >= 48 And Key <= 57) Or Key = 8 Or Key = 127 Then Return
        e.KeyChar = ChrW(0)
    End Sub

    ''' <summary>
    ''' Decimal filter, matching the precision check that rejects a zero step.
    ''' </summary>
    Private Sub tbPrecision_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbPrecision.KeyPress
        Dim Key = Asc(e.KeyChar)
        If (Key >= 48 And Key <= 57) Or (Key = 8 Or Key = 127) Then Return
        If Key = 44 Or Key = 46 Then
            e.KeyChar = "."c
            If (InStr(1, sender.Text, ".") = 0) Then Return
        End If
        e.KeyChar = ChrW(0)
    End Sub

    ''' <summary>
    ''' Integer-only, since the pass count is a whole number.
    ''' </summary>
    Private Sub tbQntLayer_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbQntLayer.KeyPress
        Dim Key = Asc(e.KeyChar)
        If (Key >= 48 And Key <= 57) Or Key = 8 Or Key = 127 Then Return
        e.KeyChar = ChrW(0)
    End Sub

    ''' <summary>
    ''' Decimal filter. The value is also used as the horizontal shift of the red trace.
    ''' </summary>
    Private Sub tbRezBetween_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbRezBetween.KeyPress
        Dim Key = Asc(e.KeyChar)
        If (Key >= 48 And Key <= 57) Or (Key = 8 Or Key = 127) Then Return
        If Key = 44 Or Key = 46 Then
            e.KeyChar = "."c
            If (InStr(1, sender.Text, ".") = 0) Then Return
        End If
        e.KeyChar = ChrW(0)
    End Sub

    Private Sub btnFAQ_Click(sender As Object, e As EventArgs) Handles btnFAQ.Click
        ' Opens the help page with the system's default handler.
        Process.Start("http://cnc-help.example/programmy/cnccam")
    End Sub

    Private Sub FormSet_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        ' The picture box keeps fixed margins from the form's edges. The plot scale is computed
        ' only when drawing, so a resized box needs a redraw.
        picBox.Width = Me.Width - 40
        picBox.Height = Me.Height - 400
    End Sub

    Private Sub btnSetSave_Click(sender As Object, e As EventArgs) Handles btnSetSave.Click
        ' The DXF path and the pass count are not stored, so they start fresh each run.
        My.Settings.BaseX = tbBaseX.Text
        My.Settings.BaseY = tbBaseY.Text
        My.Settings.BaseZ = tbBaseZ.Text
        My.Settings.FinalLayer = tbLayerFinal.Text
        My.Settings.FirstLayer = tbLayerFirst.Text
        My.Settings.OffsetX = tbOffsetX.Text
        My.Settings.StepCurve = tbPrecision.Text
        My.Settings.BetweenCutter = tbRezBetween.Text
        My.Settings.FirstCatterSublayer = tbRezOne.Text
        My.Settings.RadiusCutter = tbRezRadius.Text

        My.Settings.SafetyDistance = tbSafetyDist.Text
        My.Settings.SpeedOtherLayer = tbSpeedBtw.Text
        My.Settings.HighSpeed = tbSpeedFast.Text
        My.Settings.SpeedFinalLayer = tbSpeedFinal.Text
        My.Settings.SpeedFirstLayer = tbSpeedFirst.Text

        ' Save writes the values to the user settings file immediately.
        My.Settings.Save()

    End Sub
End Class
