Imports System
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Xunit

' Waveform graphic (item 4): a digital signal chosen in the signal select stays chosen through a measurement's setup,
' as FrmGraph.SokuTeiSub sends the items to the drive and reads them back, against the drive stand-in on USB.
<Collection("drive")>
Public Class WaveformJobTests
    Implements IDisposable

    Public Sub New()
        UseSeriesDefinition()
        App.Set("GLB15", "culture", Threading.Thread.CurrentThread.CurrentUICulture)    ' as the start sets it
        OpenDriveOnUsb()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
    End Sub

    Private Shared Function Item(no As Short) As Object
        Dim items As Array = CType(App.Get("Glb0", "GLB_GrpMsrItm"), Array)
        For i As Integer = 0 To items.Length - 1
            If CShort(Field(items.GetValue(i), "ShingouNo")) = no Then Return items.GetValue(i)
        Next
        Return Nothing
    End Function

    Private Shared Function Field(o As Object, name As String) As Object
        Return o.GetType().GetField(name).GetValue(o)
    End Function

    Private Shared Sub SelectItem(no As Short)
        Dim items As Array = CType(App.Get("Glb0", "GLB_GrpMsrItm"), Array)
        For i As Integer = 0 To items.Length - 1
            Dim o As ValueType = CType(items.GetValue(i), ValueType)    ' a boxed copy: set, then put back
            If CShort(Field(o, "ShingouNo")) = no Then o.GetType().GetField("Selected").SetValue(o, True) : items.SetValue(o, i)
        Next
    End Sub

    <Fact>
    Public Sub ServoOnChosenWithMotorSpeedStaysChosenAfterTheItemsAreReadBack()
        Dim wave As Object = [Enum].Parse(App.Type("Glb0+DefFilePrm"), "WaveFormGraphic")
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadGrpMsrItm", App.Call("Glb0", "GLB_GetDefFilePath", wave, True))))
        SelectItem(0)      ' Motor speed
        SelectItem(16)     ' Servo-ON
        Dim err() As Object = {0S}
        Assert.True(CBool(App.Call("msd_cmd", "MSD_SendMesItem", err)))      ' SokuTeiSub's test: true and status 0
        Assert.Equal(0S, CShort(err(0)))
        Dim send() As Object = {CShort(Field(Item(16), "Ch")), 0S}
        Assert.True(CBool(App.Call("msd_cmd", "MSD_SendDigitalMesItem", send)))
        Assert.Equal(0S, CShort(send(1)))
        Assert.NotEqual(0, CInt(App.Call("msd_cmd", "MSD_RecvMesItem")))
        Assert.NotEqual(0, CInt(App.Call("msd_cmd", "MSD_RecvDigitalMesItem")))
        Assert.True(CBool(Field(Item(0), "Selected")))
        Assert.True(CBool(Field(Item(16), "Selected")))
        Assert.Equal(1S, CShort(Field(Item(16), "Ch")))    ' the package's channel, after motor speed's
        Assert.False(CBool(Field(Item(17), "Selected")))
    End Sub
    ' The cursor bars (FrmGraph.HScrCur_Scroll): dragging the second cursor's bar moves the second cursor, not the first.
    <Fact>
    Public Sub DraggingTheSecondCursorsBarMovesTheSecondCursor()
        Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim t As Type = App.Type("FrmGraph")
        Dim frm As Object = FormatterServices.GetUninitializedObject(t)    ' its constructor would open the main window
        App.Set("GLB15", "JPNCulture", New Globalization.CultureInfo("ja-JP", False))    ' as the start sets it
        Dim bars() As HScrollBar = {New HScrollBar With {.Maximum = 1023}, New HScrollBar With {.Maximum = 1023}}
        t.GetField("HScrCur", Flags).SetValue(frm, bars)
        t.GetField("Picture1Bitmap", Flags).SetValue(frm, New Drawing.Bitmap(1144, 615))
        t.GetField("Picture1Bitmap_back", Flags).SetValue(frm, New Drawing.Bitmap(1144, 615))
        t.GetProperty("Picture1", Flags).SetValue(frm, New PictureBox())
        t.GetProperty("ChkCsr", Flags).SetValue(frm, New CheckBox())
        bars(0).Value = 100
        bars(1).Value = 300
        Dim scroll As New ScrollEventArgs(ScrollEventType.ThumbTrack, 300)
        t.GetMethod("HScrCur_Scroll", Flags).Invoke(frm, {bars(1), scroll})
        Dim cursors As Array = CType(App.Get("WGD", "WGCS"), Array)
        Assert.Equal(300S, CShort(Field(cursors.GetValue(1), "XPosition")))
    End Sub
    ' The graph (WGD.WGD_DrawGraph): a selected digital item that the user level hides (a maker-level item) comes
    ' before a shown one; the shown one's trace is drawn on the only digital row, the one its title and frame are on.
    <Fact>
    Public Sub ADigitalTraceAfterAHiddenItemIsDrawnOnItsOwnRow()
        Dim wave As Object = [Enum].Parse(App.Type("Glb0+DefFilePrm"), "WaveFormGraphic")
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadGrpMsrItm", App.Call("Glb0", "GLB_GetDefFilePath", wave, True))))
        App.Set("GLB15", "JPNCulture", New Globalization.CultureInfo("ja-JP", False))    ' as the start sets it
        App.Set("Glb0", "GLB_UserLevel", 1)    ' a user, below maker level
        Dim items As Array = CType(App.Get("Glb0", "GLB_GrpMsrItm"), Array)
        For i As Integer = 0 To items.Length - 1
            Dim o As ValueType = CType(items.GetValue(i), ValueType)
            Dim no As Short = CShort(Field(o, "ShingouNo"))
            o.GetType().GetField("Selected").SetValue(o, no = 16 OrElse no = 17)    ' Servo-ON and Alarm
            If no = 16 Then o.GetType().GetField("VisibleType").SetValue(o, 2)     ' Servo-ON shown from maker level on
            items.SetValue(o, i)
        Next
        Dim mcField As FieldInfo = App.Type("WGD").GetField("GLB_WaveMC")
        Dim mc As ValueType = CType(mcField.GetValue(Nothing), ValueType)
        Dim mesNo(18) As Short
        mesNo(0) = 17
        mc.GetType().GetField("MesNo").SetValue(mc, mesNo)
        mc.GetType().GetField("SokuteiNum").SetValue(mc, 1S)
        mc.GetType().GetField("sample_time").SetValue(mc, 1S)
        mc.GetType().GetField("sample_unit").SetValue(mc, 0.001)
        mcField.SetValue(Nothing, mc)
        Dim wgdat As Array = CType(App.Get("WGD", "WGDAT"), Array)
        Dim init() As Object = {wgdat.GetValue(0)}
        App.Call("WGD", "WGD_Init", init)
        Dim dat As ValueType = CType(init(0), ValueType)
        dat.GetType().GetField("DataValid").SetValue(dat, True)
        dat.GetType().GetField("ChkDsp").SetValue(dat, -1)                     ' shown
        dat.GetType().GetField("Active").SetValue(dat, -1S)                    ' as FrmGraph.DrawGraph sets it
        dat.GetType().GetField("ColPlot").SetValue(dat, &HFF)    ' red
        Dim graph() As Double = CType(Field(dat, "Graph"), Double())
        For i As Integer = 0 To graph.Length - 1
            graph(i) = 1    ' the alarm output on all along
        Next
        wgdat.SetValue(dat, 0)
        App.Set("WGD", "WGD_GrpScale_x", 1.0)
        App.Set("WGD", "WGD_GrpScale_y", 1.0)
        Dim bmp As New Drawing.Bitmap(1294, 720)
        App.Call("WGD", "WGD_DrawGraph", bmp, New Drawing.Bitmap(1294, 720), True, "/NO_TEXT /NO_PRINTER")
        ' One digital row: its line at TopLine 550 + gap 70 + row 30 = 650; a signal that is on is drawn 15 higher.
        Dim onRow As Boolean = False
        For y As Integer = 632 To 638
            Dim c As Drawing.Color = bmp.GetPixel(630, y)
            If c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80 Then onRow = True
        Next
        Assert.True(onRow)
    End Sub
End Class
