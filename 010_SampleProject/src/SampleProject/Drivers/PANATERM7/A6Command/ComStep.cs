/*
 * Drives a trial-run step command for one motor. The caller sets the mode, count, travel, speed
 * and acceleration time, and GetDataSection packs them into ten little-endian bytes.
 * SetDataSection splits the reply's state byte into seven flags and takes the error code and
 * current position. Count starts at 1.
 */
using System;
using static SampleProject.Drivers.WELVAREX7.Enums;

namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// 試運転ステップ指令（種別6・モード4）。送信 [モード, 回数, 移動量(4), 速度(2), 時間(2)]（リトルエンディアン）、
    /// 受信 [状態, エラー, 現在位置(4), ...]。
    /// </summary>
    public class ComStep : A6CommandBase
    {
        /// <summary>
        /// 15 response bytes are expected, but SetDataSection reads only the first six.
        /// </summary>
        public ComStep(int targetMotorNo)
            : base(commandKind: 6, commandMode: 4, parameterSize: 10, responseSize: 15)
        {
            this.TargetMotorNo = targetMotorNo;
        }

        /// <summary>ステップのモード</summary>
        public ComStepMode Mode { get; set; }

        /// <summary>回数</summary>
        public byte Count { get; set; } = 1;

        /// <summary>移動量</summary>
        public int MoveValue { get; set; }

        /// <summary>速度</summary>
        public int JogSpeed { get; set; }

        /// <summary>加減速時間</summary>
        public int SpeedTime { get; set; }

        /// <summary>現在位置</summary>
        public int CurrentPosition { get; set; }

        /// <summary>状態：動作中</summary>
        public bool ResultIsMoving { get; private set; }
        /// <summary>状態：他で使用中</summary>
        public bool ResultIsUsed { get; private set; }
        /// <summary>状態：サーボレディでない</summary>
        public bool ResultIsNotServoReady { get; private set; }
        /// <summary>状態：制御モードが合わない</summary>
        public bool ResultIsModeError { get; private set; }
        /// <summary>状態：外部からサーボオンされている</summary>
        public bool ResultIsExternalServoOn { get; private set; }
        /// <summary>状態：指令の異常</summary>
        public bool ResultIsCommandError { get; private set; }
        /// <summary>状態：RS485通信の異常</summary>
        public bool ResultIsRS485Error { get; private set; }

        public override byte[] GetDataSection()
        {
            byte[] data = new byte[this.ParameterSize];
            data[0] = (byte)this.Mode;
            data[1] = this.Count;
            Buffer.BlockCopy(BitConverter.GetBytes(this.MoveValue), 0, data, 2, 4);
            // JogSpeed and SpeedTime are cast to short, so values above 32767 wrap; for example,
            // 40000 goes out as −25536.
            Buffer.BlockCopy(BitConverter.GetBytes((short)this.JogSpeed), 0, data, 6, 2);
            Buffer.BlockCopy(BitConverter.GetBytes((short)this.SpeedTime), 0, data, 8, 2);
            return data;
        }

        public override bool SetDataSection(byte[] data)
        {
            // Six bytes are enough for the state, the error and the position. A shorter reply
            // leaves every flag, the error code and the position unchanged.
            if (data == null || data.Length < 6)
            {
                return false;
            }

            // 状態のビット：0 動作中、1 使用中、2 サーボレディでない、3 モード異常、4 外部サーボオン、5 指令異常、6 RS485異常
            byte state = data[0];
            // Each of bits 0 to 6 sets one flag; bit 7 is not mapped.
            this.ResultIsMoving = (state & 0x01) != 0;
            this.ResultIsUsed = (state & 0x02) != 0;
            this.ResultIsNotServoReady = (state & 0x04) != 0;
            this.ResultIsModeError = (state & 0x08) != 0;
            this.ResultIsExternalServoOn = (state & 0x10) != 0;
            this.ResultIsCommandError = (state & 0x20) != 0;
            this.ResultIsRS485Error = (state & 0x40) != 0;
            // The error byte goes into the inherited ErrorResultCode rather than a property of
            // this class.
            this.ErrorResultCode = data[1];
            // CurrentPosition is never sent in the request; it is only refreshed from reply bytes
            // 2 to 5.
            this.CurrentPosition = BitConverter.ToInt32(data, 2);
            return true;
        }
    }
}
