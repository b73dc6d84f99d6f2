namespace SampleProject.ViewModel.Setup
{
    /// <summary>
    /// Each value names one step of the setup wizard.
    /// セットアップページのタイプ
    /// </summary>
    public enum SetupPageTypes
    {
        /// <summary> 最上位 </summary>
        Top,
        /// <summary> モータ盤提出 </summary>
        MotorSetup,
        /// <summary> 制御モード設定  </summary>
        ControlMode,
        /// <summary> 位置指令入力設定  </summary>
        CommandInput,
        /// <summary> RS-485通信設定 </summary>
        Communication,
        /// <summary> 電子ギヤ設定 </summary>
        ElectricGear,
        /// <summary> サーボオフ・停止時の動作設定 </summary>
        StopSequence,
        /// <summary> PINアサイン設定 </summary>
        PinAssignment,
        /// <summary> 異常クリアモード設定 </summary>
        WarningLevel,
    }

}
