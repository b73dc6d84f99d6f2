/*
 * Builds the fixed-size send packet for one linear auto-setup mode and decodes the amplifier's
 * reply. A Set... method picks the mode and packs the numbers of a LinearAutoSetupParameter into
 * the packet. GetSendData hands out a copy of that packet for the exchange, and SetRecvData stores
 * the reply. The Get... accessors then read the status, the step information and the Q-axis
 * voltage from the stored reply. SetInitial clears both buffers, which leaves an all-zero packet
 * whose mode byte is Check.
 */
using System;

namespace MotorAutoSetup.Model
{
    /// <summary>
    /// Send and receive data of the linear auto-setup command that the host exchanges with the
    /// amplifier (ServoAmp.ExeLinearAutoSetup). Send data: 14 bytes, [0] mode, [1] option bits
    /// (bit 0 automatic stop pulse, bit 1 mechanical end adjustment), [2-3] thrust command [%],
    /// [4-5] command change time [ms], [6-9] pulses per electrical angle, [10-11] overshoot
    /// threshold [%]. Receive data: [0] status, [1] information, [2-5] Q-axis voltage, [16] error
    /// code. Multi-byte values are little endian.
    /// </summary>
    public class LinearAutoSetupData
    {
        public const int SendLength = 14;
        public const int RecvLength = 18;

        /// <summary>
        /// Written to byte 0 of the send packet. Check is 0, so a zeroed packet carries this mode.
        /// </summary>
        public enum Modes : byte
        {
            Check = 0,
            TwoPhaseLock = 1,
            ScaleDirection = 2,
            DetectQvoltage = 3,
            DetectQvoltageVCM = 4
        }

        public enum Status : byte
        {
            None = 0,
            Execute = 1,
            Success = 2,
            Error = 3
        }

        /// <summary>
        /// Byte 1 of the reply, read with the two-phase lock meanings. ScaleDirectionInfo reads the
        /// same byte with the scale-direction meanings.
        /// </summary>
        public enum TwoPhaseLockInfo : byte
        {
            None = 0,
            StopNinety = 1,
            StopZero = 2,
            StopScaleDirection = 3,
            StopStartPosition = 4,
            MechanicalEndZero = 5,
            MechanicalEndOpenControl = 6
        }

        public enum ScaleDirectionInfo : byte
        {
            None = 0,
            StopNinety = 1,
            StopZero = 2,
            StopScaleDirection = 3,
            StopStartPosition = 4
        }

        private byte[] sendData = new byte[SendLength];
        private byte[] recvData = new byte[RecvLength];

        public Modes SendMode { get { return (Modes)this.sendData[0]; } }
        /// <summary>
        /// ErrCode reads byte 16 of the reply. InfomationData reads byte 1, the same byte that
        /// GetTwoPhaseLockInfo and GetScaleDirectionInfo decode.
        /// </summary>
        public byte ErrCode { get { return this.recvData[16]; } }
        public byte InfomationData { get { return this.recvData[1]; } }

        /// <summary>
        /// 送受信データの初期化 (状態確認の要求になる)
        /// </summary>
        public void SetInitial()
        {
            this.sendData = new byte[SendLength];
            this.recvData = new byte[RecvLength];
        }

        public void SetTwoPhaseLock(LinearAutoSetupParameter parameter)
        {
            this.SetParameter(Modes.TwoPhaseLock, parameter);
        }

        public void SetScaleDirection(LinearAutoSetupParameter parameter)
        {
            this.SetParameter(Modes.ScaleDirection, parameter);
        }

        public void SetDetectQvoltage(LinearAutoSetupParameter parameter)
        {
            this.SetParameter(Modes.DetectQvoltage, parameter);
        }

        public void SetDetectQvoltageVCM(LinearAutoSetupParameter parameter)
        {
            this.SetParameter(Modes.DetectQvoltageVCM, parameter);
        }

        public byte[] GetSendData()
        {
            // Returns a clone, so a caller that changes the array cannot alter the packet held
            // here.
            return (byte[])this.sendData.Clone();
        }

        /// <summary>
        /// 受信データを格納する (短いデータは残りを 0 とする)
        /// </summary>
        public void SetRecvData(byte[] data)
        {
            // A fresh buffer is made first. A 10-byte reply fills [0..9] and leaves [10..17] zero
            // instead of keeping old bytes, and a reply longer than 18 bytes is cut.
            this.recvData = new byte[RecvLength];
            Array.Copy(data, this.recvData, Math.Min(data.Length, RecvLength));
        }

        public Status GetStatus()
        {
            return (Status)this.recvData[0];
        }

        public TwoPhaseLockInfo GetTwoPhaseLockInfo()
        {
            return (TwoPhaseLockInfo)this.recvData[1];
        }

        public ScaleDirectionInfo GetScaleDirectionInfo()
        {
            return (ScaleDirectionInfo)this.recvData[1];
        }

        public int GetQvoltage()
        {
            // Reads [2-5] as a signed 32-bit value in the host's byte order.
            return BitConverter.ToInt32(this.recvData, 2);
        }

        private void SetParameter(Modes mode, LinearAutoSetupParameter parameter)
        {
            // Starts from a zeroed packet, so no field of an earlier mode survives.
            this.sendData = new byte[SendLength];
            this.sendData[0] = (byte)mode;
            // Option bits: an automatic stop pulse sets bit 0 and mechanical end adjustment sets
            // bit 1. Auto with mechanical end gives 3, Fixed without it gives 0.
            this.sendData[1] = (byte)((parameter.StopPulseSelect == LinearAutoSetupParameter.StopPulSelects.Auto ? 1 : 0) | (parameter.MechanicalEndState ? 2 : 0));
            // Values are narrowed by cast. The default thrust of 30 becomes bytes 1E 00 in little
            // endian, a value above 32767 wraps instead of failing, and ElectricalAnglePulse keeps
            // only its low 32 bits.
            BitConverter.GetBytes((short)parameter.ThrustCommandValue).CopyTo(this.sendData, 2);
            BitConverter.GetBytes((short)parameter.ThrustCommandChangeTime).CopyTo(this.sendData, 4);
            BitConverter.GetBytes((int)parameter.ElectricalAnglePulse).CopyTo(this.sendData, 6);
            BitConverter.GetBytes((short)parameter.DetectQvoltageOvershootThreshold).CopyTo(this.sendData, 10);
        }
    }
}
