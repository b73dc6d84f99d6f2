Option Strict Off
Option Explicit On


Namespace Project1
Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form

    '''=============================================================================
    ''' <summary>アンプモニタ項目の名称・単位・サイズ等を設定する</summary>
    ''' <remarks></remarks>
    '''=============================================================================
    Public Sub SetGLB_Amplifier()
        ' Fills the table in one pass over indexes 0 to 55. For each index the Select first writes
        ' fixed values taken from resources, and then SetGLB_AmplifierFromScaleSelection may
        ' overwrite some of them from the scale table. The result is that an index keeps resource
        ' text only where the table has no row for it. RcvMonitorData later writes Value into
        ' these same slots by index, so the index order here must match the order of values in the
        ' monitor reply.
        Dim setNo As Integer
        ' ReDim without Preserve clears every entry, so values read earlier are lost. The loop
        ' below fills indexes 0 to 55.
        ReDim GLB_Amplifier(56)
        ' Each entry's No equals its array index. RcvMonitorData writes that same index into No
        ' again on every successful read, so both places must keep one numbering.
        For setNo = 0 To 55
            GLB_Amplifier(setNo).No = setNo
            ' Only entries 0 to 41 get names from resources. Entries 42 to 55 get only No here.
            ' They take Name, Unit, Size and Scale from the scale selection table when it reaches
            ' that far, and otherwise keep the cleared defaults.
            Select Case setNo
                ' Every case below sets Code and InSideName to empty text, Scale to 1 and Reset to
                ' 0. The cases differ only in Name, Unit, Size, HighLow and, for this entry alone,
                ' Value. Entries 0 to 25 get Size 4 and HighLow "H".
                Case 0
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_ModeNo_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_ModeNo_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    ' The control mode entry is the only one given a starting value; all others
                    ' start at 0.
                    GLB_Amplifier(setNo).Value = GLB_MonCtrlMode
                    ' Scale starts at 1 for every resource-defined entry. Only a matching row in
                    ' GLB_ScaleSelection gives it another value.
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 1
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PinVoltage14_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PinVoltage14_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    ' Starting values only: each successful RcvMonitorData call overwrites Value
                    ' for all of entries 0 to 55 with the raw bytes it receives.
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 2
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PinVoltage16_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PinVoltage16_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 3
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PinVoltage18_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PinVoltage18_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 4
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_EtcVoltage_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_EtcVoltage_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 5
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_EtcTemperature_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_EtcTemperature_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 6
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PulseCommandment_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PulseCommandment_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 7
                    ' Name is two resource strings joined: a shared prefix key followed by a
                    ' per-entry key. Entries 7 to 11 share the PulseEnkoda prefix, while their
                    ' Unit comes from the per-entry key alone. Changing the prefix resource
                    ' renames all five entries at once.
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PulseEnkoda").ToString _
                        & rm.GetString("FrmMonitor_FrmMonitor_PulseEnkodaSum_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PulseEnkodaSum_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 8
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PulseEnkoda").ToString _
                        & rm.GetString("FrmMonitor_FrmMonitor_PulseEnkodaDeviation_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PulseEnkodaDeviation_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 9
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PulseEnkoda").ToString _
                        & rm.GetString("FrmMonitor_FrmMonitor_PulseEnkodaSingleRotationData_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PulseEnkodaSingleRotationData_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 10
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PulseEnkoda").ToString _
                        & rm.GetString("FrmMonitor_FrmMonitor_PulseEnkodaMultiRotationData_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PulseEnkodaMultiRotationData_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 11
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PulseEnkoda").ToString _
                        & rm.GetString("FrmMonitor_FrmMonitor_PulseEnkodaStatus_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PulseEnkodaStatus_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 12
                    ' Entries 12 to 15 build their names the same way as 7 to 11, with the shared
                    ' PulseOutSide prefix in front of each per-entry name.
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PulseOutSide").ToString _
                        & rm.GetString("FrmMonitor_FrmMonitor_PulseOutSideSum_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PulseOutSideSum_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 13
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PulseOutSide").ToString _
                        & rm.GetString("FrmMonitor_FrmMonitor_PulseOutSideDeviation_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PulseOutSideDeviation_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 14
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PulseOutSide").ToString _
                        & rm.GetString("FrmMonitor_FrmMonitor_PulseOutSidePosition_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PulseOutSidePosition_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 15
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_PulseOutSide").ToString _
                        & rm.GetString("FrmMonitor_FrmMonitor_PulseOutSideStatus_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_PulseOutSideStatus_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 16
                    ' From entry 16 on, each Name again comes from a single resource key, as for
                    ' entries 0 to 6.
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_MotorPosition_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_MotorPosition_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 17
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_MotorSpeed_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_MotorSpeed_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 18
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_MotorToruku_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_MotorToruku_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 19
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_MotorLoadFactor_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_MotorLoadFactor_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 20
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_MotorRecoveryLoadFactor_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_MotorRecoveryLoadFactor_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 21
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_MotorWarningNo_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_MotorWarningNo_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 22
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_MotorErrorNo_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_MotorErrorNo_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 23
                    ' Entries 23 to 25 are still four-byte entries. They keep Size 4 and HighLow
                    ' "H" like the entries before them.
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_HighLow1_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_HighLow1_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 24
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_HighLow2_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_HighLow2_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 25
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_HighLow3_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_HighLow3_Unit").ToString
                    GLB_Amplifier(setNo).Size = 4
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "H"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 26
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_State0108_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_State0108_Unit").ToString
                    ' Entries from 26 onward have Size 1, matching the one-byte values
                    ' RcvMonitorData reads from offset 104. Entries 0 to 25 have Size 4, matching
                    ' its four-byte reads.
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    ' HighLow changes from "H" to "L" at the same index where Size drops from 4 to
                    ' 1. Both fields follow the same boundary at entry 26.
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 27
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_State0916_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_State0916_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 28
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_State1724_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_State1724_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 29
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_State2532_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_State2532_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 30
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_State3340_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_State3340_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 31
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_State4148_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_State4148_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 32
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_State4950_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_State4950_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 33
                    ' From entry 33 the resource keys switch family, but the field values stay the
                    ' same as for entries 26 to 32: Size 1, HighLow "L", Scale 1.
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_CN8State0108_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_CN8State0108_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 34
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_LogState0108_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_LogState0108_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 35
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_LogState0916_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_LogState0916_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 36
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_LogState1724_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_LogState1724_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 37
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_LogState2532_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_LogState2532_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 38
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_LogState3340_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_LogState3340_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 39
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_LogState4148_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_LogState4148_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 40
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_LogState4956_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_LogState4956_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
                Case 41
                    ' The last case in the Select. There is no Case Else, so indexes 42 to 55 skip
                    ' the Select and reach the scale-table step with only No set.
                    GLB_Amplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_LogState5764_Name").ToString
                    GLB_Amplifier(setNo).Code = ""
                    GLB_Amplifier(setNo).Unit = rm.GetString("FrmMonitor_FrmMonitor_LogState5764_Unit").ToString
                    GLB_Amplifier(setNo).Size = 1
                    GLB_Amplifier(setNo).InSideName = ""
                    GLB_Amplifier(setNo).HighLow = "L"
                    GLB_Amplifier(setNo).Value = 0
                    GLB_Amplifier(setNo).Scale = 1
                    GLB_Amplifier(setNo).Reset = 0
            End Select

            ' Runs after the Select. Where the scale selection table has a row for this index, its
            ' name, unit, size and scale replace the resource values set above.
            SetGLB_AmplifierFromScaleSelection(setNo)

        Next setNo

    End Sub

    ''' <summary>
    ''' Fills entries GLB_ExtScaleSelectionCount to 67 with a "not defined" placeholder and leaves
    ''' entries below that count untouched. When the count is above 67 the loop does nothing.
    ''' GLB_ExtAmplifier must reach index 67.
    ''' </summary>
    Public Sub SetExtGLB_Amplifier()
        ' Only the placeholder slots are written. Slots below GLB_ExtScaleSelectionCount keep
        ' whatever values they already hold.
        Dim setNo As Integer
        ' Example: with GLB_ExtScaleSelectionCount at 10, slots 10 to 67 are written, which is 58
        ' entries. With it at 0, all 68 slots from 0 to 67 are written.
        For setNo = GLB_ExtScaleSelectionCount To 67
            GLB_ExtAmplifier(setNo).No = setNo
            ' Every placeholder gets the same resource text as its Name. Unlike SetGLB_Amplifier,
            ' the unit is left as empty text rather than read from resources.
            GLB_ExtAmplifier(setNo).Name = rm.GetString("FrmMonitor_FrmMonitor_NotDefined")
            GLB_ExtAmplifier(setNo).Code = ""
            GLB_ExtAmplifier(setNo).Unit = ""
            ' Size 4, HighLow "H" and Scale 1 match the values SetGLB_Amplifier gives its
            ' four-byte entries.
            GLB_ExtAmplifier(setNo).Size = 4
            GLB_ExtAmplifier(setNo).InSideName = ""
            GLB_ExtAmplifier(setNo).HighLow = "H"
            GLB_ExtAmplifier(setNo).Value = 0
            GLB_ExtAmplifier(setNo).Scale = 1
            GLB_ExtAmplifier(setNo).Reset = 0
        Next
    End Sub

    ''' <summary>
    ''' Copies four fields from the GLB_ScaleSelection row with the same index into GLB_Amplifier:
    ''' name, unit, size and scale. Code, InSideName, HighLow, Value and Reset are left as the
    ''' caller set them. Example: if the table's upper bound is 30, entries 0 to 30 take table
    ''' values, 31 to 41 keep resource values, and 42 to 55 keep the cleared defaults.
    ''' </summary>
    Private Sub SetGLB_AmplifierFromScaleSelection(ByVal setNo As Integer)

        ' Indexes past the end of the table keep the values set by the Select.
        If setNo <= UBound(GLB_ScaleSelection) Then
            With GLB_Amplifier(setNo)
                ' The table's HensuName replaces the resource name outright, even when the
                ' resource text is not empty.
                .Name = GLB_ScaleSelection(setNo).HensuName
                ' Strips the square brackets from the unit, so "[r/min]" becomes "r/min"; all
                ' other characters stay.
                .Unit = Replace(Replace(GLB_ScaleSelection(setNo).Unit, "[", ""), "]", "")
                ' RcvMonitorData chooses four-byte or one-byte reads by index, with the boundary
                ' at 26, not from this Size field. A different table size changes only the stored
                ' field.
                .Size = GLB_ScaleSelection(setNo).Size
                .Scale = GLB_ScaleSelection(setNo).Scale
            End With
        End If

    End Sub

    '''=============================================================================
    ''' <summary>モニタの更新値をアンプから受け取る</summary>
    ''' <returns>True:正常終了/False:異常終了</returns>
    ''' <remarks></remarks>
    '''=============================================================================
    Private Function RcvMonitorData() As Boolean
        ' Passed to MSDA_Monitor. The values this function stores are then taken from rcv_buf, and
        ' this array is not read again here.
        Dim RcvMonData(3) As Short
        Dim cnt As Integer
        Dim sts As Integer
        ' The four Boolean flags IOConversion, IOKanshikei, PressEnable and MotMode start as
        ' False, the VB default for locals. Each becomes True only on the specific paths below.
        ' Whatever they hold when the end is reached is copied into the four FrmMonitor flags
        ' together.
        Dim IOConversion As Boolean
        Dim IOKanshikei As Boolean
        Dim PressEnable As Boolean
        Dim MotMode As Boolean
        ' Passed to MSDA_ExtStatus and afterwards tested against zero to decide PressEnable.
        Dim MotorModeData As Integer
        Dim strAssortment As String
        Dim strNo As String
        Dim TblNo As Integer
        Dim nParaNo As Integer
        Dim b_Alm As Boolean
        Dim j As Integer
        ' Every GoTo to the exit label leaves the result False and skips the flag assignments at
        ' the end. FrmMonitor then keeps the flags from the last successful call.
        RcvMonitorData = False
        ' The combo enable flags 0 to 100 are reset on every call, whether or not the drive is
        ' read, so the array must reach index 100.
        For j = 0 To 100
            GLB_MonitorCmbEnable(j) = True
        Next
        ' With PTM at zero nothing is asked of the drive. Only fPressEnable can become True then,
        ' and only when signal conversions are defined.
        If PTM <> 0 Then
            strAssortment = ""
            strNo = ""
            ' Each run of identical consecutive pairs gives one MSDZ_RecvOnePara call. For
            ' example, rows (1,5), (1,5), (2,5), (1,5) make three calls: (1,5), (2,5) and then
            ' (1,5) again.
            For TblNo = LBound(GLB_AbsoluteEncorderHantei) To UBound(GLB_AbsoluteEncorderHantei)
                ' Only a pair equal to the one just before is skipped. Rows with the same
                ' assortment and number must sit next to each other, or the same parameter is
                ' received more than once.
                If strAssortment = GLB_AbsoluteEncorderHantei(TblNo).assortment And strNo = GLB_AbsoluteEncorderHantei(TblNo).No Then
                    Continue For
                Else
                    ' The trackers are updated before the pair is parsed and received. A failed
                    ' receive therefore still counts as the last pair seen, if the loop goes on.
                    strAssortment = GLB_AbsoluteEncorderHantei(TblNo).assortment
                    strNo = GLB_AbsoluteEncorderHantei(TblNo).No
                    ' Packs the pair into one parameter number, with the assortment in the high
                    ' byte and the number in the low byte. For example, assortment "3" and number
                    ' "12" give 3 << 8 Or 12 = 780. CLng throws on text that is not numeric.
                    nParaNo = (CLng(strAssortment) << 8) Or CLng(strNo)
                    ' And does not short-circuit, so COM_Err(128) is evaluated even when the
                    ' receive succeeds. A failed receive is passed over when COM_Err(128) returns
                    ' True and ends the function otherwise.
                    If Not msdZ_cmd.MSDZ_RecvOnePara(nParaNo) And Not COM_Err(128) Then GoTo RcvMonitorDataExit
                End If
            Next TblNo
            'ピンアサイン設定状態を更新するために
            'ピンアサイン設定状態監視が必要なピンアサイン状態を全てを受信する
            For TblNo = 0 To GLB_PinAssign.Length - 1
                ' An empty GLB_PinAssign skips this loop. This receive call takes assortment and
                ' number as two separate arguments, unlike the packed single number used in the
                ' encoder loop above.
                With GLB_PinAssign(TblNo)
                    ' Only input and output pins with Irrever set are received here.
                    If (.CommunicationKind = "DI" Or .CommunicationKind = "DO") AndAlso _
                       .Irrever = True Then
                        ' -1 in either field means the pin has no parameter to receive.
                        If .ParamAssortment <> -1 And .ParamNo <> -1 Then
                            ' Same rule as the encoder loop: a failed pin receive ends the
                            ' function unless COM_Err(128) returns True.
                            If Not MSDA_cmd.MSDA_RecvOnePara(.ParamAssortment, .ParamNo) And Not COM_Err(128) Then GoTo RcvMonitorDataExit
                        End If
                    End If
                End With
            Next TblNo

            ' IOConversion stays False unless both values are above zero and the check succeeds. A
            ' failed check is passed over, with IOConversion False, only when COM_Err(128) returns
            ' True.
            If GLB_PinConversionCount > 0 And _
               GLB_PinInfomation.CriteriaPinNo > 0 Then
                If MSDA_cmd.MSDA_CheckIOConversion(GLB_PinInfomation.CriteriaPinNo) Then
                    ' The only place IOConversion becomes True. It then reaches
                    ' FrmMonitor.ConversionFlg, provided every later step succeeds.
                    IOConversion = True
                Else
                    If Not COM_Err(128) Then GoTo RcvMonitorDataExit
                End If
            End If

            ' The loops below copy the monitor values out of rcv_buf straight after this call.
            If Not MSDA_cmd.MSDA_Monitor(RcvMonData, False) Then GoTo RcvMonitorDataExit

            ' Entries 0 to 25 are four-byte values. Entry n uses rcv_buf offsets n*4 to n*4+3,
            ' passed highest offset first; entry 6, for example, passes offsets 27, 26, 25, 24.
            For cnt = 0 To 25
                ' Example: entry 25, the last four-byte entry, starts at offset 100 and uses
                ' offsets 100 to 103.
                sts = cnt * 4
                With GLB_Amplifier(cnt)
                    ' No is written again on each read, using the same index numbering
                    ' SetGLB_Amplifier gives.
                    .No = cnt
                    ' The raw value is stored as received. No Scale is applied at this point.
                    .Value = UTY_BtoL(rcv_buf(sts + 3), rcv_buf(sts + 2), rcv_buf(sts + 1), rcv_buf(sts))
                End With
            Next cnt
            ' The 26 four-byte entries take 26 × 4 = 104 bytes, so the one-byte entries start at
            ' offset 104. Entry 26 is at 104 and entry 55 is at 104 + 29 = 133.
            sts = 104
            ' Each of entries 26 to 55 is one byte. It goes in the argument slot that takes the
            ' lowest-offset byte of the four-byte entries, and the other three arguments are zero.
            For cnt = 26 To 55
                With GLB_Amplifier(cnt)
                    .No = cnt
                    ' Entry 30, for example, reads offset 104 + (30 − 26) = 108.
                    .Value = UTY_BtoL(0, 0, 0, rcv_buf(sts))
                End With
                ' Advances one byte per entry, unlike the four-byte step of the loop above.
                sts = sts + 1
            Next cnt

            ' Made only after the monitor values are copied out, because the lines after it read
            ' rcv_buf again at offsets 10 to 13 and 22 to 25.
            If Not MSDA_cmd.MSDA_IOStatus() Then GoTo RcvMonitorDataExit

            With GLB_AmplifierExt
                ' Input takes offsets 13 down to 10 and Output takes 25 down to 22. This is the
                ' same highest-offset-first order the monitor entries use.
                .Input = UTY_BtoL(rcv_buf(13), rcv_buf(12), rcv_buf(11), rcv_buf(10))
                .Output = UTY_BtoL(rcv_buf(25), rcv_buf(24), rcv_buf(23), rcv_buf(22))
            End With

            ' IOKanshikei stays False unless the safety CSV data is loaded and both safety counts
            ' are above zero. In that case it takes the result of the alarm receive.
            If CSVFILESafetyDataLoaded = True And GLB_SafetyUnitInfoCount > 0 Then
                ' If the explanation count is zero, no alarm receive is made and IOKanshikei stays
                ' False.
                If GLB_SafetyExplanationCount > 0 Then

                    ' A False result here only clears IOKanshikei. Unlike the other receives, it
                    ' never ends the function and never consults COM_Err.
                    b_Alm = MSD_RecvSafetyUnitAlarm(True)

                    If b_Alm = True Then
                        IOKanshikei = True
                    Else
                        IOKanshikei = False
                    End If
                End If
            End If
            '拡張モニタ機能選択状態による表示目的のステータス更新
            If GLB_ExtScaleSelectionCount > 0 Then
                ' Declared with False here so each call starts from False before MSD_ExtMonitor
                ' sets it.
                Dim b_IOFukugou As Boolean = False
                ' A failed extended monitor read is passed over only when b_IOFukugou comes back
                ' True, and MotMode is then False. Otherwise the function ends.
                If MSD_ExtMonitor(b_IOFukugou) = True Then
                    ' The only place MotMode becomes True. It then feeds both CheckTcmbSpeed and
                    ' FrmMonitor.fCompExtMonitor.
                    MotMode = True
                Else
                    If b_IOFukugou = True Then
                        MotMode = False
                    Else
                        GoTo RcvMonitorDataExit
                    End If
                End If
            End If
            ' On this online path PressEnable can become True only inside this block. With
            ' GLB_SignalConvCount at zero it stays False, while the PTM-zero path below needs only
            ' a count above zero.
            If GLB_SignalConvCount > 0 Then
                Dim bChange As Boolean = False
                ' Called once, before any test. Both the returned status and the bChange and
                ' MotorModeData values passed in are examined afterwards.
                Dim bSts As Boolean = MSDA_cmd.MSDA_ExtStatus(2, 1, bChange, MotorModeData)
                ' bChange is tested before bSts, so a change report sets PressEnable False even
                ' when the call itself failed.
                If bChange = True Then
                    PressEnable = False
                ElseIf bSts = False Then
                    GoTo RcvMonitorDataExit
                Else
                    ' PressEnable is True only when all of these hold: MotorModeData is not zero,
                    ' system parameter 18-43 is received, its attribute bit 128 is clear, and bit
                    ' 16384 (0x4000) of its value is set.
                    If MotorModeData = 0 Then
                        PressEnable = False
                    Else
                        ' Asks the drive for system parameter 18-43. The attribute check and the
                        ' value check below are made only after this receive reports success.
                        If MSDA_cmd.MSDA_RecvOneSysParaAtr(18, 43, True) Then
                            If PMT_ChkAtr(18, 43, 128) Then
                                PressEnable = False
                            ElseIf (GLB_user_data(18, 43) And 16384) = 0 Then     'ビットモード以外
                                PressEnable = False
                            Else
                                PressEnable = True
                            End If
                        Else
                            ' A failed receive of parameter 18-43 is passed over, with PressEnable
                            ' False, only when COM_Err(8) returns True.
                            If Not COM_Err(8) Then GoTo RcvMonitorDataExit
                            ' Reached only when COM_Err(8) returns True. The function then goes on
                            ' to CheckTcmbSpeed with PressEnable False.
                            PressEnable = False
                        End If
                    End If
                End If
            End If

            ' Takes IOKanshikei and MotMode, so both must be settled above before this call. A
            ' False result ends the function without updating the flags.
            If Not CheckTcmbSpeed(IOKanshikei, MotMode, PVT_DispMonOprErrF) Then GoTo RcvMonitorDataExit
        Else
            ' With PTM at zero, PressEnable depends only on whether signal conversions are
            ' defined. No drive receive or parameter check is made.
            If GLB_SignalConvCount > 0 Then
                PressEnable = True
            End If
        End If
        ' Reached on both the online and PTM-zero paths. On the PTM-zero path MotMode, IOKanshikei
        ' and IOConversion are always False.
        FrmMonitor.fCompExtMonitor = MotMode
        ' The four flags are written together, only after every step above has succeeded. An early
        ' exit therefore never leaves them partly updated.
        FrmMonitor.fSafetyDisp = IOKanshikei
        FrmMonitor.ConversionFlg = IOConversion
        FrmMonitor.fPressEnable = PressEnable
        ' Set last, so a True result always means all four FrmMonitor flags were just written.
        RcvMonitorData = True

' Every early exit arrives here with the result still False. GLB_Amplifier entries and
' GLB_AmplifierExt values written before the failing step stay as written, and the combo enable
' flags stay True.
RcvMonitorDataExit:
    End Function


End Class
End Namespace
