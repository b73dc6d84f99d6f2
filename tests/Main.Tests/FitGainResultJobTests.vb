Imports System
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Xunit

' Fit gain 2's result window (display item 15) on a saved .fit5, read through CsvFil.LoadFunction_Sub as the fit gain
' 2 start screen reads it before it opens the window, with the series' fit gain 2 definition as the menu's check loads it.
<Collection("drive")>
Public Class FitGainResultJobTests
    <Fact>
    Public Sub ASavedFit5ShowsItsRowsValues()
        LoadStrings()
        UseSeriesDefinition()
        Dim main As Form = QuietMainWindow()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetFitGain2Data", "")))
        Dim n As Integer = CInt(App.Get("Glb0", "GLB_RealtimeAutoTuningCommandFormatCount"))
        Dim fmt = DirectCast(App.Get("Glb0", "GLB_RealtimeAutoTuningCommandFormat"), Array)
        Dim row = Function(rigidity As Integer, k As Integer) As String
                      Dim v As New StringBuilder
                      For i As Integer = 0 To n - 1
                          Dim f As Object = fmt.GetValue(i)
                          v.Append(CDbl(f.GetType().GetField("Scale").GetValue(f)) * (rigidity * 100 + i * k)).Append(",")
                      Next
                      Return v.Append("0,0,0,0,0,0,").Append(rigidity * 40).Append(",").Append(rigidity * 20).Append(",1,95,5,2000").ToString()
                  End Function
        Dim name As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".fit5")
        ' pattern, speed, in-position, level, stiffness 13, mode 1, overshoot, settling time, index count; a response row
        ' of each stiffness (13, 14) holds its index values (stiffness x 100 + index x 1 or 2, as saved: times the
        ' index's scale), six notch values, Pr1.00 and Pr1.01, then pattern, settling time, overshoot and level.
        File.WriteAllLines(name, {"FitGain2Data", "FITGAIN COND", "0,0,10,1,13,1,5,100," & n & ",0,0,0", "END,",
            "FITGAIN SAVE PARAMETER", "2,1", "2,2", "2,3", "2,4", "2,5", "2,6", "1,0", "1,1", "END,", "FITGAIN DATA", "ACCEL INDEX,1", "1,2,3", "END,",
            "FITGAIN DATA RIGIDITY", "FITGAIN SETTING,13,1", "1,2,3", "END,",
            "FITGAIN DATA RESPONSE", "FITGAIN SETTING,13,1,5", row(13, 1), "FITGAIN SETTING,14,1,5", row(14, 2), "END,", "CSV END,"}, Encoding.Unicode)
        Try
            Assert.True(CBool(App.Call("CsvFil", "LoadFunction_Sub", name)))
        Finally
            File.Delete(name)
        End Try
        Dim w As Form = CType(Activator.CreateInstance(App.Type("FrmFitGain2Result")), Form)
        Try
            w.Show()
            ' The manual grid: a column for each stiffness saved, a row for each response, each cell the row's value of
            ' the index chosen in its box.
            Dim g = CType(w.Controls.Find("dgvManual", True)(0), DataGridView)
            Dim index As Integer = CInt(CType(w.Controls.Find("cobManual_Index", True)(0), ComboBox).SelectedValue)
            Assert.Equal(1, g.RowCount)
            Assert.Equal(CStr(1300 + index), CStr(g(1, 0).Value))
            Assert.Equal(CStr(1400 + 2 * index), CStr(g(2, 0).Value))
        Finally
            w.Close()
            w.Dispose()
            main.Dispose()
        End Try
    End Sub

    ' A fixed display item of the result grid that can't be computed (its statistic is none the window knows) leaves
    ' its own column blank; the items after it stay under their own headings.
    <Fact>
    Public Sub AnItemThatCantBeComputedLeavesItsOwnColumnBlank()
        LoadStrings()
        UseSeriesDefinition()
        Dim main As Form = QuietMainWindow()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetFitGain2Data", "")))
        Dim n As Integer = CInt(App.Get("Glb0", "GLB_RealtimeAutoTuningCommandFormatCount"))
        Dim name As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".fit5")
        ' one response row at stiffness 13: every index value 1, and OK (2) where the load reads its check's status
        File.WriteAllLines(name, {"FitGain2Data", "FITGAIN COND", "0,0,10,1,13,1,5,100," & n & ",0,0,0", "END,",
            "FITGAIN SAVE PARAMETER", "2,1", "2,2", "2,3", "2,4", "2,5", "2,6", "1,0", "1,1", "END,", "FITGAIN DATA", "ACCEL INDEX,1", "1,2,3", "END,",
            "FITGAIN DATA RIGIDITY", "FITGAIN SETTING,13,1", "1,2,3", "END,",
            "FITGAIN DATA RESPONSE", "FITGAIN SETTING,13,1,5", "1" & New String(","c, n - 1).Replace(",", ",1") & ",0,0,0,0,0,0,520,260,1,2,5,2000", "END,", "CSV END,"}, Encoding.Unicode)
        Try
            Assert.True(CBool(App.Call("CsvFil", "LoadFunction_Sub", name)))
        Finally
            File.Delete(name)
        End Try
        Dim w As Form = CType(Activator.CreateInstance(App.Type("FrmFitGain2Result")), Form)
        Try
            w.Show()
            Dim shown = DirectCast(App.Get("Glb0", "GLB_FitGain2Step5Display"), Array)
            Dim item As ValueType = CType(shown.GetValue(0), ValueType)
            item.GetType().GetField("ExtNo").SetValue(item, -1)   ' the first item's statistic, as one the window doesn't know
            shown.SetValue(item, 0)
            ' the manual tab's first result picked, then back to the recommendation tab
            Dim tabs = CType(w.Controls.Find("tabRecommend", True)(0), TabControl)
            tabs.SelectedIndex = 1
            Dim m = CType(w.Controls.Find("dgvManual", True)(0), DataGridView)
            m.CurrentCell = m(1, 0)
            tabs.SelectedIndex = 0
            Dim g = CType(w.Controls.Find("dgvStep5", True)(0), DataGridView)
            Dim first As Integer = g.Columns("dgvCIndex1").Index
            ' row 0: the preset's top result; the last row: the result picked on the manual tab
            For Each r As Integer In {0, g.RowCount - 1}
                Assert.Equal("", CStr(g(first, r).Value))
                Assert.Equal("1", CStr(g(first + 1, r).Value))   ' the overshoot, under its own heading
            Next
        Finally
            w.Close()
            w.Dispose()
            main.Dispose()
        End Try
    End Sub
End Class
