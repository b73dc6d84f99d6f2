/*
 * Builds and parses the data for an auto-tuning command and a bulk monitor read, both derived from
 * A6CommandBase. For each, GetDataSection packs the outgoing bytes, SetDataSection unpacks a reply
 * into its result object (AutoTuningInfo or AmpState), and DummyResponse fills that object without
 * a device and returns null. The tuning command reads 16-bit words low byte first and 32-bit
 * values as two such words. The bulk read keeps a static position into a mock device's recorded
 * monitor rows, shared by all its instances, so successive dummy replies step through those rows.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using SampleProject.Model.A6Tuning;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Utility;
using SampleProject.Drivers.PANATERM7.A6Command;

namespace SampleProject.Drivers.WELVAREX7.A6Command
{
    #region Tool
    public class ComAutoTuning : A6CommandBase
    {
        /// <summary>
        /// Each parameter takes two request bytes and, in the reply, one four-byte value slot from
        /// offset 64 onward.
        /// </summary>
        public List<Parameter> NotificationParameters { get; private set; } = new List<Parameter>();
        /// <summary>
        /// Filled by SetDataSection from a real reply or by DummyResponse.
        /// </summary>
        public AutoTuningInfo TuningResult { get; private set; } = new AutoTuningInfo();

        /// <summary>
        /// The parameter list is stored as given, not copied, so later changes to it by the caller
        /// change what is sent.
        /// </summary>
        public ComAutoTuning(Enums.AutoTuningMeasurementMode mode, int measurementNum, int measurementTime, int oscingDetection, int oscingDetectionLevel, List<Parameter> parameters)
            : base(0x0A, 0x09, 0x17, 0x61)
        {
            MeasurementMode = mode;
            MeasurementNum = measurementNum;
            MeasurementTime = measurementTime;
            OscingDetection = oscingDetection;
            OscingDetectionLevel = oscingDetectionLevel;
            NotificationParameters = parameters;
        }

        public Enums.AutoTuningMeasurementMode MeasurementMode { get; set; }
        public int MeasurementNum { get; private set; }
        public int MeasurementTime { get; private set; }
        public int OscingDetection { get; private set; }
        public int OscingDetectionLevel { get; private set; }

        public override byte[] GetDataSection()
        {
            // Layout: byte 0 mode, 1 count, 2 to 3 time, 4 oscillation flag, 5 to 6 level, then
            // parameter pairs from 7, with any rest padded with 0xFF. Convert.ToByte throws
            // OverflowException for values outside 0 to 255 instead of truncating.
            byte[] data = new byte[ParameterSize];
            data[0] = Convert.ToByte(MeasurementMode);
            data[1] = Convert.ToByte(MeasurementNum);
            // Only the two low bytes of the int are sent; on a little-endian host 70000 (0x11170)
            // goes out as 0x70, 0x11.
            byte[] time = BitConverter.GetBytes(MeasurementTime);
            data[2] = time[0];
            data[3] = time[1];
            data[4] = Convert.ToByte(OscingDetection);
            // The level is sent in tenths: 25 becomes 250, sent as 0xFA, 0x00.
            byte[] oscLevel = BitConverter.GetBytes(OscingDetectionLevel * 10);
            data[5] = oscLevel[0];
            data[6] = oscLevel[1];
            int index = 7;
            // The list must fit in ParameterSize minus 7 bytes at two bytes each; otherwise
            // writing past the array throws.
            foreach (var param in NotificationParameters)
            {
                data[index++] = Convert.ToByte(param.Assrotment);
                data[index++] = Convert.ToByte(param.No);
            }
            while (index < ParameterSize)
            {
                data[index++] = (byte)0xFF;
            }
            return data;
        }

        /// <summary>
        /// Reads 26 fixed results in order from offset 0, each cast to short; in the default
        /// unchecked context a word of 0xFFFF becomes -1, and a 32-bit value keeps only its low 16
        /// bits.
        /// </summary>
        public override bool SetDataSection(byte[] data)
        {
            int i = 0;
            TuningResult.TestNo = (short)ConvertData(data, ref i);
            TuningResult.StabilizationTime = (short)ConvertData(data, ref i);
            TuningResult.CoinNum = (short)ConvertData(data, ref i);
            TuningResult.OscingLevel = (short)ConvertData(data, ref i);
            TuningResult.LoadRatio = (short)ConvertData(data, ref i);
            TuningResult.TactTime = (short)ConvertData(data, ref i);
            TuningResult.CommandTime = (short)ConvertData(data, ref i);
            TuningResult.ZeroSpeedNum = (short)ConvertData(data, ref i);
            TuningResult.CommandSpeedMax = (short)ConvertData(data, ref i);
            TuningResult.CommandSpeedMin = (short)ConvertData(data, ref i);
            TuningResult.MotorSpeedMax = (short)ConvertData(data, ref i);
            TuningResult.MotorSpeedMin = (short)ConvertData(data, ref i);
            TuningResult.TorqueMax = (short)ConvertData(data, ref i);
            TuningResult.TorqueMin = (short)ConvertData(data, ref i);
            TuningResult.PositionDeviationMax = (short)ConvertData(data, ref i, 4);
            TuningResult.PositionDeviationMin = (short)ConvertData(data, ref i, 4);
            TuningResult.InertiaRatio = (short)ConvertData(data, ref i);
            TuningResult.UnbalancedLoad = (short)ConvertData(data, ref i);
            TuningResult.DynamicFrictionTorque = (short)ConvertData(data, ref i);
            TuningResult.ViscousFrictionTorque = (short)ConvertData(data, ref i);
            TuningResult.ResonanceFrequency = (short)ConvertData(data, ref i);
            TuningResult.VibrationFrequency = (short)ConvertData(data, ref i);
            TuningResult.SlightVibrationNum = (short)ConvertData(data, ref i);
            TuningResult.OverShoot = (short)ConvertData(data, ref i);
            TuningResult.CommandMovement = (short)ConvertData(data, ref i, 4);
            TuningResult.StabilizationOverInpNum = (short)ConvertData(data, ref i);

            // The fixed block ends at offset 58 (23 two-byte and 3 four-byte fields), so bytes 58
            // to 63 are skipped and parameter values start at 64.
            i = 64;
            // The new list holds the same Parameter objects, so writing Value below also updates
            // the objects in NotificationParameters and in the caller's list.
            TuningResult.RepliedParameters = new List<Parameter>(NotificationParameters);
            foreach (var parameter in TuningResult.RepliedParameters)
            {
                parameter.Value = (short)ConvertData(data, ref i, 4);
            }
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // Most fields get NextDouble times 65535 minus 32768, which after truncation toward
            // zero lies between -32768 and 32766; TestNo is left unchanged.
            var random = new Random();
            TuningResult.StabilizationTime = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.CoinNum = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.OscingLevel = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.LoadRatio = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.TactTime = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.CommandTime = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.ZeroSpeedNum = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.CommandSpeedMax = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.CommandSpeedMin = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.MotorSpeedMax = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.MotorSpeedMin = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.TorqueMax = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.TorqueMin = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.PositionDeviationMax = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.PositionDeviationMin = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            // Truncation gives an inertia ratio from 0 to 30.
            TuningResult.InertiaRatio = (short)(random.NextDouble() * 31);
            TuningResult.UnbalancedLoad = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.DynamicFrictionTorque = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.ViscousFrictionTorque = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.ResonanceFrequency = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.VibrationFrequency = 0;
            TuningResult.SlightVibrationNum = (short)(random.NextDouble() * 39 + Int16.MinValue);
            TuningResult.OverShoot = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            TuningResult.CommandMovement = (short)(random.NextDouble() * UInt16.MaxValue + Int16.MinValue);
            TuningResult.StabilizationOverInpNum = (short)(random.NextDouble() * (UInt16.MaxValue) + Int16.MinValue);
            // The replied parameters keep whatever Value they already hold.
            TuningResult.RepliedParameters = new List<Parameter>(NotificationParameters);
            return null;
        }

        /// <summary>
        /// For size 4 the second word is the high half: bytes 01 02 03 04 give 0x0201 + (0x0403
        /// &lt;&lt; 16) = 0x04030201. Any other size still advances the index by two and returns 0.
        /// </summary>
        private uint ConvertData(byte[] data, ref int index, int size = 2)
        {
            uint wdata = Convert2ByteData(data, ref index);
            if (size == 2) return wdata;
            if (size == 4)
            {
                uint wdata1 = (Convert2ByteData(data, ref index) << 16);
                return wdata + wdata1;
            }
            return 0u;
        }

        /// <summary>
        /// Low byte first: bytes 0x34, 0x12 give 0x1234; throws if fewer than two bytes remain.
        /// </summary>
        private uint Convert2ByteData(byte[] data, ref int index)
        {
            byte l = data[index++];
            byte h = data[index++];
            return ((uint)h << 8) + Convert.ToUInt32(l);
        }
    }
    #endregion

    #region Monitor

    public class ComBulkReadArray : A6CommandBase
    {
        /// <summary>
        /// GetDataSection returns this array itself, so the request is whatever three bytes it
        /// holds when sent.
        /// </summary>
        public byte[] PinNoList { get; set; } = new byte[3];
        public CyleVik.Models.AmpState State { get; set; } = new CyleVik.Models.AmpState();

        /// <summary>
        /// Static, so one row position is shared by every instance and every mock device.
        /// </summary>
        private static int monitorDataIndex = 0;

        public ComBulkReadArray(int targetMotorNo)
            : base(0x02, 0x0F, 0x03, 0x79)
        {
            TargetMotorNo = targetMotorNo;
        }

        public override byte[] GetDataSection()
        {
            return PinNoList;
        }

        /// <summary>
        /// Reads 23 named fields and then each PinCounts entry as four-byte ints, then unpacks
        /// signal flags one bit per signal, bit 0 first, one byte per eight signals.
        /// </summary>
        public override bool SetDataSection(byte[] data)
        {
            int i = 0;
            State.ControlMode = ByteToInt(data, ref i);
            State.Pin14Voltage = ByteToInt(data, ref i);
            State.Pin16Voltage = ByteToInt(data, ref i);
            State.Pin18Voltage = ByteToInt(data, ref i);
            State.PowerSupplyVoltage = ByteToInt(data, ref i);
            State.Temperature = ByteToInt(data, ref i);
            State.CommandPulseSum = ByteToInt(data, ref i);
            State.EncoderFeedbackPulseSum = ByteToInt(data, ref i);
            State.EncoderDeviation = ByteToInt(data, ref i);
            State.EncoderSingleTurn = ByteToInt(data, ref i);
            State.EncoderMultiTurn = ByteToInt(data, ref i);
            State.EncoderStatus = ByteToInt(data, ref i);
            State.ExternalScaleFeedbackPulseSum = ByteToInt(data, ref i);
            State.ExternalScaleDeviation = ByteToInt(data, ref i);
            State.ExternalScaleAbsolutePosition = ByteToInt(data, ref i);
            State.ExternalScaleStatus = ByteToInt(data, ref i);
            State.PositionDeviation = ByteToInt(data, ref i);
            State.RealSpeed = ByteToInt(data, ref i);
            State.Torque = ByteToInt(data, ref i);
            State.LoadRate = ByteToInt(data, ref i);
            State.RegenerationLoadRate = ByteToInt(data, ref i);
            State.AlarmNo = ByteToInt(data, ref i);
            State.ErrorStatusNo = ByteToInt(data, ref i);

            for (int k = 0; k < State.PinCounts.Length; k++)
            {
                State.PinCounts[k] = ByteToInt(data, ref i);
            }

            // Rounds up to whole bytes: with 50 signals, 6 full bytes plus one more, the last
            // using only bits 0 and 1.
            var count = State.X4PhysicalSignals.Length / 8;
            if (State.X4PhysicalSignals.Length % 8 > 0)
            {
                count++;
            }
            for (int j = 0; j < count; j++)
            {
                for (int k = 0; k < 8 && j * 8 + k < State.X4PhysicalSignals.Length; k++)
                {
                    // Math.Pow(2, k) gives the bit mask; since k is below 8, k % 8 equals k.
                    State.X4PhysicalSignals[j * 8 + k] = (data[i] & (byte)Math.Pow(2, k % 8)) > 0;
                }
                i++;
            }

            // X3
            for (int j = 0; j < State.X3PhysicalSignals.Length / 8; j++)
            {
                for (int k = 0; k < 8; k++)
                {
                    State.X3PhysicalSignals[j * 8 + k] = (data[i] & (byte)Math.Pow(2, k % 8)) > 0;
                }
                i++;
            }

            // Unlike X4, this loop reads only whole bytes: 64 logical signals consume 8 bytes.
            for (int j = 0; j < State.LogicalSignals.Length / 8; j++)
            {
                for (int k = 0; k < 8; k++)
                {
                    State.LogicalSignals[j * 8 + k] = (data[i] & (byte)Math.Pow(2, k % 8)) > 0;
                }
                i++;
            }
            return true;
        }

        /// <summary>
        /// Uses the mock device's recorded rows when it has any, otherwise random values; the reply
        /// bytes themselves are never built.
        /// </summary>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null || device.MonitorData == null)
            {
                // With no device at all this changes nothing, so State keeps its previous values.
                DummyResposeRandom(device);
            }
            else
            {
                DummyResponseMock(device);
            }
            return null;
        }

        /// <summary>
        /// BitConverter reads four bytes in host byte order and throws if fewer than four remain
        /// from index.
        /// </summary>
        private static int ByteToInt(byte[] data, ref int index)
        {
            int result = BitConverter.ToInt32(data, index);
            index += 4;
            return result;
        }

        private void DummyResposeRandom(CyleVik.Device target)
        {
            // Seeding from the tick count means instances created within the same tick produce the
            // same values.
            Random rand = new Random(Environment.TickCount);
            if (target != null)
            {
                State.ControlMode = rand.Next(0, 5);
                State.Pin14Voltage = rand.Next(0, 10);
                State.Pin16Voltage = rand.Next(0, 10);
                State.Pin18Voltage = rand.Next(0, 10);
                State.PowerSupplyVoltage = rand.Next(100, 200);
                State.Temperature = rand.Next(20, 50);
                State.CommandPulseSum = rand.Next(20, 50);
                State.EncoderFeedbackPulseSum = rand.Next(20, 50);
                State.EncoderDeviation = rand.Next(20, 50);
                State.EncoderSingleTurn = rand.Next(0, 100);
                State.EncoderMultiTurn = rand.Next(0, 100);
                State.EncoderStatus = rand.Next(0, 2);
                State.ExternalScaleFeedbackPulseSum = rand.Next(0, 100);
                State.ExternalScaleDeviation = rand.Next(0, 100);
                State.ExternalScaleAbsolutePosition = rand.Next(20, 50);
                State.ExternalScaleStatus = rand.Next(0, 2);
                State.PositionDeviation = rand.Next(20, 50);
                State.RealSpeed = rand.Next(20, 50);
                State.Torque = rand.Next(0, 2000);
                State.LoadRate = rand.Next(0, 100);
                State.RegenerationLoadRate = rand.Next(0, 100);
                // Alarm, error status and pin counts come from the mock device so they match its
                // state; the rest are random.
                State.AlarmNo = target.State.AlarmNo;
                State.ErrorStatusNo = target.State.ErrorStatusNo;
                for (int i = 0; i < State.PinCounts.Length; i++)
                {
                    State.PinCounts[i] = target.State.PinCounts[i];
                }

                // The arrays must hold at least 50, 8 and 64 entries, or these loops throw.
                for (int i = 0; i < 50; i++)
                {
                    State.X4PhysicalSignals[i] = rand.Next(0, 10) < 5 ? false : true;
                }
                for (int i = 0; i < 8; i++)
                {
                    State.X3PhysicalSignals[i] = rand.Next(0, 10) < 5 ? false : true;
                }
                for (int i = 0; i < 64; i++)
                {
                    // Logical signal 34 is always on; each other signal is on with roughly even
                    // odds.
                    State.LogicalSignals[i] = (i == 34) ? true : (rand.Next(0, 10) < 5 ? false : true);
                }
            }

        }
        /// <summary>
        /// Takes rows in turn, wrapping to 0: with 3 rows successive calls use rows 0, 1, 2, 0. The
        /// first reset covers a static position left beyond this device's row count by a device
        /// with more rows.
        /// </summary>
        private void DummyResponseMock(CyleVik.Device target)
        {
            if (monitorDataIndex >= target.MonitorData.Count)
            {
                monitorDataIndex = 0;
            }
            int[] data = target.MonitorData[monitorDataIndex];
            monitorDataIndex++;
            if (monitorDataIndex >= target.MonitorData.Count)
            {
                monitorDataIndex = 0;
            }
            // A row holds 14 state values in this order, then optional X4 signal values.
            int index = 0;
            State.PositionDeviation = data[index++];
            State.EncoderDeviation = data[index++];
            State.ExternalScaleDeviation = data[index++];
            State.CommandPulseSum = data[index++];
            State.EncoderFeedbackPulseSum = data[index++];
            State.ExternalScaleFeedbackPulseSum = data[index++];
            State.EncoderSingleTurn = data[index++];
            State.EncoderMultiTurn = data[index++];
            State.RealSpeed = data[index++];
            State.Torque = data[index++];
            State.LoadRate = data[index++];
            State.RegenerationLoadRate = data[index++];
            State.PowerSupplyVoltage = data[index++];
            State.Temperature = data[index++];
            // Nonzero row values switch on X4 signals 5, 7, 11, 1, 25 and 3, counted from 1, in
            // that order.
            foreach (var no in new int[6] { 5, 7, 11, 1, 25, 3 })
            {
                // The row's last element is never read as a signal: a 20-element row sets only
                // signals 5, 7, 11, 1 and 25 from elements 14 to 18.
                if (index >= data.Length - 1)
                {
                    break;
                }
                State.X4PhysicalSignals[no - 1] = data[index++] != 0;
            }
        }
    }

    #endregion Monitor
}
