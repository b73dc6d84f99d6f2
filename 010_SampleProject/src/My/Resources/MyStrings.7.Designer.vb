Namespace My.Resources

    Partial Public Class MyStrings

        '''<summary>
        '''  Looks up a localized string similar to PIN番号.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LO_PinNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LO_PinNoHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PIN方向.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LO_PinSignHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LO_PinSignHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to状態010-108.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState0108_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState0108_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState0108_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState0108_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to状態009-916.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState0916_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState0916_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState0916_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState0916_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to状態017-1724.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState1724_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState1724_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState1724_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState1724_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態025-2532.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState2532_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState2532_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState2532_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState2532_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態033-3340.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState3340_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState3340_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState3340_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState3340_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態041-4148.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState4148_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState4148_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState4148_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState4148_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態049-4956.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState4956_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState4956_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState4956_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState4956_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態057-5764.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState5764_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState5764_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LogState5764_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LogState5764_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to メーカー利用領域.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MakerUse_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MakerUse_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 現在のモードと異なる&quot;表示対象の計測データ&quot;を設定しています&lt;BR&gt;表示するデータは正しくありません.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ModeCheckMsg1() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ModeCheckMsg1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ※自動調整モードで無い為、自動調整機能は動作しません.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ModeCheckMsg2() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ModeCheckMsg2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 動作モード.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ModeNo_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ModeNo_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ModeNo_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ModeNo_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to アンプモニタ.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MonitorDispHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MonitorDispHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to データログ.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_Motor_LogHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_Motor_LogHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 項目.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_Motor_StemHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_Motor_StemHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 単位.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_Motor_UnitHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_Motor_UnitHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 値.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_Motor_ValueHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_Motor_ValueHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to モータエラー番号.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorErrorNo_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorErrorNo_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorErrorNo_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorErrorNo_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to モータ負荷率.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorLoadFactor_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorLoadFactor_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to %.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorLoadFactor_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorLoadFactor_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to モータ位置.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorPosition_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorPosition_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to pulse.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorPosition_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorPosition_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 回生負荷率.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorRecoveryLoadFactor_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorRecoveryLoadFactor_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to %.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorRecoveryLoadFactor_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorRecoveryLoadFactor_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to モータ速度.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorSpeed_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorSpeed_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to min-1(rpm).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorSpeed_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorSpeed_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to モータトルク.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorToruku_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorToruku_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to %.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorToruku_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorToruku_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to モータ警告番号.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorWarningNo_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorWarningNo_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MotorWarningNo_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MotorWarningNo_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to マルチターン有り分解能のアブソリュートエンコーダでは アドバンスト自動チューニング/アドバンスト調整補助機能が使用できません。マルチターンデータクリアは行わないでください。&lt;BR&gt;&lt;BR&gt;マルチターンデータクリアを行いますか？.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MultiRotationClearCheckMsg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MultiRotationClearCheckMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to マルチターンデータのクリアを行います&lt;BR&gt;&quot;マルチターンデータクリア警告&quot;の発生を放置すると
        '''操作を受け付けなくなります.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_MultiRotationClearErrorMsg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_MultiRotationClearErrorMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to(未選択).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_NoSelect() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_NoSelect", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 未定義.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_NotDefined() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_NotDefined", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 番号.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_OUTSIDE_CountHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_OUTSIDE_CountHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 単位.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_OUTSIDE_UnitHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_OUTSIDE_UnitHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 値.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_OUTSIDE_ValueHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_OUTSIDE_ValueHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 番号.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PI_CountHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PI_CountHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 機能.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PI_PinNameHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PI_PinNameHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PIN番号.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PI_PinNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PI_PinNoHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PIN方向.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PI_PinSignHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PI_PinSignHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 単位.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PI_UnitHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PI_UnitHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 値.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PI_ValueHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PI_ValueHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PIN番号.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PIN_NoHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PIN_NoHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 値.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PIN_ValueHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PIN_ValueHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OT.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PinVoltage14_Code() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PinVoltage14_Code", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 過走行限界(OT)状態のモニタ.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PinVoltage14_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PinVoltage14_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to V.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PinVoltage14_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PinVoltage14_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 偏差過大設定値.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PinVoltage16_Code() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PinVoltage16_Code", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 偏差過大設定値.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PinVoltage16_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PinVoltage16_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to V.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PinVoltage16_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PinVoltage16_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ZSPEED.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PinVoltage18_Code() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PinVoltage18_Code", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ゼロ速度状態のモニタ.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PinVoltage18_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PinVoltage18_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to V.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PinVoltage18_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PinVoltage18_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 再生.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_Play() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_Play", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 機能.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PO_PinNameHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PO_PinNameHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PIN番号.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PO_PinNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PO_PinNoHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PIN方向.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PO_PinSignHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PO_PinSignHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 位置指令(pulse).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseCommandment_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseCommandment_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to pulse.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseCommandment_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseCommandment_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to エンコーダ.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkoda() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkoda", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 偏差(pulse).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkodaDeviation_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkodaDeviation_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to pulse.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkodaDeviation_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkodaDeviation_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to マルチターンデータ(pulse).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkodaMultiRotationData_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkodaMultiRotationData_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to pulse.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkodaMultiRotationData_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkodaMultiRotationData_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to シングルターンデータ(pulse).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkodaSingleRotationData_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkodaSingleRotationData_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkodaSingleRotationData_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkodaSingleRotationData_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 円数(pulse).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkodaStatus_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkodaStatus_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkodaStatus_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkodaStatus_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to エンコーダ総パルス数.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkodaSum_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkodaSum_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to pulse.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseEnkodaSum_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseEnkodaSum_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 外部スケール.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseOutSide() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseOutSide", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 偏差(pulse).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseOutSideDeviation_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseOutSideDeviation_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to pulse.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseOutSideDeviation_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseOutSideDeviation_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to モータ位置.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseOutSidePosition_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseOutSidePosition_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to pulse.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseOutSidePosition_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseOutSidePosition_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 円数(pulse).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseOutSideStatus_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseOutSideStatus_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseOutSideStatus_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseOutSideStatus_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 外部スケール総パルス数.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseOutSideSum_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseOutSideSum_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to pulse.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_PulseOutSideSum_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_PulseOutSideSum_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Disabled、安全機能が無効であり、使用できません．.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_SaftyTab_DisabledErrorMsg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_SaftyTab_DisabledErrorMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 名前を付けてファイルを保存中.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_SaveDataFileModel_Open() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_SaveDataFileModel_Open", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ファイルを書き込み中.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_SaveDataFileModel_Write() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_SaveDataFileModel_Write", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 選択不可.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_SelectErr() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_SelectErr", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ・常時サーボONをONに設定してください.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Anything() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Anything", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ・サーボON入力をON(入力信号選択=禁止(nc))に設定してください.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_SrvOn() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_SrvOn", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to アンプIO分離モードを機能させるには、以下の設定が必要となります..
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Title() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Title", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態010-108.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State0108_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State0108_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State0108_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State0108_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態009-916.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State0916_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State0916_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State0916_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State0916_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態017-1724.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State1724_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State1724_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State1724_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State1724_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態025-2532.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State2532_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State2532_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State2532_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State2532_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態033-3340.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State3340_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State3340_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State3340_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State3340_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態041-4148.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State4148_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State4148_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State4148_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State4148_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態049-4956.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State4950_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State4950_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_State4950_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_State4950_Unit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 状態表示.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_StatusDispHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_StatusDispHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 停止.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_Teishi() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_Teishi", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 順方向.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_LogForward1() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_LogForward1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 順方向 (途中からは順方向再生開始).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_LogForward2() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_LogForward2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ログ再生.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_LogPlay() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_LogPlay", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 逆方向 .
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_LogRewsind1() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_LogRewsind1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 逆方向 (途中からは順方向再生開始).
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_LogRewsind2() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_LogRewsind2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ログ停止.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_LogStop() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_LogStop", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ログ書込.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_LogWrite() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_LogWrite", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to モニタ.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_Monitor() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_Monitor", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to モニタ停止.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_MonitorStop() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OUT指令.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_OutPut() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPut", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OUT指令停止.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_OutPutStop() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Start.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_Start() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_Start", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 停止.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ToolBer_Stop() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ToolBer_Stop", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 各種警告のクリアを行います&lt;BR&gt;&quot;警告&quot;の発生を放置すると
        '''操作を受け付けなくなります.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_WarningClearErrorMsg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_WarningClearErrorMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 位置ずらし量を設定してください.
        '''</summary>
        Public Shared ReadOnly Property FrmMonitor_HomeOffset_Reset_Msg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_HomeOffset_Reset_Msg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to エラーが発生しました.
        '''</summary>
        Public Shared ReadOnly Property FrmMppeCopy_BtnExecute_Click_Error_Msg() As String
            Get
                Return ResourceManager.GetString("FrmMppeCopy_BtnExecute_Click_Error_Msg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to コピー完了.
        '''</summary>
        Public Shared ReadOnly Property FrmMppeCopy_BtnExecute_Click_Finish_Msg() As String
            Get
                Return ResourceManager.GetString("FrmMppeCopy_BtnExecute_Click_Finish_Msg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 読込を行っていません.
        '''</summary>
        Public Shared ReadOnly Property FrmMppeCopy_BtnRead_Click_NoParameter() As String
            Get
                Return ResourceManager.GetString("FrmMppeCopy_BtnRead_Click_NoParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ニックネームの設定に失敗しました.
        '''</summary>
        Public Shared ReadOnly Property FrmNickNameSetting_FrmNickNameSetting_CmdOk_Click_NG_Msg() As String
            Get
                Return ResourceManager.GetString("FrmNickNameSetting_FrmNickNameSetting_CmdOk_Click_NG_Msg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to モータパラメータファイル.
        '''</summary>
        Public Shared ReadOnly Property FrmObjectMonitor_FrmPrmSel_Exec_FileType() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_FrmPrmSel_Exec_FileType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to エンコーダ設定の読込に失敗しました.
        '''</summary>
        Public Shared ReadOnly Property FrmObjectMonitor_HomeSet_EncSetup_Error_Msg() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_HomeSet_EncSetup_Error_Msg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to、『リニア時制御入力信頼性』『リニア時原点復帰』&lt;BR&gt;を使用する場合は&lt;BR&gt;シングルターンデータクリアを行ってください.
        '''</summary>
        Public Shared ReadOnly Property FrmObjectMonitor_HomeSet_LinearSetup_Error_Msg() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_HomeSet_LinearSetup_Error_Msg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 位置制御・全閉ループ制御モード以外での操作です&lt;BR&gt;操作対象が正しいか確認してください.
        '''</summary>
        Public Shared ReadOnly Property FrmObjectMonitor_HomeSet_TargetObj_Error_Msg() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_HomeSet_TargetObj_Error_Msg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 先に、基準点設定値を設定してください.
        '''</summary>
        Public Shared ReadOnly Property FrmObjectMonitor_HomeSet_ValueCheck_Msg() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_HomeSet_ValueCheck_Msg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to コメントを編集.
        '''</summary>
        Public Shared ReadOnly Property FrmObjectMonitor_MnuHenSyuComment_Click_Comment() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_MnuHenSyuComment_Click_Comment", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 保存.
        '''</summary>
        Public Shared ReadOnly Property FrmObjectMonitor_MnuHenSyuComment_Click_save() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_MnuHenSyuComment_Click_save", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to オブジェクトの送信を取消し.
        '''</summary>
        Public Shared ReadOnly Property FrmObjectMonitor_MnuObjSouShin_Click_Failed() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Failed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 値を送信.
        '''</summary>
        Public Shared ReadOnly Property FrmObjectMonitor_MnuObjSouShin_Click_Send() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Send", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 空欄にする.
        '''</summary>
        Public Shared ReadOnly Property FrmObjectMonitor_MnuObjZyuShin_Click_Eliminate() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_MnuObjZyuShin_Click_Eliminate", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
