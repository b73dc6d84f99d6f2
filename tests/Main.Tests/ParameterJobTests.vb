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
End Class
