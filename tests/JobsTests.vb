Imports System.Drawing
Imports System.Reflection

''' <summary>
''' The program's jobs, each through the form as a user drives it.
''' </summary>
Public Class JobsTests

    <Fact>
    Public Sub StartShowsTheSavedSettingsWithXOffsetZero()
        ' Saved values set before start, to be compared with what the form then shows.
        Dim settings = Global.cncCAM.My.MySettings.Default
        settings.BaseX = "7"
        settings.OffsetX = "3"
        settings.RadiusCutter = "2.5"
        Dim seen As New List(Of String)
        Run(Sub()
                ' Clearing the default instance lets the program's Main create the form itself,
                ' and the check before closing confirms the shown form is that default instance.
                Global.cncCAM.My.MyProject.Forms.FormSet = Nothing
                ' The timer ticks inside the message loop that MyApplication.Main runs; closing
                ' the form ends Main and with it this step.
                Using timer As New Timer With {.Interval = 100}
                    AddHandler timer.Tick, Sub()
                                               Dim f = Application.OpenForms.OfType(Of cncCAM.FormSet).FirstOrDefault()
                                               ' The form can be listed among the open forms before
                                               ' it is shown, so the fields are read only once it
                                               ' is visible.
                                               If f Is Nothing OrElse Not f.Visible Then Return
                                               timer.Stop()
                                               seen.AddRange({f.tbBaseX.Text, f.tbOffsetX.Text, f.tbRezRadius.Text})
                                               seen.Add(f Is Global.cncCAM.My.MyProject.Forms.FormSet)
                                               f.Close()
                                           End Sub
                    timer.Start()
                    Global.cncCAM.My.MyApplication.Main(New String() {})
                End Using
            End Sub)
        ' BaseX and the cutter radius come back as saved, while the saved X offset of 3 shows as
        ' 0.
        Assert.Equal({"7", "0", "2.5", "True"}, seen)
    End Sub

    <Fact>
    Public Sub ChosenDrawingLandsInTheFileField()
        Dim drawing = Path.Combine(Data, "profile.dxf")
        Dim chosen As String = Nothing
        Dim shown = Answering(Sub()
                                  Dim f = MainForm()
                                  f.tbFileDWG.Text = ""
                                  f.btnOpenFile.PerformClick()
                                  chosen = f.tbFileDWG.Text
                              End Sub, drawing)
        ' Exactly one file dialog and no message box: the chosen path goes straight into the
        ' drawing field.
        Assert.Equal({"[dialog]"}, shown)
        Assert.Equal(drawing, chosen)
    End Sub

    <Theory>
    <InlineData("profile.dxf")>
    <InlineData("dome.dxf")>
    <InlineData("profile.dxf", "tbQntLayer", "1")>
    <InlineData("profile.dxf", "tbSafetyDist", "")>
    <InlineData("profile.dxf", "tbBaseY", "", "G0X1.000Y0.000Z3.000F500", "G0X1.000Y0.000Z3.000")>
    Public Sub CreatesGCodeFromTheDrawing(drawing As String, Optional field As String = Nothing, Optional value As String = Nothing,
                                          Optional first As String = "G0X1.000Y2.000Z3.000F500", Optional last As String = "G0X1.000Y2.000Z3.000")
        Dim nc = TempFile("part.nc")
        Dim shown = Answering(Sub()
                                  Dim f = MainForm()
                                  Fill(f, Path.Combine(Data, drawing))
                                  If field IsNot Nothing Then f.Controls.Find(field, True)(0).Text = value
                                  f.btnStartKod.PerformClick()
                              End Sub, nc)
        ' The save dialog is answered with nc, then the completion message box closes the job.
        Assert.Equal({"[dialog]", "Готово"}, shown)
        Dim lines = File.ReadAllLines(nc)
        Assert.Equal(first, lines.First())
        Assert.Equal(last, lines.Last())
        Assert.True(lines.Length > 20)
        ' Every line is a G0 or G1 move with three coordinates to three decimals and an optional
        ' whole-number feed, with no header or footer line.
        Assert.All(lines, Sub(l) Assert.Matches("^G[01]X-?\d+\.\d{3}Y-?\d+\.\d{3}Z-?\d+\.\d{3}(F\d+)?$", l))
    End Sub

    <Theory>
    <InlineData("", "4", "Не задан DXF файл!")>
    <InlineData("profile.dxf", "", "Не задано количество проходов!")>
    <InlineData("note.txt", "4", "Это не файл DXF!|В чертеже только одна линия!")>
    <InlineData("one-line.dxf", "4", "В чертеже только одна линия!")>
    <InlineData("vertical-start.dxf", "4", "Чертеж не должен начинаться с линии, перпендикулярной оси Х!")>
    <InlineData("gap.dxf", "4", "Разрыв в чертеже!")>
    <InlineData("profile.dxf", "4", "Не задана точность расчёта траектории!", "")>
    Public Sub RefusesAnIncompleteJob(drawing As String, count As String, messages As String, Optional precision As String = "0.5")
        Dim shown = Answering(Sub()
                                  Dim f = MainForm()
                                  Fill(f, If(drawing = "", "", Path.Combine(Data, drawing)))
                                  f.tbQntLayer.Text = count
                                  f.tbPrecision.Text = precision
                                  f.btnStartKod.PerformClick()
                              End Sub)
        Assert.Equal(messages.Split("|"c), shown)
    End Sub

    <Fact>
    Public Sub ReadsLinesArcsAndBulgedPolylines()
        Run(Sub()
                MainForm().tbFileDWG.Text = Path.Combine(Data, "entities.dxf")
                ReadDXF()
            End Sub)
        Dim rows = Main.lstDXF.Rows.Cast(Of DataRow).Select(
            Function(r) String.Join(" ", {r("Tip")}.Concat(
                {"sX", "sY", "eX", "eY", "cX", "cY", "Rad", "V", "sA", "eA"}.Select(
                    Function(c) If(IsDBNull(r(c)), "-", If(TypeOf r(c) Is Double, CStr(Math.Round(r(c), 3)), CStr(r(c))))))))
        ' Lines leave centre, radius, flag and angles empty; for the last arc 5² + 3.75² = 6.25²,
        ' and its angles are atan2(3.75, 5) ≈ 0.644 and π − 0.644 ≈ 2.498.
        Assert.Equal({"AcDbArc 0 0 10 0 5 0 5 True 0 3.142",
                      "AcDbLine 10 0 20 0 - - - - - -",
                      "AcDbArc 20 0 30 0 25 0 5 True 3.142 6.283",
                      "AcDbLine 30 0 40 0 - - - - - -",
                      "AcDbArc 40 0 50 0 45 -3.75 6.25 True 0.644 2.498"}, rows)
    End Sub

    <Theory>
    <InlineData("%|G0X0.000Y0.000Z0.000F500|G1X10.000Y-5.000Z-2.000F100|G0X20.000Y0.000Z0.000|M30")>
    <InlineData("G0X-40.000Y0.000Z0.000F500|G1X-30.000Y-5.000Z-2.000F100|G0X-20.000Y0.000Z0.000")>
    Public Sub PreviewDrawsBothProfiles(program As String)
        Dim nc = TempFile("part.nc")
        File.WriteAllLines(nc, program.Split("|"c))
        Dim leftmost As New Dictionary(Of Integer, Integer)
        Dim shown = Answering(Sub()
                                  Dim f = MainForm()
                                  f.tbRezBetween.Text = "10"
                                  f.btnDrawKod.PerformClick()
                                  Dim picture As Bitmap = f.picBox.Image
                                  ' Scanning from right to left overwrites each colour's entry, so
                                  ' it ends holding that colour's smallest x.
                                  For x = picture.Width - 1 To 0 Step -1
                                      For y = 0 To picture.Height - 1
                                          leftmost(picture.GetPixel(x, y).ToArgb()) = x
                                      Next
                                  Next
                              End Sub, nc)
        Assert.Equal({"[dialog]"}, shown)
        ' Green starts at pixel 50 in both cases, so where the drawing begins does not depend on
        ' the program's absolute X.
        Assert.Equal(50, leftmost(Color.Green.ToArgb()))
        Assert.Contains(Color.Red.ToArgb(), leftmost.Keys)
    End Sub

    <Fact>
    Public Sub SavedSettingsComeBackInANewLoad()
        Dim loaded As New List(Of String)
        Run(Sub()
                Dim f = MainForm()
                Fill(f, "")
                f.tbPrecision.Text = "0.25"
                f.tbOffsetX.Text = "4"
                f.btnSetSave.PerformClick()
                f.Close()
                ' Reload drops the in-memory values, so the new form shows only what was stored.
                Global.cncCAM.My.MySettings.Default.Reload()
                f = MainForm()
                loaded.AddRange({f.tbPrecision.Text, f.tbRezRadius.Text, f.tbSpeedFast.Text, f.tbBaseZ.Text, f.tbOffsetX.Text})
            End Sub)
        ' Precision and the fields from Fill come back as saved, while the stored X offset of 4
        ' shows as 0.
        Assert.Equal({"0.25", "2", "500", "3", "0"}, loaded)
    End Sub

    <Fact>
    Public Sub NumericFieldsTakeOnlyTheirKeys()
        Run(Sub()
                Dim f = MainForm()
                For Each field In {f.tbBaseX, f.tbBaseY, f.tbBaseZ, f.tbLayerFirst, f.tbQntLayer}
                    ' Whole-number fields take digits and backspace; a rejected key comes back as
                    ' ChrW(0).
                    Assert.Equal("7"c, Press(field, "7"c))
                    Assert.Equal(ChrW(8), Press(field, ChrW(8)))
                    Assert.Equal(ChrW(0), Press(field, "."c))
                    Assert.Equal(ChrW(0), Press(field, "a"c))
                Next
                For Each field In {f.tbRezRadius, f.tbLayerFinal, f.tbPrecision, f.tbRezBetween}
                    field.Text = "1"
                    ' Decimal fields turn a comma into a point and refuse a second point once the
                    ' text holds one.
                    Assert.Equal("."c, Press(field, ","c))
                    Assert.Equal(ChrW(0), Press(field, "a"c))
                    field.Text = "1.5"
                    Assert.Equal(ChrW(0), Press(field, "."c))
                Next
            End Sub)
    End Sub

    Private Function Press(field As TextBox, key As Char) As Char
        Dim e As New KeyPressEventArgs(key)
        ' OnKeyPress is protected, so reflection raises the field's KeyPress handlers as a real
        ' key would.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(field, {e})
        Return e.KeyChar
    End Function

    <Fact>
    Public Sub PictureFollowsTheFormAfterResize()
        Dim size As Size
        Run(Sub()
                Dim f = MainForm()
                f.Size = New Size(900, 900)
                ' Setting Size alone does not raise OnResizeEnd, so it is called directly.
                GetType(Form).GetMethod("OnResizeEnd", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                size = f.picBox.Size
            End Sub)
        ' The picture width follows the form at 900 − 40 = 860, while its height comes out as 500.
        Assert.Equal(New Size(860, 500), size)
    End Sub

    <Theory>
    <InlineData("1.1.0.0", "Доступна новая версия!")>
    <InlineData("own", "Нет новой версии!")>
    <InlineData(Nothing, "Нет новой версии!")>
    Public Sub NewVersionButtonAsksTheUpdateServer(served As String, message As String)
        Dim server As Process = Nothing
        If served IsNot Nothing Then
            Dim root = TempFolder()
            Directory.CreateDirectory(Path.Combine(root, "cncCAM"))
            If served = "own" Then served = GetType(cncCAM.FormSet).Assembly.GetName().Version.ToString()
            File.WriteAllText(Path.Combine(root, "cncCAM", "version.php"), served)
            ' Serves the version text at /cncCAM/version.php on local port 80.
            server = Process.Start(New ProcessStartInfo("python3", $"-m http.server 80 --bind 127.0.0.1 --directory ""{root}""") With {.UseShellExecute = False, .RedirectStandardError = True})
            ' Waits up to 100 × 100 ms until the port accepts a connection, so the button's
            ' request does not go out before the server is up.
            For tries = 1 To 100
                Try
                    Using New Net.Sockets.TcpClient("127.0.0.1", 80)
                    End Using
                    Exit For
                Catch ex As Net.Sockets.SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
        End If
        Try
            Assert.Equal({message}, Answering(Sub() MainForm().btnNewVer.PerformClick()))
        Finally
            If server IsNot Nothing Then
                server.Kill()
                server.WaitForExit()
            End If
        End Try
    End Sub

    <Fact>
    Public Sub HelpShowsItsPageInTheBrowserAndTheProgramGoesOn()
        Dim folder = TempFolder()
        ' A stub script named after the help address, in a folder put first on PATH, stands in for
        ' the browser; it writes the address it received to browser.log in that folder.
        Dim browser = Path.Combine(folder, "http:", "cnc-help.example", "programmy", "cnccam")
        Directory.CreateDirectory(Path.GetDirectoryName(browser))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "browser.sh"), browser)
        Dim searched = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", folder & ":" & searched)
        Dim running As Boolean
        Try
            ' No message box appears, and the form stays visible after the click.
            Assert.Empty(Answering(Sub()
                                       Dim f = MainForm()
                                       f.btnFAQ.PerformClick()
                                       running = f.Visible
                                   End Sub))
        Finally
            ' PATH is restored even on failure so later tests run with the usual search path.
            Environment.SetEnvironmentVariable("PATH", searched)
        End Try
        Dim log = Path.Combine(folder, "browser.log")
        ' The stub runs apart from the form thread, so the log is polled for up to ten seconds.
        For tries = 1 To 100
            If File.Exists(log) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal({"http://cnc-help.example/programmy/cnccam"}, File.ReadAllLines(log))
        Assert.True(running)
    End Sub

End Class
