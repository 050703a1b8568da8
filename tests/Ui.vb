Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test steps on one thread that owns the program's forms, and answers the message boxes and
''' file dialogs that the steps open, as a user would.
''' </summary>
Module Ui

    Private ReadOnly work As New BlockingCollection(Of Action)
    Private ReadOnly worker As Thread = StartWorker()

    Public ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    Private Function StartWorker() As Thread
        Dim t As New Thread(Sub()
                                For Each a In work.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' The main form as the program's modules see it: its default instance, shown.
    ''' </summary>
    Public Function MainForm() As cncCAM.FormSet
        Dim f = Global.cncCAM.My.MyProject.Forms.FormSet
        If Not f.Visible Then f.Show()
        Return f
    End Function

    Public Sub Run(action As Action)
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        work.Add(Sub()
                     Try
                         action()
                     Catch ex As Exception
                         failure = ex
                     End Try
                     done.Set()
                 End Sub)
        If Not done.Wait(120000) Then Throw New TimeoutException("the form thread did not finish")
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
    End Sub

    ''' <summary>
    ''' Runs the action on the form thread. Each message box is closed and its text kept; each file
    ''' dialog is kept as "[dialog]" and takes the next of paths, or is cancelled when none is left.
    ''' </summary>
    Public Function Answering(action As Action, ParamArray paths As String()) As List(Of String)
        Dim shown As New List(Of String)
        Dim left As New Queue(Of String)(paths)
        Dim seen As New HashSet(Of Form)
        Run(Sub()
                Using timer As New Windows.Forms.Timer With {.Interval = 100}
                    AddHandler timer.Tick, Sub() Answer(shown, left, seen)
                    timer.Start()
                    action()
                End Using
            End Sub)
        Return shown
    End Function

    Private Sub Answer(shown As List(Of String), left As Queue(Of String), seen As HashSet(Of Form))
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If seen.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                seen.Add(f)
                shown.Add(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                f.Close()
                Continue For
            End If
            Dim all = Descendants(f)
            Dim name = all.OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            If name Is Nothing Then Continue For
            seen.Add(f)
            shown.Add("[dialog]")
            Dim caption = "Cancel"
            If left.Count > 0 Then
                name.Text = left.Dequeue()
                caption = "Save|Open"
            End If
            all.OfType(Of Button).First(Function(b) caption.Split("|"c).Contains(b.Text)).PerformClick()
        Next
    End Sub

    Private Function Descendants(c As Control) As List(Of Control)
        Dim all As New List(Of Control)
        For Each child As Control In c.Controls
            all.Add(child)
            all.AddRange(Descendants(child))
        Next
        Return all
    End Function

    ''' <summary>
    ''' Fills the form's fields as a user would before creating G-code.
    ''' </summary>
    Public Sub Fill(f As cncCAM.FormSet, drawing As String)
        f.tbFileDWG.Text = drawing
        f.tbRezRadius.Text = "2"
        f.tbRezBetween.Text = "10"
        f.tbRezOne.Text = "50"
        f.tbPrecision.Text = "0.5"
        f.tbQntLayer.Text = "4"
        f.tbLayerFirst.Text = "30"
        f.tbLayerFinal.Text = "0.5"
        f.tbOffsetX.Text = "0"
        f.tbSafetyDist.Text = "5"
        f.tbBaseX.Text = "1"
        f.tbBaseY.Text = "2"
        f.tbBaseZ.Text = "3"
        f.tbSpeedFirst.Text = "100"
        f.tbSpeedFinal.Text = "50"
        f.tbSpeedBtw.Text = "80"
        f.tbSpeedFast.Text = "500"
    End Sub

    Public Function TempFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    Public Function TempFile(name As String) As String
        Return Path.Combine(TempFolder(), name)
    End Function

End Module
