' Connects a motor auto-setup manager window to the servo drive. InitMotorAutoSetup gives the
' manager's ServoAmp a set of delegates and registers the parameters listed in
' GLB_MotorAutoSetupParameter; each delegate comes from a factory function that returns the
' address of its matching _Sub routine. The manager then calls those delegates to read, send and
' write parameters, run linear auto-setup, pull waveform and FFT data block by block, and build
' Bode data, and the _Sub routines reach the drive through the msd_cmd, MSDA_cmd and com routines.
' Parameter values pass through the shared GLB_user_data table: senders store the value there
' before transmitting, and readers call the receive routine and then copy the value out of it.
' InitMotorAutoSetup must run before StartMotorAutoSetup and the other members that use
' dlgMotorAutoSetup or its ServoAmp.
Namespace Project1
Module ModMotorAutoSetup

    ''' <summary>
    ''' Holds the manager singleton. InitMotorAutoSetup sets it, and IsRequiredParameter sets it
    ''' again. Until one of them runs it is Nothing, and only IsWindowVisible and IsWindowActive
    ''' check for that.
    ''' </summary>
    Private dlgMotorAutoSetup As MotorAutoSetup.Model.MotorAutoSetupManager
    ''' <summary>
    ''' Mask with bit 6 set (value 64). SetFuncEnable sets or clears this bit in parameter (18,44).
    ''' </summary>
    Private Const BitA6_Single = &H40

    ''' <summary>
    ''' The tables below must be filled before InitMotorAutoSetup runs, because registering
    ''' parameters reads all of them. GLB_MotorRep gives per-parameter overrides for series number
    ''' 3, GLB_MotorSeries gives the series that produce one name/unit entry each, and
    ''' GLB_MasOtherPara gives fallback texts for series that do not match.
    ''' </summary>
    Public GLB_MotorRep_Count As Integer
    Public GLB_MotorRep As ModMotorAutoSetup.MotorAutoSetup_Rep()
    Public GLB_MotorSeries_Count As Integer
    Public GLB_MotorSeries As ModMotorAutoSetup.MotorAutoSetup_Series()
    Public GLB_MasOtherPara_Count As Integer
    Public GLB_MasOtherPara As Glb0.Para()
    ''' <summary>
    ''' Holds the (Assortment, No) keys of every parameter the auto-setup window uses. Registration,
    ''' the required-parameter check and RcvMoasData each walk this list in order.
    ''' </summary>
    Public GLB_MotorAutoSetupParameter As List(Of ModMotorAutoSetup.MotorAutoPara)

    Private application = ModGantry.App

    ''' <summary>
    ''' Order matters here. ServoAmp must be assigned, with all its delegates, before
    ''' AddMotorAutoSetupParametersConfigs runs, because that routine registers parameters on
    ''' dlgMotorAutoSetup.ServoAmp.Parameters. Each factory call runs now and returns only a
    ''' delegate; the drive is not contacted until the manager invokes that delegate.
    ''' </summary>
    Public Sub InitMotorAutoSetup()

        dlgMotorAutoSetup = MotorAutoSetup.Model.MotorAutoSetupManager.Instance
        dlgMotorAutoSetup.ServoAmp = New MotorAutoSetup.Model.ServoAmp With {
            .ReadParametersEvent = ModMotorAutoSetup.ReadParameters(),
            .SendParametersEvent = ModMotorAutoSetup.SendParameters(),
            .ExeLinearAutoSetup = ModMotorAutoSetup.ExeLinearAutoSetup(),
            .StartWaveGraphic = ModMotorAutoSetup.StartWaveGraphic(),
            .GetWaveGraphicData = ModMotorAutoSetup.GetWaveGraphicData(),
            .ReadParameterEvent = ModMotorAutoSetup.ReadParameter(),
            .SendParameterEvent = ModMotorAutoSetup.SendParameter(),
            .GetPNVoltage = ModMotorAutoSetup.GetPNVoltage(),
            .StartFFT = ModMotorAutoSetup.StartFFT(),
            .GetFFTData = ModMotorAutoSetup.GetFFTData(),
            .ExecFFT = ModMotorAutoSetup.ExecFFT(),
           .WriteParametersEvent = ModMotorAutoSetup.WriteParameters(),
           .GetDifferenceParameters = ModMotorAutoSetup.GetDifferenceParameters(),
           .IsValidBlockOpeFunc = ModMotorAutoSetup.IsValidBlockOpeFunc()
        }

        AddMotorAutoSetupParametersConfigs()

    End Sub

    ''' <summary>
    ''' Key for one auto-setup parameter. It has no setters, so the pair cannot change after
    ''' construction. The parameterless constructor uses -1 for both parts, which means "no
    ''' parameter".
    ''' </summary>
    Public Class MotorAutoPara

        Private _assortment As Integer
        Private _no As Integer

        Public ReadOnly Property Assortment As Integer
            Get
                Return _assortment
            End Get
        End Property
        Public ReadOnly Property No As Integer
            Get
                Return _no
            End Get
        End Property

        Public Sub New()

            _assortment = -1
            _no = -1

        End Sub

        Public Sub New(a As Integer, n As Integer)

            _assortment = a
            _no = n

        End Sub

    End Class

    ''' <summary>
    ''' Override record for a parameter when the series number is 3. Assort/No find the record.
    ''' Empty Name, Unit, IncreaseValue or DecimalPlaces strings leave the value taken earlier in
    ''' place.
    ''' </summary>
    Public Structure MotorAutoSetup_Rep
        Public Assort As Integer
        Public No As Integer
        Public Name As String
        Public IncreaseValue As String
        Public DecimalPlaces As String
        Public Unit As String
        Public input As String()

        ''' <summary>
        ''' Sets the -1 key and default texts. The registration loops call this, but then replace
        ''' the whole structure with the Array.Find result.
        ''' </summary>
        Public Sub Initialize()
            Assort = -1
            No = -1
            Name = ""
            ' IncreaseValue and DecimalPlaces are kept as strings and converted implicitly when
            ' assigned to Double and Integer locals, so a non-numeric text throws an
            ' InvalidCastException at that point.
            IncreaseValue = "1"
            DecimalPlaces = "0"
            Unit = ""
        End Sub
    End Structure

    Public Structure MotorAutoSetup_Series
        Public No As Integer
        Public Series As String

        Public Sub Initialize()
            No = -1
            Series = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Returns True only when the manager reports that every (Assortment, No) pair in
    ''' GLB_MotorAutoSetupParameter is present. It fetches the singleton itself, so it can be called
    ''' before InitMotorAutoSetup.
    ''' </summary>
    Public Function IsRequiredParameter() As Boolean

        dlgMotorAutoSetup = MotorAutoSetup.Model.MotorAutoSetupManager.Instance

        ' チェック処理用(アサートメント、No)配列を生成
        Dim list As New List(Of Tuple(Of Integer, Integer))()

        For i As Integer = 0 To GLB_MotorAutoSetupParameter.Count - 1
            list.Add(Tuple.Create(GLB_MotorAutoSetupParameter(i).Assortment, GLB_MotorAutoSetupParameter(i).No))
        Next

        ' 指定されたアサートメントとNoの組み合わせを持つ要素が全て含まれているかチェック
        Dim allCombinationsPresent As Boolean = dlgMotorAutoSetup.AreAllCombinationsPresent(list)

        If Not allCombinationsPresent Then
            Return False ' 必要なパラメータが全て存在しない
        End If

        Return True

    End Function

    ''' <summary>
    ''' Prepares the amp before opening the window: first the sampling cycle, then the identity and
    ''' CPU version data, then the connection state, and only then Start. All four steps use
    ''' ServoAmp, so InitMotorAutoSetup must already have run.
    ''' </summary>
    Public Sub StartMotorAutoSetup(status As MotorAutoSetup.Model.ServoAmp.ConnectionState)

        Call GetSamplinsSycle()
        Call SetAmpData()

        Call UpdateAmpState(status)

        dlgMotorAutoSetup.Start()

    End Sub

    Public Sub Activate()
        dlgMotorAutoSetup.Activate()
    End Sub

    Public Sub Close()
        dlgMotorAutoSetup.Close()
    End Sub

    Public Sub Hide()
        dlgMotorAutoSetup.Hide()
    End Sub

    ''' <summary>
    ''' Copies the current GLB_user_data values into the window every time it is called. The Static
    ''' IsActive flag stops a nested call, made while the manager's ConnectResume is still running,
    ''' from starting that resume and state update a second time. The flag is shared across all
    ''' calls and is cleared only after both steps return.
    ''' </summary>
    Public Sub ConnectResume()

        Static IsActive As Boolean = False

        UpdateParametersConnectResume()

        If Not IsActive Then
            IsActive = True

            dlgMotorAutoSetup.ConnectResume()
            UpdateAmpState(MotorAutoSetup.Model.ServoAmp.ConnectionState.Connected)

            IsActive = False
        End If

    End Sub

    Public Sub UpdateAmpState(status As MotorAutoSetup.Model.ServoAmp.ConnectionState)
        dlgMotorAutoSetup.ServoAmp.SetAmpStatus(status)
    End Sub

    ''' <summary>
    ''' Builds a new AmpData from the global series name, model name, serial number and CPU version
    ''' arrays, replacing any earlier one, so calling it again picks up changed globals. The lists
    ''' keep the order of GLB_CpuVer and GLB_CpuVerExt.
    ''' </summary>
    Private Sub SetAmpData()

        Dim CpuVerList As New List(Of MotorAutoSetup.Model.AmpData.CpuVer)
        Dim CpuVerExtList As New List(Of MotorAutoSetup.Model.AmpData.CpuVerExt)

        For i As Integer = 0 To GLB_CpuVer.Length() - 1
            Dim cpuver As MotorAutoSetup.Model.AmpData.CpuVer
            cpuver.Active = GLB_CpuVer(i).Active
            cpuver.Major = GLB_CpuVer(i).major
            cpuver.Minor = GLB_CpuVer(i).minor
            cpuver.Revision = GLB_CpuVer(i).revision
            CpuVerList.Add(cpuver)
        Next

        For i As Integer = 0 To GLB_CpuVerExt.Length() - 1
            Dim cpuverext As MotorAutoSetup.Model.AmpData.CpuVerExt
            cpuverext.Active = GLB_CpuVerExt(i).Active
            cpuverext.Version = GLB_CpuVerExt(i).Version
            cpuverext.Revision = GLB_CpuVerExt(i).Revision
            CpuVerExtList.Add(cpuverext)
        Next

        dlgMotorAutoSetup.ServoAmp.AmpData = New MotorAutoSetup.Model.AmpData(GLB_SeriesMei, GLB_KiSyuMei, GLB_SerialNo, CpuVerList, CpuVerExtList)

    End Sub

    Public Function GetAmpState() As MotorAutoSetup.Model.ServoAmp.ConnectionState

        Return dlgMotorAutoSetup.ServoAmp.GetAmpState()

    End Function

    ''' <summary>
    ''' Registers each listed parameter with the amp. For every series entry it works out name,
    ''' unit, step and decimal places, then compares entries 0, 1 and 2 to choose the kind. If 0=1
    ''' and 0=2, the parameter is registered as a plain parameter. If 0=1 but 0≠2, it gets type
    ''' None. If 0≠1 and 1=2, it gets B2. If only 0=2, it gets B3. If all three differ, it gets
    ''' Abnormal. Compere reads indexes 0 to 2, so the series loop must produce at least three
    ''' entries.
    ''' </summary>
    Private Sub AddMotorAutoSetupParametersConfigs()

        Dim InputTypes As MotorAutoSetup.Model.ParametersConfig.InputTypes = Nothing

        For i As Integer = 0 To GLB_MotorAutoSetupParameter.Count - 1
            With GLB_ParaMenu(GLB_MotorAutoSetupParameter(i).Assortment, GLB_MotorAutoSetupParameter(i).No)
                '基本パラメータのコンボボックス用
                Dim input As String()
                ' Only combo-type parameters pass their choice list; all other types pass Nothing
                ' and InputTypes.None.
                If .InputType = Para_InputType.Combo Then
                    InputTypes = MotorAutoSetup.Model.ParametersConfig.InputTypes.Combo
                    input = .Input
                Else
                    InputTypes = MotorAutoSetup.Model.ParametersConfig.InputTypes.None
                    input = Nothing
                End If
                ' The ParametersConfig uses the menu's own name and unit. The series-specific
                ' texts are gathered separately into partsList below. The current value comes from
                ' GLB_user_data at registration time.
                Dim ac As New MotorAutoSetup.Model.ParametersConfig(.assortment, .no, .Name, InputTypes, .Unit,
                                        CInt(GLB_user_data(.assortment, .no)), .max_data, .min_data, input, .IncreaseValue, .DecimalPlaces, .Attrib)
                Dim hw As Integer = GLB_MotorAutoSetupParameter(i).Assortment
                Dim hx As Integer = GLB_MotorAutoSetupParameter(i).No

                Dim name As String
                Dim unit As String
                Dim increasevalue As Double
                Dim decimalplaces As Integer
                Dim partsList As New List(Of MotorAutoSetup.Model.ConvertibleParameterParts)
                For j As Integer = 0 To GLB_MotorSeries_Count
                    'シリーズが全てのシリーズ(シリーズ指定なし)もしくは、指定されたシリーズ
                    If GLB_MotorSeries(j).Series = "" Or GLB_MotorSeries(j).Series = GLB_SeriesMei OrElse GLB_MasOtherPara_Count <= 0 Then
                        name = .Name
                        unit = .Unit
                        increasevalue = .IncreaseValue
                        decimalplaces = .DecimalPlaces
                    Else
                        Dim r As Glb0.Para = Array.Find(GLB_MasOtherPara, Function(p As Glb0.Para) p.assortment = hw And p.no = hx)
                        name = r.Name
                        unit = r.Unit
                        increasevalue = r.IncreaseValue
                        decimalplaces = r.DecimalPlaces
                    End If

                    '代替パラメータ
                    Select Case GLB_MotorSeries(j).No
                        ' Only series number 3 applies GLB_MotorRep overrides, and each field is
                        ' replaced only when its override text is not empty.
                        Case 3 'B2
                            Dim master As New ModMotorAutoSetup.MotorAutoSetup_Rep
                            Call master.Initialize()
                            master = Array.Find(Of ModMotorAutoSetup.MotorAutoSetup_Rep)(GLB_MotorRep, Function(p) p.Assort = hw And p.No = hx)
                            If master.Assort <> -1 Then
                                If master.Name <> "" Then name = master.Name
                                If master.Unit <> "" Then unit = master.Unit
                                If master.IncreaseValue <> "" Then increasevalue = master.IncreaseValue
                                If master.DecimalPlaces <> "" Then decimalplaces = master.DecimalPlaces
                            End If
                    End Select
                    partsList.Add(New MotorAutoSetup.Model.ConvertibleParameterParts With {
                                                .Name = name,
                                                .Unit = unit,
                                                .IncreaseValue = increasevalue,
                                                .DecimalPlaces = decimalplaces})

                Next

                '変換パラメーターの整合性チェック
                Dim [type] As New MotorAutoSetup.Model.ConvertibleParameter.ConvertibleType
                ' Example: entries 0 and 1 both "Gain/%/1" and entry 2 "Gain/%/0.1". Then 0=1 is
                ' true and 0=2 is false, so the type is None. If entry 2 were also "Gain/%/1", the
                ' parameter would be registered as plain and partsList discarded.
                If ModMotorAutoSetup.Compere(0, 1, partsList) Then

                    If ModMotorAutoSetup.Compere(0, 2, partsList) Then
                        'ラインパラメータ
                        dlgMotorAutoSetup.ServoAmp.Parameters.SetParameters(ac)
                        ' Continue For skips SetConvertibleParameter, so a plain parameter is
                        ' registered once through SetParameters and never as a convertible one.
                        Continue For
                    Else
                        [type] = MotorAutoSetup.Model.ConvertibleParameter.ConvertibleType.None
                    End If
                ElseIf ModMotorAutoSetup.Compere(1, 2, partsList) Then
                    [type] = MotorAutoSetup.Model.ConvertibleParameter.ConvertibleType.B2
                ElseIf ModMotorAutoSetup.Compere(0, 2, partsList) Then
                    [type] = MotorAutoSetup.Model.ConvertibleParameter.ConvertibleType.B3
                Else
                    [type] = MotorAutoSetup.Model.ConvertibleParameter.ConvertibleType.Abnormal
                End If

                '変換パラメーター設定
                dlgMotorAutoSetup.ServoAmp.Parameters.SetConvertibleParameter(ac, partsList, [type])

            End With
        Next
    End Sub

    ''' <summary>
    ''' Fills every registered parameter from GLB_user_data and does not query the drive, so it
    ''' shows whatever the table last held. Nothing entries in the list are skipped.
    ''' </summary>
    Private Sub UpdateParametersConnectResume()

        Dim allParameter As List(Of MotorAutoSetup.Model.ParametersConfig) = dlgMotorAutoSetup.ServoAmp.Parameters.GetAllParameter()

        For Each item In allParameter
            If (item IsNot Nothing) Then
                dlgMotorAutoSetup.ServoAmp.Parameters.SetValue(item.Assort, item.No, GLB_user_data(item.Assort, item.No))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Two entries count as equal when Name, Unit and IncreaseValue all match; DecimalPlaces is not
    ''' compared. The arguments are untyped, so the indexing and member access resolve at run time.
    ''' </summary>
    Public Function Compere(a, b, partsList) As Boolean
        If (partsList(a).Name = partsList(b).Name And partsList(a).Unit = partsList(b).Unit And partsList(a).IncreaseValue = partsList(b).IncreaseValue) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ReadParameters() As Func(Of MotorAutoSetup.Model.Parameters, Boolean)
        Return AddressOf ReadParameters_Sub
    End Function

    ''' <summary>
    ''' Reads all of the window's parameters from the drive in two batches, then copies the results
    ''' from GLB_user_data into p. An empty list returns False. If either batch fails, it returns
    ''' False before any SetValue, and a failed user batch skips the system batch.
    ''' </summary>
    Public Function ReadParameters_Sub(p As MotorAutoSetup.Model.Parameters) As Boolean
        ReadParameters_Sub = False

        Dim AllParam As List(Of MotorAutoSetup.Model.ParametersConfig) = p.GetAllParameter()

        If AllParam.Count > 0 Then
            ' Both arrays are sized for the whole list and trimmed to their used length after the
            ' split, so neither needs to grow during the loop.
            Dim User_Paras_Moas(AllParam.Count() - 1) As Glb0.Para
            Dim Sys_Paras_Moas(AllParam.Count() - 1) As Glb0.Para
            Dim User_No As Integer = 0
            Dim Sys_No As Integer = 0

            For Each item In AllParam
                If (item IsNot Nothing) Then

                    ' Assortments up to 15 go in the user batch (second argument 0) and all higher
                    ' ones go in the system batch (argument 1). MakeArrayParams splits differently
                    ' and treats only 16 to 31 as system.
                    If item.Assort <= 15 Then
                        'ユーザーパラメータ
                        User_Paras_Moas(User_No).assortment = item.Assort
                        User_Paras_Moas(User_No).no = item.No
                        User_No += 1
                    Else
                        'システムパラメータ
                        Sys_Paras_Moas(Sys_No).assortment = item.Assort
                        Sys_Paras_Moas(Sys_No).no = item.No
                        Sys_No += 1
                    End If
                End If
            Next

            If User_No <> 0 Then
                ReDim Preserve User_Paras_Moas(User_No - 1)
                If Not msd_cmd.MSD_RecvParasForMoas(User_Paras_Moas, 0) Then
                    Exit Function
                End If
            End If

            If Sys_No <> 0 Then
                ReDim Preserve Sys_Paras_Moas(Sys_No - 1)
                If Not msd_cmd.MSD_RecvParasForMoas(Sys_Paras_Moas, 1) Then
                    Exit Function
                End If
            End If

            For Each item In AllParam
                If (item IsNot Nothing) Then
                    p.SetValue(item.Assort, item.No, GLB_user_data(item.Assort, item.No))
                End If
            Next

            ReadParameters_Sub = True

        End If

    End Function

    ''' <summary>
    ''' Receives every parameter listed in GLB_MotorAutoSetupParameter, whether or not it is
    ''' registered with the window, and returns False on the first failed batch. An empty list
    ''' leaves both arrays Nothing, so no call is made and the result is True.
    ''' </summary>
    Public Function RcvMoasData() As Boolean
        Dim ret As Boolean = False

        Dim User_Paras_Moas As Glb0.Para() = Nothing
        Dim Sys_Paras_Moas As Glb0.Para() = Nothing

        Call MakeArrayParams(User_Paras_Moas, Sys_Paras_Moas)

        If User_Paras_Moas IsNot Nothing Then
            If Not msd_cmd.MSD_RecvParasForMoas(User_Paras_Moas, 0) Then

                Exit Function
            End If
        End If

        If Sys_Paras_Moas IsNot Nothing Then
            If Not msd_cmd.MSD_RecvParasForMoas(Sys_Paras_Moas, 1) Then

                Exit Function
            End If
        End If
        ret = True

        Return ret
    End Function

    Public Function ReadParameter() As Func(Of MotorAutoSetup.Model.ParametersConfig, Boolean)
        Return AddressOf ReadParameter_Sub
    End Function
    ''' <summary>
    ''' Reads one parameter. p.Value is updated only when the receive succeeds, so on failure the
    ''' window keeps its old value.
    ''' </summary>
    Public Function ReadParameter_Sub(p As MotorAutoSetup.Model.ParametersConfig) As Boolean

        ReadParameter_Sub = False

        If MSDA_cmd.MSDA_RecvOneParaForSelretia(p.Assort, p.No) Then

            p.Value = GLB_user_data(p.Assort, p.No)
            ReadParameter_Sub = True

        End If

    End Function


    Public Function SendParameters() As Func(Of MotorAutoSetup.Model.Parameters, Boolean)
        Return AddressOf SendParameters_Sub
    End Function

    ''' <summary>
    ''' Sends all the window's parameters in the same user/system split as ReadParameters_Sub. Each
    ''' value is written into GLB_user_data before any transmission, so the table holds the new
    ''' values even when a send fails and the function returns False. An empty list returns False.
    ''' </summary>
    Public Function SendParameters_Sub(p As MotorAutoSetup.Model.Parameters) As Boolean
        SendParameters_Sub = False

        Dim AllParam As List(Of MotorAutoSetup.Model.ParametersConfig) = p.GetAllParameter()

        If AllParam.Count > 0 Then
            Dim User_Paras_Moas(AllParam.Count() - 1) As Glb0.Para
            Dim Sys_Paras_Moas(AllParam.Count() - 1) As Glb0.Para
            Dim User_No As Integer = 0
            Dim Sys_No As Integer = 0

            For Each item In AllParam
                If (item IsNot Nothing) Then
                    GLB_user_data(item.Assort, item.No) = item.Value
                    If item.Assort <= 15 Then
                        'ユーザーパラメータ
                        User_Paras_Moas(User_No).assortment = item.Assort
                        User_Paras_Moas(User_No).no = item.No
                        User_No += 1
                    Else
                        'システムパラメータ
                        Sys_Paras_Moas(Sys_No).assortment = item.Assort
                        Sys_Paras_Moas(Sys_No).no = item.No
                        Sys_No += 1
                    End If
                End If
            Next

            If User_No <> 0 Then
                ReDim Preserve User_Paras_Moas(User_No - 1)
                If Not msd_cmd.MSD_SendParasForMoas(User_Paras_Moas, 0) Then
                    Exit Function
                End If
            End If

            If Sys_No <> 0 Then
                ReDim Preserve Sys_Paras_Moas(Sys_No - 1)
                If Not msd_cmd.MSD_SendParasForMoas(Sys_Paras_Moas, 1) Then
                    Exit Function
                End If
            End If

            SendParameters_Sub = True

        End If
    End Function

    ''' <summary>
    ''' Fills both ByRef arrays from GLB_MotorAutoSetupParameter, trimmed to their used length, and
    ''' sets either one to Nothing when it receives no entries. With an empty list, parameterCount
    ''' is -1, the arrays start empty and both end up Nothing.
    ''' </summary>
    Private Sub MakeArrayParams(ByRef User_Paras_Moas As Glb0.Para(), ByRef Sys_Paras_Moas As Glb0.Para())
        Dim parameterCount As Integer = GLB_MotorAutoSetupParameter.Count - 1
        Dim User_No As Integer = 0
        Dim Sys_No As Integer = 0
        ReDim User_Paras_Moas(parameterCount)
        ReDim Sys_Paras_Moas(parameterCount)

        For i As Integer = 0 To parameterCount
            ' Assortments 16 to 31 are system parameters. Everything else, including values above
            ' 31, goes in the user/motor array.
            If 16 <= GLB_MotorAutoSetupParameter(i).Assortment AndAlso GLB_MotorAutoSetupParameter(i).Assortment <= 31 Then
                'システムパラメータ
                Sys_Paras_Moas(Sys_No).assortment = GLB_MotorAutoSetupParameter(i).Assortment
                Sys_Paras_Moas(Sys_No).no = GLB_MotorAutoSetupParameter(i).No
                Sys_No += 1
            Else
                'ユーザー、モータパラメータ
                User_Paras_Moas(User_No).assortment = GLB_MotorAutoSetupParameter(i).Assortment
                User_Paras_Moas(User_No).no = GLB_MotorAutoSetupParameter(i).No
                User_No += 1
            End If
        Next i
        'ユーザー、モータ数の設定
        If User_No <> 0 Then
            ReDim Preserve User_Paras_Moas(User_No - 1)
        Else
            User_Paras_Moas = Nothing
        End If
        'システムパラメータ数の設定
        If Sys_No <> 0 Then
            ReDim Preserve Sys_Paras_Moas(Sys_No - 1)
        Else
            Sys_Paras_Moas = Nothing
        End If
    End Sub

    Public Function SendParameter() As Func(Of MotorAutoSetup.Model.ParametersConfig, Boolean)
        Return AddressOf SendParameter_Sub
    End Function

    ''' <summary>
    ''' The value goes into GLB_user_data first because the single-parameter send takes only the key
    ''' and transmits from that table. The table keeps the new value even if the send fails.
    ''' </summary>
    Public Function SendParameter_Sub(p As MotorAutoSetup.Model.ParametersConfig) As Boolean

        SendParameter_Sub = False

        GLB_user_data(p.Assort, p.No) = p.Value

        If MSDA_cmd.MSDA_SendOneParaForSelretia(p.Assort, p.No) Then

            SendParameter_Sub = True

        End If
    End Function

    Public Function WriteParameters() As Func(Of MotorAutoSetup.Model.DifferenceParameters, Boolean)
        Return AddressOf WriteParameters_Sub
    End Function

    ''' <summary>
    ''' Writes the drive's parameters to EEPROM while access is locked with id &amp;H10. Unlock
    ''' follows on both success and failure, because nothing returns between lock and unlock. Only a
    ''' successful write records the checkpoint and clears the difference list, so after a failure
    ''' the manager still has the pending changes.
    ''' </summary>
    Public Function WriteParameters_Sub(p As MotorAutoSetup.Model.DifferenceParameters) As Boolean
        WriteParameters_Sub = False
        'EEPｱｸｾｽ禁止
        Dim lid As Short = &H10
        Call com.COM_Lock(lid)
        Call Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP").ToString)

        Dim bret As Boolean = MSDA_cmd.t_MSDA_eeprom()

        If bret Then
            Call Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP").ToString)
            Call FrmEEP.CheckPoint("/強制設定/USER", True)
            p.EepDifferenceParameterList.Clear()
        End If

        'EEPｱｸｾｽ許可
        lid = &H10
        Call com.COM_UnLock(lid)
        WriteParameters_Sub = bret
    End Function

    Public Function StartWaveGraphic() As Func(Of MotorAutoSetup.Model.WaveGraphics, Boolean)
        Return AddressOf StartWaveGraphic_Sub
    End Function

    ''' <summary>
    ''' Runs three steps in order: write 2 to parameter (18,0), configure the measurement, then
    ''' start it. Any failure stops the later steps and returns False. Only a failure of the first
    ''' send sets ErrorCode to &amp;HFF.
    ''' </summary>
    Public Function StartWaveGraphic_Sub(wg As MotorAutoSetup.Model.WaveGraphics) As Boolean

        StartWaveGraphic_Sub = False

        ' 波形発一時停止
        GLB_user_data(18, 0) = 2
        If Not MSDA_cmd.MSDA_SendOneParaForSelretia(18, 0) Then
            wg.ErrorCode = CByte(&HFF)
            Exit Function
        End If

        '測定ポジション、データポイント数設定
        If Not MSDA_cmd.MSDA_SetMASWaveData(wg) Then
            Exit Function
        End If

        '測定開始
        If Not MSDA_cmd.MSDA_StartMASWaveGraphic(wg) Then
            Exit Function
        End If
        StartWaveGraphic_Sub = True

    End Function


    Public Function GetWaveGraphicData() As Func(Of MotorAutoSetup.Model.WaveGraphics, Boolean)
        Return AddressOf GetWaveGraphicData_Sub
    End Function

    ''' <summary>
    ''' Called repeatedly to fetch waveform blocks. The Static Byte counter is shared by every call
    ''' and rises only after a successful transfer; a failed one returns False and the same block is
    ''' requested again. After 32 blocks, status Waiting switches to Requesting and the counter
    ''' restarts, and after 32 more blocks Requesting switches to Compleated. A full run from 0 in
    ''' Waiting therefore takes 64 successful calls.
    ''' </summary>
    Public Function GetWaveGraphicData_Sub(wg As MotorAutoSetup.Model.WaveGraphics) As Boolean
        GetWaveGraphicData_Sub = False
        Static recvblock As Byte = 0

        If MSDA_cmd.MSDA_TransMASGraph(wg, recvblock) Then
            recvblock = recvblock + 1

            If recvblock = 32 Then
                If wg.NowStatus() = MotorAutoSetup.Model.WaveGraphics.Status.Waiting Then
                    recvblock = 0
                    wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Requesting
                Else
                    If wg.NowStatus() = MotorAutoSetup.Model.WaveGraphics.Status.Requesting Then
                        recvblock = 0
                        wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Compleated
                    End If
                End If


            End If

            GetWaveGraphicData_Sub = True
        End If
    End Function

    Public Function ExeLinearAutoSetup() As Func(Of MotorAutoSetup.Model.LinearAutoSetupData, Boolean)
        Return AddressOf ExeLinearAutoSetup_Sub
    End Function

    ''' <summary>
    ''' Sets the enable bit in (18,44), runs the drive's linear auto-setup, then clears the bit. Any
    ''' failing step stops the sequence, fills the error data and returns False.
    ''' </summary>
    Public Function ExeLinearAutoSetup_Sub(linearAutoSetup As MotorAutoSetup.Model.LinearAutoSetupData) As Boolean
        ExeLinearAutoSetup_Sub = False

        If Not SetFuncEnable(True) Then
            SetLinearAutoSetupErrorCode(linearAutoSetup)
            Exit Function
        End If

        If Not MSDA_cmd.MSDA_LinearAutoSetup(linearAutoSetup) Then
            SetLinearAutoSetupErrorCode(linearAutoSetup)
            Exit Function
        End If

        If Not SetFuncEnable(False) Then
            SetLinearAutoSetupErrorCode(linearAutoSetup)
            Exit Function
        End If

        ExeLinearAutoSetup_Sub = True

    End Function

    ''' <summary>
    ''' When t_COM_Err(&amp;H80) returns False, hands the setup data an 18-byte array (indexes 0 to
    ''' 17) whose byte 16 is &amp;HFF and whose other bytes are 0. No value is ever assigned to the
    ''' function result.
    ''' </summary>
    Private Function SetLinearAutoSetupErrorCode(linearAutoSetup As MotorAutoSetup.Model.LinearAutoSetupData) As Boolean

        Const lid_ErrorStatus As Byte = &H80

        If Not com.t_COM_Err(lid_ErrorStatus) Then

            Dim errorData As Byte() = New Byte(17) {}
            errorData(16) = &HFF
            linearAutoSetup.SetRecvData(errorData)

        End If

    End Function

    ''' <summary>
    ''' Changes only bit 6, keeping the other bits just read. Example: read &amp;H05, set gives
    ''' &amp;H45; read &amp;H47, clear gives &amp;H07. It returns False if the read or the send
    ''' fails, and a failed read leaves GLB_user_data unchanged.
    ''' </summary>
    Private Function SetFuncEnable(setFlg As Boolean) As Boolean
        SetFuncEnable = False

        ' Parameter (18,44) is read from the drive before the bit is changed, and the changed value
        ' is sent afterwards.
        If Not MSDA_cmd.MSDA_RecvOneParaForSelretia(18, 44) Then
            Exit Function
        End If

        '制御関数リアルタイム変更許可フラグ設定
        Dim setValue As Integer = GLB_user_data(18, 44)
        Dim BITData As Integer = BitA6_Single
        If setFlg Then
            setValue = setValue Or BITData
        Else
            setValue = setValue And Not BITData
        End If
        GLB_user_data(18, 44) = setValue
        If Not MSDA_cmd.MSDA_SendOneParaForSelretia(18, 44) Then
            Exit Function
        End If

        SetFuncEnable = True

    End Function

    Public Function GetPNVoltage() As Func(Of MotorAutoSetup.Model.FFTParameter, Boolean)
        Return AddressOf GetPNVoltage_Sub
    End Function

    Public Function GetPNVoltage_Sub(fftParameter As MotorAutoSetup.Model.FFTParameter) As Boolean
        GetPNVoltage_Sub = False

        '母線電圧読込み
        If Not MSDA_cmd.MSDA_MonitorForMoas(fftParameter) Then
            Exit Function
        End If

        GetPNVoltage_Sub = True
    End Function

    Public Function StartFFT() As Func(Of MotorAutoSetup.Model.FFTParameter, Boolean)
        Return AddressOf StartFFT_Sub
    End Function

    Public Function StartFFT_Sub(fftParameter As MotorAutoSetup.Model.FFTParameter) As Boolean
        StartFFT_Sub = False

        'ホワイトノイズ印加開始
        If Not MSDA_cmd.MSDA_ApplyingWhiteNoise(fftParameter) Then
            Exit Function
        End If

        StartFFT_Sub = True
    End Function

    Public Function GetFFTData() As Func(Of MotorAutoSetup.Model.FFTParameter, Boolean)
        Return AddressOf GetFFTData_Sub
    End Function

    Public Function GetFFTData_Sub(fftParameter As MotorAutoSetup.Model.FFTParameter) As Boolean
        GetFFTData_Sub = False
        ' The counter is Static and persists across calls; it returns to 0 when a transfer
        ' completes, and when a new measurement starts with no data yet (a transfer that was
        ' aborted or cancelled partway leaves it where it stopped).
        Static recvblock As Integer = 0
        ' An empty data list marks a new measurement, so the counter restarts at block 0 even if
        ' an earlier run stopped partway.
        If fftParameter.FFTdatas.Count = 0 Then recvblock = 0

        ' The transfer call runs before the Aborted test, so one block is still exchanged on an
        ' aborted run. An aborted run returns False.
        If MSDA_cmd.MSDA_TransmittingFFTdata(fftParameter, recvblock) AndAlso fftParameter.NowStatus() <> MotorAutoSetup.Model.FFTParameter.Status.Aborted Then
            If fftParameter.NowStatus() = MotorAutoSetup.Model.FFTParameter.Status.Requested Then
                'ブロック受信済み → 次のブロック
                recvblock = recvblock + 1
            End If

            ' "/" is floating-point division. Example: DataNum 1024 completes after 16 blocks,
            ' while DataNum 100 gives 1.5625 and completes at block 2.
            If recvblock >= (fftParameter.DataNum / 64) Then
                'データ受信完了
                fftParameter.NowStatus() = MotorAutoSetup.Model.FFTParameter.Status.Compleated
                recvblock = 0
            End If

            GetFFTData_Sub = True
        End If
    End Function

    Public Function ExecFFT() As Func(Of MotorAutoSetup.Model.FFTParameter, Boolean)
        Return AddressOf ExecFFT_Sub
    End Function

    ''' <summary>
    ''' Builds Bode data from the collected samples. Steps: store the raw samples, split them into
    ''' two series with FFT_BunRi, scale each series to physical units, convert both with FFT_EnZan,
    ''' then compute amplitude ratio and phase. Every array has upper bound DataNum, so it holds
    ''' DataNum+1 elements.
    ''' </summary>
    Public Function ExecFFT_Sub(fftParameter As MotorAutoSetup.Model.FFTParameter) As Boolean
        ExecFFT_Sub = False

        'FFT演算実行
        Dim out_f(fftParameter.DataNum()) As Double
        Dim out_d(fftParameter.DataNum()) As Double
        Dim inp_i(fftParameter.DataNum()) As Short
        Dim APh1(fftParameter.DataNum()) As Double
        Dim APhu1(fftParameter.DataNum()) As Double
        Dim APn(fftParameter.DataNum()) As Double
        Dim APhn(fftParameter.DataNum()) As Double

        '初期化
        fftParameter.DataInit(GLB_FftTuningInformation(0).Value)

        'FFTデータ格納
        For Each fftdata In fftParameter.FFTdatas
            ' FFT indexes start at 1, so index k fills slot k-1. An Index of 0 or above DataNum+1
            ' throws an IndexOutOfRangeException.
            inp_i(fftdata.Index() - 1) = CShort(fftdata.Data)
        Next

        'FFT変換
        Void = FFT_BunRi(out_f, out_d, inp_i, fftParameter.Amplitude(), fftParameter.Offset(), fftParameter.DataNum())
        Dim PWMmax As Integer = fftParameter.GetPwmMax()
        ' Example: GLB_user_data(9,6) = 2800 gives pnVoltage 280. A raw out_d of 1000 then becomes
        ' 140 when GLB_user_data(9,0) is 3, and about 198 otherwise because of the extra √2
        ' factor.
        Dim pnVoltage As Double = GLB_user_data(9, 6) / 10
        Dim KiSyu As Double = GLB_user_data(9, 0)

        For i As Integer = 0 To fftParameter.DataNum() - 1
            ' The unscaled value is saved before the scaling below changes out_d. Because the
            ' division is Double, a PWMmax of 0 gives Infinity or NaN instead of an exception.
            fftParameter.OriginalOutput(i) = out_d(i)
            out_f(i) = out_f(i) * fftParameter.PNvoltage / PWMmax
            If KiSyu = 3 Then
                out_d(i) = out_d(i) * pnVoltage / 2000
            Else
                out_d(i) = out_d(i) * pnVoltage * System.Math.Sqrt(2) / 2000
            End If
        Next

        'FFTを複素数に変換
        Void = FFT_EnZan(APh1, APhu1, out_f, fftParameter.DataNum())
        Void = FFT_EnZan(APn, APhn, out_d, fftParameter.DataNum())

        '入出力データ格納
        For i As Integer = 0 To fftParameter.DataNum() - 1
            fftParameter.SetInputOutputData(i, APhu1(i), APhn(i))
        Next

        'ボード線図データ作成
        Void = FFT_ShinPuku(fftParameter.DiffAmplitude, APh1, APhu1, APn, APhn, 1, fftParameter.DataNum())
        Void = FFT_ISou(fftParameter.DiffPhase, APh1, APhu1, APn, APhn, 1, fftParameter.DataNum())

        ExecFFT_Sub = True
    End Function

    ''' <summary>
    ''' Returns False before InitMotorAutoSetup has set the manager field, so callers can ask at any
    ''' time.
    ''' </summary>
    Public Function IsWindowVisible() As Boolean

        If dlgMotorAutoSetup Is Nothing Then
            Return False
        Else
            Return dlgMotorAutoSetup.IsWindowVisible
        End If

    End Function

    Public Function IsWindowActive() As Boolean

        If dlgMotorAutoSetup Is Nothing Then
            Return False
        Else
            Return dlgMotorAutoSetup.IsWindowActive
        End If

    End Function

    ''' <summary>
    ''' Reads the drive's sampling cycle and divides it by 10^9 into GLB_SampleUnit. A failed read
    ''' or a non-positive value uses GLB_SampleCyclDef. Multiplying by 10^9 on the last line returns
    ''' the raw value: cyc 62500 gives 6.25E-05 and then 62500 again.
    ''' </summary>
    Private Sub GetSamplinsSycle()

        Dim cyc As Integer
        If MSDA6_cmd.MSDA6_GetSamplingCycle(cyc) Then
            If cyc > 0 Then
                GLB_SampleUnit = cyc / 10 ^ 9
            Else
                GLB_SampleUnit = GLB_SampleCyclDef
            End If
        Else
            GLB_SampleUnit = GLB_SampleCyclDef
        End If
        dlgMotorAutoSetup.ServoAmp.MinimumSamplingCycle = GLB_SampleUnit * 10 ^ 9

    End Sub

    Public Function GetDifferenceParameters() As Func(Of MotorAutoSetup.Model.DifferenceParameters, Boolean)
        Return AddressOf GetDifferenceParameters_Sub
    End Function

    ''' <summary>
    ''' Scans assortments 0 to &amp;HF and numbers 0 to &amp;HFF for values that differ from the
    ''' saved ones for axis GLB_axis_no. Differing entries not excluded by attribute &amp;H180 are
    ''' reported to the manager, with the old value as SettingValue and the current one as the
    ''' value. It returns True only when the difference list is not empty after the scan.
    ''' </summary>
    Public Function GetDifferenceParameters_Sub(diffParams As MotorAutoSetup.Model.DifferenceParameters) As Boolean
        GetDifferenceParameters_Sub = False

        '【処理概要】
        'ユーザパラメータ変更がEEP設定が必要な項目(時定数、Lp1過渡時DF値)から指定されているかを調べ、変更されていればモーラテに通知するList作成

        '初期化
        Dim no As Integer
        Dim no_max As Integer = &HFF
        Dim InputType As New MotorAutoSetup.Model.ParametersConfig.InputTypes
        diffParams.EepDifferenceParameterList.Clear()

        '変更値読み込み
        For num As Integer = 0 To &HF

            For no = 0 To no_max
                If Not (GLB_user_data(num, no) = GLB_PrevUserData(GLB_axis_no, num, no)) Then
                    'Noチェック
                    If Not pmt_Renamed.PMT_ChkAtr(num, no, &H180S) Then
                        With GLB_ParaMenu(num, no)

                            'パラメータ設定準備
                            Dim input As String()
                            If .InputType = Para_InputType.Combo Then
                                InputType = MotorAutoSetup.Model.ParametersConfig.InputTypes.Combo
                                input = .Input
                            Else
                                InputType = MotorAutoSetup.Model.ParametersConfig.InputTypes.None
                                input = Nothing
                            End If

                            Dim name As String = String.Empty
                            Dim unit As String = String.Empty

                            Dim hw As Integer = num
                            Dim hx As Integer = no

                            Dim increasevalue As Double
                            Dim decimalplaces As Integer
                            Dim partsList As New List(Of MotorAutoSetup.Model.ConvertibleParameterParts)
                            ' The texts after this loop are those of the last series entry,
                            ' because every pass overwrites name, unit, increasevalue and
                            ' decimalplaces.
                            For j As Integer = 0 To GLB_MotorSeries_Count
                                'シリーズが全てのシリーズ(シリーズ指定なし)もしくは、指定されたシリーズ
                                If GLB_MotorSeries(j).Series = "" Or GLB_MotorSeries(j).Series = GLB_SeriesMei OrElse GLB_MasOtherPara_Count <= 0 Then
                                    name = .Name
                                    unit = .Unit
                                    increasevalue = .IncreaseValue
                                    decimalplaces = .DecimalPlaces
                                Else
                                    Dim r As Glb0.Para = Array.Find(GLB_MasOtherPara, Function(p As Glb0.Para) p.assortment = hw And p.no = hx)
                                    name = r.Name
                                    unit = r.Unit
                                    increasevalue = r.IncreaseValue
                                    decimalplaces = r.DecimalPlaces
                                End If

                                '代替パラメータ
                                Select Case GLB_MotorSeries(j).No
                                    Case 3 'B2
                                        Dim master As New ModMotorAutoSetup.MotorAutoSetup_Rep
                                        Call master.Initialize()
                                        master = Array.Find(Of ModMotorAutoSetup.MotorAutoSetup_Rep)(GLB_MotorRep, Function(p) p.Assort = hw And p.No = hx)
                                        If master.Assort <> -1 Then
                                            If master.Name <> "" Then name = master.Name
                                            If master.Unit <> "" Then unit = master.Unit
                                            If master.IncreaseValue <> "" Then increasevalue = master.IncreaseValue
                                            If master.DecimalPlaces <> "" Then decimalplaces = master.DecimalPlaces
                                        End If
                                End Select
                            Next

                            ' パラメータ設定準備完了
                            Dim ac As New MotorAutoSetup.Model.ParametersConfig(.assortment, .no, name, InputType, unit,
                                        CInt(GLB_user_data(.assortment, .no)), .max_data, .min_data, input, increasevalue, decimalplaces, .Attrib)
                            ac.SettingValue = GLB_PrevUserData(GLB_axis_no, num, no)

                            '「パラメータ変更情報管理管外」に通知情報を渡す
                            diffParams.SetParameters(ac)

                            'モーラテ/再起動フラグ設定
                            If pmt_Renamed.PMT_ChkAtr(num, no, &H10S) Then
                                ' RebootFlag is only ever set here, never cleared. A True left
                                ' from an earlier call stays True even when no reported parameter
                                ' has attribute &H10.
                                diffParams.RebootFlag = True
                            End If

                        End With
                    End If
                End If
            Next

        Next

        If (0 < diffParams.EepDifferenceParameterList.Count()) Then
            GetDifferenceParameters_Sub = True
        End If

    End Function

    Public Function IsValidBlockOpeFunc() As Func(Of Boolean)
        Return AddressOf IsValidBlockOpeFunc_Sub
    End Function

    ''' <summary>
    ''' Returns True only when MSDA_ExtStatus succeeds, reports no error and returns a non-zero
    ''' status; any other outcome gives False.
    ''' </summary>
    Public Function IsValidBlockOpeFunc_Sub() As Boolean
        IsValidBlockOpeFunc_Sub = True

        Dim kind As Integer = 2
        Dim index As Integer = 1
        Dim isError As Boolean
        Dim status As Byte
        Dim ret As Boolean = MSDA_cmd.MSDA_ExtStatus(kind, index, isError, status)

        If Not ret Then
            IsValidBlockOpeFunc_Sub = False
        ElseIf isError Then
            IsValidBlockOpeFunc_Sub = False
        ElseIf status = 0 Then
            IsValidBlockOpeFunc_Sub = False
        End If

    End Function
End Module
End Namespace
