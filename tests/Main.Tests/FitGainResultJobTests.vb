Imports System
Imports System.Collections
Imports System.IO
Imports System.Text
Imports Xunit

' Fit gain 2's result window (display item 15) reads a saved .fit5 through CsvFil.LoadFunction_Sub, as its file menu
' and its drag and drop do; its LoadDataReflect then takes each response row as the condition's index values, six
' notch values and the values of the rest of the file's saved-parameter list (the six notches come first in it).
<Collection("drive")>
Public Class FitGainResultJobTests
    <Fact>
    Public Sub ASavedFit5IsReadWithItsRowsValues()
        LoadStrings()
        Dim name As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".fit5")
        ' pattern, speed, in-position, level, stiffness 13, mode 1, overshoot, settling time, 2 index values
        File.WriteAllLines(name, {"FitGain2Data", "FITGAIN COND", "0,0,10,1,13,1,5,100,2,0,0,0", "END,",
            "FITGAIN SAVE PARAMETER", "2,1", "2,2", "2,3", "2,4", "2,5", "2,6", "1,0", "1,1", "END,", "FITGAIN DATA", "ACCEL INDEX,1", "1,2,3", "END,",
            "FITGAIN DATA RIGIDITY", "FITGAIN SETTING,13,1", "1,2,3", "END,",
            "FITGAIN DATA RESPONSE", "FITGAIN SETTING,13,1,5", "40,7,1500,60,2,1500,80,2,480,270,1,95,5,2000",
            "FITGAIN SETTING,14,1,5", "35,9,1600,60,2,1600,80,2,520,300,1,90,4,2000", "END,", "CSV END,"}, Encoding.Unicode)
        Try
            Assert.True(CBool(App.Call("CsvFil", "LoadFunction_Sub", name)))
        Finally
            File.Delete(name)
        End Try
        Dim cond As Object = App.Get("Glb0", "GLB_Load_FG_COND")
        Assert.Equal(13, CInt(cond.GetType().GetField("IniRig").GetValue(cond)))
        Assert.Equal(8, DirectCast(App.Get("Glb0", "GLB_Load_FG_SAVEPARA"), ICollection).Count)   ' six notches, then Pr1.00 and Pr1.01
        Dim results = DirectCast(App.Get("Glb0", "GLB_Load_FG_DATARES"), IList)
        Assert.Equal(2, results.Count)
        For Each r In {New With {.At = 0, .Gain1 = 480.0, .Gain2 = 270.0}, New With {.At = 1, .Gain1 = 520.0, .Gain2 = 300.0}}
            Dim block As Object = results(r.At)
            Dim rows = DirectCast(block.GetType().GetField("Datas").GetValue(block), IList)
            Dim row = DirectCast(rows(0), IList)
            ' index values 0-1, notches 2-7, then the saved parameters past the notches: Pr1.00 and Pr1.01 as saved with the row
            Assert.Equal(r.Gain1, CDbl(row(2 + 6)))
            Assert.Equal(r.Gain2, CDbl(row(2 + 6 + 1)))
        Next
    End Sub
End Class
