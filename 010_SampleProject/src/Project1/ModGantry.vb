Namespace Project1
''' <summary>
''' Joins the gantry window (007_Gantry) to the main program (display menu item 27): the WPF
''' application object that WPF windows opened from this program need, the gantry manager's
''' object and parameter lists taken from the loaded definitions, and its start with the device of
''' the present connection.
''' </summary>
Module ModGantry

    Private _app As Object

    ''' <summary>
    ''' The WPF Application object (System.Windows.Application.Current), made on first use with an
    ''' explicit shutdown so that closing a WPF window does not end it. Nothing where WPF is not
    ''' installed (Mono).
    ''' </summary>
    Public ReadOnly Property App As Object
        Get
            If _app Is Nothing Then
                Try
                    _app = CreateWpfApplication()
                Catch ex As Exception
                    ' WPF assemblies are missing on this runtime.
                    _app = Nothing
                End Try
            End If
            Return _app
        End Get
    End Property

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function CreateWpfApplication() As Object
        If System.Windows.Application.Current Is Nothing Then
            Dim wpfApp As New System.Windows.Application()
            wpfApp.ShutdownMode = System.Windows.ShutdownMode.OnExplicitShutdown
        End If
        Return System.Windows.Application.Current
    End Function

    ''' <summary>
    ''' Prepares the gantry manager before its window opens: the series lookup that the start
    ''' dialog uses for each found drive, and the objects and parameters of the present series
    ''' (the object monitor definitions, which MnuHyouji_Click_Gantry_DispChk has loaded).
    ''' </summary>
    Public Sub InitGantry()
        Dim manager As Global.Gantry.Model.GantryManager = Global.Gantry.Model.GantryManager.Instance
        manager.PANATERMReadGantryInformation = AddressOf ReadGantryInformation
        manager.ObjectsConfigs = CreateObjectsConfigs()
        manager.ParametersConfigs = CreateParametersConfigs()
    End Sub

    ''' <summary>
    ''' Hands the device of the present connection to the gantry manager and shows its start
    ''' dialog and window; returns when the window has closed.
    ''' </summary>
    Public Sub StartGantry(device As Minas6Tools.Common.Device)
        Global.Gantry.Model.GantryManager.Instance.Start(device)
    End Sub

    ''' <summary>
    ''' Gantry capability of a series, read from the "GANTRY INFORMATION" row of its object monitor
    ''' definition: 1 torque, 2 position, 3 both; -1 when the series has none or no definition.
    ''' </summary>
    Public Function ReadGantryInformation(seriesName As String) As Integer
        Dim path As String = UTY_AppDataFullPath("ini\def\" & seriesName & "\" & GLB15.rm.GetString("defFileLanguage").ToString & GLB_GetDefFileName(DefFilePrm.ObjectMonitor, True))
        If Not FIL_CSVLoadObjList_Gantry(path) Then
            Return -1
        End If
        Return Glb0.GLB_GANTRY_Validtype
    End Function

    ''' <summary>
    ''' One entry per object of the series (GLB_GP_Para). The objects of the "GANTRY SET" section
    ''' are compared between the two axes and take that section's choices.
    ''' </summary>
    Public Function CreateObjectsConfigs() As List(Of Global.Gantry.Model.ObjectsConfig)
        Dim list As New List(Of Global.Gantry.Model.ObjectsConfig)
        For i As Integer = 0 To Glb0.GLB_GP_ParaCount - 1
            Dim obj As Glb0.ObjData = Glb0.GLB_GP_Para(i)
            Dim mainNo As Integer, subNo As Integer
            If Not TryHexIndex(obj.MainIndex, mainNo) OrElse Not TryHexIndex(obj.SubIndex, subNo) Then
                Continue For
            End If
            Dim config As New Global.Gantry.Model.ObjectsConfig With {
                .ObjectMainNo = mainNo, .ObjectSubNo = subNo, .Assort = obj.Assort, .No = obj.No,
                .ObjectName = obj.Name, .Type = obj.Type, .Unit = obj.Unit,
                .NumericMax = CLng(Val(obj.Max)), .NumericMin = CLng(Val(obj.Min)), .Value = CInt(Val(obj.Value)),
                .ParameterType = If(obj.InputType = Para_InputType.Combo, Global.Gantry.Model.ObjectsConfig.ValueTypes.ENUM, Global.Gantry.Model.ObjectsConfig.ValueTypes.INT)}
            SetSelectionItems(config, obj.Input)
            list.Add(config)
        Next
        For i As Integer = 0 To Glb0.GLB_GANTRY_Set_Count - 1
            Dim gantrySet As Glb0.GANTRY_Set = Glb0.GLB_GANTRY_Set(i)
            Dim mainNo As Integer, subNo As Integer
            If Not TryHexIndex(gantrySet.MainIndex, mainNo) OrElse Not TryHexIndex(gantrySet.SubIndex, subNo) Then
                Continue For
            End If
            Dim config As Global.Gantry.Model.ObjectsConfig = list.Find(Function(c) c.ObjectMainNo = mainNo AndAlso c.ObjectSubNo = subNo)
            If config Is Nothing Then
                config = New Global.Gantry.Model.ObjectsConfig With {.ObjectMainNo = mainNo, .ObjectSubNo = subNo, .ObjectName = gantrySet.Name}
                list.Add(config)
            End If
            config.ShouldCompare = True
            If gantrySet.InputType = Para_InputType.Combo Then
                config.ParameterType = Global.Gantry.Model.ObjectsConfig.ValueTypes.ENUM
                SetSelectionItems(config, gantrySet.Input)
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' One entry per user parameter of the series, skipping the ones whose attribute marks them
    ''' (&amp;H180) as not compared, as the parameter difference check does.
    ''' </summary>
    Public Function CreateParametersConfigs() As List(Of Global.Gantry.Model.ParametersConfig)
        Dim list As New List(Of Global.Gantry.Model.ParametersConfig)
        For assort As Integer = 0 To Glb0.GLB_ParaX
            For no As Integer = 0 To Glb0.GLB_ParaY
                Dim para As Glb0.Para = Glb0.GLB_ParaMenu(assort, no)
                If String.IsNullOrEmpty(para.Name) OrElse pmt_Renamed.PMT_ChkAtr(CShort(assort), CShort(no), &H180S) Then
                    Continue For
                End If
                list.Add(New Global.Gantry.Model.ParametersConfig With {.Assort = assort, .No = no, .Name = para.Name, .Unit = para.Unit})
            Next
        Next
        Return list
    End Function

    ''' <summary>
    ''' Choices of a combo entry: each OperationCombo holds its number and "No:Name".
    ''' </summary>
    Private Sub SetSelectionItems(config As Global.Gantry.Model.ObjectsConfig, input As OperationCombo())
        If input Is Nothing Then
            Exit Sub
        End If
        config.ParameterSelectionItems.Clear()
        config.ParameterSelectionItemsValue.Clear()
        For Each item As OperationCombo In input
            If IsNumeric(item.No) Then
                config.ParameterSelectionItemsValue.Add(CInt(item.No))
                config.ParameterSelectionItems.Add(item.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' An index of the definitions, hexadecimal with or without a trailing "h" ("607A", "607Ah").
    ''' </summary>
    Private Function TryHexIndex(text As String, ByRef value As Integer) As Boolean
        If String.IsNullOrEmpty(text) Then
            Return False
        End If
        Return Integer.TryParse(text.Trim().TrimEnd("h"c, "H"c), Globalization.NumberStyles.HexNumber, Nothing, value)
    End Function

    ''' <summary>
    ''' True while a window of the gantry (007_Gantry) is shown, as the main form asks of its other
    ''' tool windows before hiding or closing them all.
    ''' </summary>
    Public Function IsGantryVisible() As Boolean
        If _app Is Nothing Then Return False
        For Each w As Object In GantryWindows()
            If w.IsVisible Then Return True
        Next
        Return False
    End Function

    Public Sub HideGantry()
        If _app Is Nothing Then Exit Sub
        For Each w As Object In GantryWindows()
            w.Hide()
        Next
    End Sub

    Public Sub CloseGantry()
        If _app Is Nothing Then Exit Sub
        For Each w As Object In GantryWindows()
            w.Close()
        Next
    End Sub

    ''' <summary>The open WPF windows whose class belongs to the gantry assembly.</summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function GantryWindows() As List(Of Object)
        Dim list As New List(Of Object)
        For Each w As System.Windows.Window In System.Windows.Application.Current.Windows
            If w.GetType().Assembly Is GetType(Global.Gantry.Model.GantryManager).Assembly Then list.Add(w)
        Next
        Return list
    End Function

End Module
End Namespace
