/*
 * Describes one signal that can be assigned to a pin: its code, display name and raw value,
 * whether it is an input, and in which control modes it may be used. One constructor builds input
 * signals and the other output signals, differing in the IsInput flag and the IsAOutput argument.
 * ValueB derives a second value from ValueA.
 */
namespace SampleProject.Model.IOSetting {
    /// <summary>
    /// 設定可能信号情報
    /// </summary>
    public class PinSignalInfo {
        /// <summary>
        /// 入力信号情報を作る
        /// </summary>
        /// <param name="signalCode">信号コード</param>
        /// <param name="signalName">信号表示名</param>
        /// <param name="valueA">値１</param>
        /// <param name="isEnablePosition">位置制御モードの場合に有効か</param>
        /// <param name="isEnableSpeed">速度制御モードの場合に有効か</param>
        /// <param name="isEnableTorque">トルク制御モードの場合に有効か</param>
        /// <param name="isX4Connection">XPサーボの特殊端子か</param>
        /// <param name="logicalSignNo">論理接点出力時の参照No</param>
        public PinSignalInfo(string signalCode, string signalName, byte valueA, bool isEnablePosition = true, bool isEnableSpeed = true, bool isEnableTorque = true, bool isX4Connection = true, int logicalSignNo = 0) {
            this.SignalCode = signalCode;
            this.SignalName = signalName;
            this.ValueA = valueA;
            // Input signals leave IsAOutput at false, so they are never set aside by the IsAOutput
            // test in the multi-pin check.
            this.IsInput = true;
            this.IsEnablePosition = isEnablePosition;
            this.IsEnableSpeed = isEnableSpeed;
            this.IsEnableTorque = isEnableTorque;
            this.IsX4Connection = isX4Connection;
            this.LogicalSignNo = logicalSignNo;
        }

        /// <summary>
        /// 出力信号情報を作る
        /// </summary>
        /// <param name="signalCode">信号コード</param>
        /// <param name="signalName">信号表示名</param>
        /// <param name="value">値</param>
        /// <param name="isAOutput">aout出力</param>
        public PinSignalInfo(string signalCode, string signalName, byte value, bool isAOutput = true, bool isEnablePosition = true, bool isEnableSpeed = true, bool isEnableTorque = true, bool isX4Connection = true, int logicalSignNo = 0) {
            this.SignalCode = signalCode;
            this.SignalName = signalName;
            this.ValueA = value;
            this.IsAOutput = isAOutput;
            // Output signals take IsAOutput from the argument, which defaults to true.
            this.IsInput = false;
            this.IsEnablePosition = isEnablePosition;
            this.IsEnableSpeed = isEnableSpeed;
            this.IsEnableTorque = isEnableTorque;
            this.IsX4Connection = isX4Connection;
            this.LogicalSignNo = logicalSignNo;
        }

        /// <summary>信号コード名</summary>
        public string SignalCode { get; set; }
        /// <summary>信号表示名</summary>
        public string SignalName { get; set; }
        /// <summary>A接点の値</summary>
        public byte ValueA { get; set; }
        /// <summary>B接点の値</summary>
        public byte ValueB {
            get {
                // Outputs return ValueA unchanged. Inputs return 0 for 0 and otherwise ValueA plus
                // 0x80, so 0x05 gives 0x85. Because of the byte cast only the low eight bits
                // remain, so 0x90 gives 0x10.
                if (this.IsInput == false) {
                    return this.ValueA;
                }
                else {
                    return this.ValueA == 0 ? this.ValueA : (byte)(this.ValueA + 0x80);
                }
            }
        }

        /// <summary>入力端子か</summary>
        public bool IsInput { get; set; }
        /// <summary>Aoutか</summary>
        public bool IsAOutput { get; set; }

        /// <summary> 位置制御モードの場合に指定可能な信号かどうか。falseの場合は指定不可 </summary>
        public bool IsEnablePosition { get; set; }

        /// <summary>速度制御モードの場合に指定可能な信号かどうか。falseの場合は指定不可</summary>
        public bool IsEnableSpeed { get; set; }

        /// <summary>トルク制御モードの場合に指定可能な信号かどうか。falseの場合は指定不可</summary>
        public bool IsEnableTorque { get; set; }

        /// <summary>
        /// Set only from the constructors' trailing optional arguments, which default to true for
        /// this flag and 0 for LogicalSignNo.
        /// </summary>
        public bool IsX4Connection { get; set; }

        public int LogicalSignNo { get; set; }
    }
}
