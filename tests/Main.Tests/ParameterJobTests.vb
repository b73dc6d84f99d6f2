Imports System
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Xunit

' Parameters (item 1): the parameter screen's protection toggle (FrmPara) and the compare list (FrmParaParallelItiran),
' on the parameter table's entry Pr1.00.
<Collection("drive")>
Public Class ParameterJobTests
    Implements IDisposable

    Private Const Instance As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly Saved As Object

    Public Sub New()
        LoadStrings()
        Saved = Menu().GetValue(1, 0)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Menu().SetValue(Saved, 1, 0)
    End Sub

    Private Shared Function Menu() As Array
        Return CType(App.Get("Glb0", "GLB_ParaMenu"), Array)
    End Function

    ' Sets fields of the table's entry Pr1.00 (a boxed copy: set, then put back).
    Private Shared Sub SetEntry(name As String, attrib As Short)
        Dim o As ValueType = CType(Menu().GetValue(1, 0), ValueType)
        o.GetType().GetField("Name").SetValue(o, name)
        o.GetType().GetField("Attrib").SetValue(o, attrib)
        Menu().SetValue(o, 1, 0)
    End Sub

    Private Shared Function Protect() As Boolean
        Return CBool(App.Call("pmt_Renamed", "PMT_ChkAtr", 1S, 0S, 1S))
    End Function

    ' A click on the protection cell with parameters from a file (FrmPara.CngFrontProtect, offline): the table keeps
    ' the new protection, both ways.
    <Fact>
    Public Sub AProtectionChangedOfflineIsKeptInTheParameterTable()
        SetEntry("Position loop gain", 0S)
        App.Set("Glb0", "GLB_ParaSource", 2)      ' PSfile
        Dim para As Object = FormatterServices.GetUninitializedObject(App.Type("FrmPara"))
        GC.SuppressFinalize(para)
        Dim change As MethodInfo = para.GetType().GetMethod("CngFrontProtect", Instance)
        change.Invoke(para, New Object() {1S, 0S, True})
        Assert.True(Protect())
        change.Invoke(para, New Object() {1S, 0S, False})
        Assert.False(Protect())
    End Sub

    ' Escape while typing in a value cell (FrmPara.dvgData_KeyPress): the cell gets the stored value back as the grid
    ' shows it, scaled (600 at 0.1 is 60) or as its list item, and the typed digits are dropped.
    <Fact>
    Public Sub EscapePutsTheStoredValueBackAsTheGridShowsIt()
        Dim o As ValueType = CType(Menu().GetValue(1, 0), ValueType)
        o.GetType().GetField("Input").SetValue(o, New String() {"0: Off", "1: On"})
        Menu().SetValue(o, 1, 0)
        Dim data As Array = CType(App.Get("Glb0", "GLB_user_data"), Array)
        Dim old As Object = data.GetValue(1, 0)
        Dim para As Object = FormatterServices.GetUninitializedObject(App.Type("FrmPara"))
        GC.SuppressFinalize(para)
        Dim grid As DataGridView = CType(Activator.CreateInstance(App.Type("DataGridViewEx2")), DataGridView)
        For Each name As String In {"dvgCValue", "dvgCScale", "dvgCAssortment", "dvgCNo"}
            grid.Columns.Add(name, name)
        Next
        grid.Rows.Add("6", "0.1", "1", "0")
        grid.CurrentCell = grid.Rows(0).Cells(0)
        para.GetType().GetProperty("dvgData", Instance).SetValue(para, grid)
        Dim press As MethodInfo = para.GetType().GetMethod("dvgData_KeyPress", Instance)
        Dim buffer As FieldInfo = para.GetType().GetField("EditBuf", Instance)
        Try
            data.SetValue(600.0, 1, 0)
            buffer.SetValue(para, "6")
            press.Invoke(para, New Object() {grid, New KeyPressEventArgs(ChrW(27))})
            Assert.Equal(60.0, CDbl(grid.CurrentCell.Value), 6)
            Assert.Equal("", CStr(buffer.GetValue(para)))
            grid.Rows(0).Cells(1).Value = "COMBO"
            data.SetValue(1.0, 1, 0)
            press.Invoke(para, New Object() {grid, New KeyPressEventArgs(ChrW(27))})
            Assert.Equal("1: On", CStr(grid.CurrentCell.Value))
        Finally
            data.SetValue(old, 1, 0)
        End Try
    End Sub

    ' A compare list saved as the list's Save writes it (DefFil.FIL_SaveStringList) and dropped on the list again
    ' (FIL_LoadStringList): the compared file's name comes back as saved, comma and all, and the next save has
    ' its header line.
    <Fact>
    Public Sub ACompareListIsReadBackWithTheFileNameAsSavedAndItsHeader()
        SetEntry("Position loop gain", 0S)
        Dim name As String = Path.Combine(Path.GetTempPath(), "parameter-jobs-compare.csv")
        Dim head() As String = {"PARA COMP FROM,LV1,""set 1,2.prm5"",,", "PARA COMP TO,LV1,""amp.prm5"",,"}
        Dim rows() As String = {"#header", "1,0,600,650".PadRight(23) & ",#Position loop gain"}
        Assert.True(CBool(App.Call("DefFil", "FIL_SaveStringList", name, "ParaCompare", head, rows)))
        Using list As Form = CType(Activator.CreateInstance(App.Type("FrmParaParallelItiran")), Form)
            Assert.True(CBool(list.GetType().GetMethod("FIL_LoadStringList", Instance).Invoke(list, New Object() {name})))
            Assert.Equal("set 1,2.prm5", list.Controls.Find("txtCompareFrom", True)(0).Text)
            Dim saved = DirectCast(list.GetType().GetField("SaveStrList", Instance).GetValue(list), String())
            Assert.Equal(2, saved.Length)
            Assert.StartsWith("#", saved(0))
            Assert.Contains("set 1,2.prm5,amp.prm5", saved(0))
            Assert.StartsWith("1,0,600,650", saved(1))
        End Using
    End Sub

    ' Parameters read from defaults (PMT_LoadDefaultPara, as FrmPmtLoad reads them) for the shipped model of LV1,
    ' which has neither follow-on files nor a file for the CPU's version: the model file's values stay loaded.
    <Fact>
    Public Sub DefaultParametersKeepTheModelFileValues()
        UseSeriesDefinition()
        App.Set("GLB15", "culture", Globalization.CultureInfo.CurrentUICulture)
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetMasterData", True, False, 0S, True, False)))
        App.Set("Glb0", "GLB_Model", 26)
        Assert.True(CBool(App.Call("pmt_Renamed", "PMT_LoadDefaultPara", "LV1A05SD____", False)))
        Assert.True(DirectCast(App.Get("Glb0", "GLB_user_use"), Boolean(,))(1, 0))
        Assert.Equal(480.0, DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))(1, 0))   ' Pr1.00 in LV1A05SD____.prm5
    End Sub

    ' The EEPROM write (FrmEEP, as the parameter screen's EEPROM menu opens it) against the drive stand-in: a changed
    ' value is listed, OK writes it and closes the dialog, and the same dialog opened again takes the next write.
    <Fact>
    Public Sub TheEepromDialogTakesTheNextWriteAfterAWrite()
        OpenDriveOnUsb()
        Dim main As Form = QuietMainWindow()
        Dim use As Boolean(,) = DirectCast(App.Get("Glb0", "GLB_user_use"), Boolean(,))
        Dim data As Double(,) = DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))
        Dim prev As Integer(,,) = DirectCast(App.Get("Glb0", "GLB_PrevUserData"), Integer(,,))
        Dim old() As Object = {use(1, 0), data(1, 0), prev(0, 1, 0), App.Get("Glb0", "GLB_ParaSync")}
        Dim disable As Timer = CType(main.GetType().GetProperty("TimFrmEEPDisable", Instance).GetValue(main), Timer)
        Try
            use(1, 0) = True
            Using eep As Form = CType(Activator.CreateInstance(App.Type("FrmEEP")), Form), t As New Timer With {.Interval = 300}
                Dim ok As Button = CType(eep.Controls.Find("CmdOK", True)(0), Button)
                Dim click As MethodInfo = eep.GetType().GetMethod("CmdOk_Click", Instance)
                Dim shown As New Collections.Generic.List(Of Boolean)
                AddHandler t.Tick, Sub()
                                       If Not eep.Visible Then Return
                                       shown.Add(ok.Enabled)
                                       If shown.Count = 1 Then click.Invoke(eep, {ok, EventArgs.Empty}) Else eep.Close()
                                   End Sub
                t.Start()
                For Each round As Integer In {1, 2}
                    prev(0, 1, 0) = CInt(data(1, 0)) + round         ' the value written last differs from the table's
                    disable.Enabled = False                          ' as its tick leaves it
                    eep.GetType().GetMethod("Exec", {GetType(String), GetType(Boolean)}).Invoke(eep, {"/USER", False})
                Next
                Assert.Equal({True, True}, shown.ToArray())
            End Using
        Finally
            use(1, 0) = CBool(old(0))
            data(1, 0) = CDbl(old(1))
            prev(0, 1, 0) = CInt(old(2))
            App.Set("Glb0", "GLB_ParaSync", old(3))                 ' the write's read-back marks the table as the drive's
            disable.Enabled = False
            App.Call("com", "COM_Close")
            main.Dispose()
        End Try
    End Sub
End Class
