Option Compare Text
''' <summary>
''' The tables that the G-code job hands from step to step, and the start of that job.
''' </summary>
Module Main

    Public lstDXF As New DataTable
    Public lstB1 As New DataTable
    Public lstB2 As New DataTable
    Public lstX As New DataTable
    Public lstStr As New DataTable
    Public lstFnl1 As New DataTable
    Public lstFnl2 As New DataTable
    Public lstPnt As New DataTable
    Public lstPntFn As New DataTable

    ''' <summary>
    ''' Reads the drawing, checks it, and builds the tool-centre paths: the finishing pair offset by
    ''' the cutter radius, the roughing path by the radius plus the finishing allowance. The chain
    ''' from MoveTo0Finish builds the layers and writes the file.
    ''' </summary>
    Public Sub Start()
        ReadDXF()
        If Not Proverka() Then Exit Sub
        MoveTo0(lstDXF)
        Dim rad As Double = Val(FormSet.tbRezRadius.Text)
        DrawOffset(lstDXF, lstFnl1, rad)
        lstFnl2 = lstFnl1.Copy()
        DrawOffset(lstDXF, lstB1, rad + Val(FormSet.tbLayerFinal.Text))
        MoveTo0Finish()
    End Sub

End Module
