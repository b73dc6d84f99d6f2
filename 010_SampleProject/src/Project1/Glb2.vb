Namespace Project1
Module Glb2
    Public GGD As Grp.GrpDat
    ''' <summary>
    ''' HaikeiCmbTyp members take the values 0 to 6 in order; HaikeiButtonTyp and MonitorCmbTyp each
    ''' have only 0.
    ''' </summary>
    Public Enum HaikeiCmbTyp As Integer
        TriggerPlace
        SingleTrigger
        TriggerCondition
        Filter
        Slope
        Smoothing
        Averaging
    End Enum
    Public Enum HaikeiButtonTyp As Integer
        Omakase
    End Enum
    Public Enum MonitorCmbTyp As Integer
        Speed
    End Enum
    ''' <summary>
    ''' These tables share GLB_PopCmb's 11 by 101 shape (0 to 10, 0 to 100). The enum values above
    ''' lie inside the first range.
    ''' </summary>
    Public GLB_HakeiCmb(10, 100) As GlbPop.TypCmbDat
    Public GLB_HakeiButton(10, 100) As GlbPop.TypCmbDat

    Public GLB_MonitorCmb(10, 100) As GlbPop.TypCmbDat
    ''' <summary>
    ''' Covers 0 to 100, the same range as GLB_MonitorCmb's second index.
    ''' </summary>
    Public GLB_MonitorCmbEnable(100) As Boolean

    Public Structure TypParaHantei
        Dim assortment As String
        Dim no As String
        Dim Value As Double
    End Structure
    Public GLB_AbsoluteEncorderHantei(10) As TypParaHantei
    Public Structure TypParaAdjustment
        ''---------------------------------------------------
        ''Item6  調整機能　種類,番号,備考
        Dim assortment As String
        Dim no As String
        Dim Tab As String
    End Structure
    'ItemN5 自動ゲイン調整
    Public Structure TypParaAutoGainMinMax
        Dim Minimum As String
        Dim Maximum As String
        Dim Item As String
    End Structure

    ''' <summary>
    ''' Sizes by upper bound: 9 adjustment entries, 2 auto-gain entries and a single start-point
    ''' entry. GLB_AbsoluteEncorderHantei above has 11 entries.
    ''' </summary>
    Public GLB_AnalogInputAdjustment(8) As TypParaAdjustment
    Public GLB_ParaAutoGainMinMax(1) As TypParaAutoGainMinMax
    Public GLB_StartPointSearch(0) As TypParaHantei

End Module
End Namespace
