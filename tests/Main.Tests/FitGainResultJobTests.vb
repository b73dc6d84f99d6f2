Imports System
Imports System.IO
Imports Xunit

' Fit gain 2's result window (display item 15) reads a .fit5 row as index values, six notch
' values, then the rest of the saved parameters; the saved parameter list is the definition's
' NF/NW/ND rows followed by the update parameters, so the definition must name all six notches.
<Collection("drive")>
Public Class FitGainResultJobTests
    <Fact>
    Public Sub SavedParametersNameTheSixNotchValuesOfEachRow()
        UseXlsDriver()
        LoadStrings()
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadFitGain2Data", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ini", "def", "LV1", "en", "FitGain2.XLS"))))
        Dim paras As Array = DirectCast(App.Get("Glb0", "GLB_FitGain2Parameter"), Array)
        Dim notches As Integer = 0
        For i As Integer = 0 To CInt(App.Get("Glb0", "GLB_FitGain2ParameterCount")) - 1
            Dim kind As String = CStr(paras.GetValue(i).GetType().GetField("Kind").GetValue(paras.GetValue(i)))
            If kind = "NF" OrElse kind = "NW" OrElse kind = "ND" Then notches += 1
        Next
        Assert.Equal(6, notches)
    End Sub
End Class
