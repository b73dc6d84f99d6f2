/*
 * Drives one servo amplifier through a native connection handle. Each query or setting is built as
 * a command object, sent and received through PTUDL_SndCmdAndRcvRsp, and parsed back by
 * SendCommand. Connect opens the handle, requests execute permission and batch-reads the gear
 * objects. The property getters and Get/Set helpers then make live round trips; only the
 * gear-ratio values are cached. RunModeOn and RunModeOff set and clear bits of object 51/54 in
 * opposite orders and own a thread-pool timer that sends a step command while run mode is on. The
 * gantry methods read and write a table of correction values spread over objects 53 and 54,
 * switching user parameter 5/106 before RAM writes.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.IO.Ports;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;
using Minas6Tools.Common;
using Minas6Tools.Drivers.Commands;
using Minas6Tools.Drivers.Commands.Enums;


namespace Minas6Tools.Drivers
{
    public class A6Comm : IComm
    {
        /**********************************************/
        /*               メンバ変数定義               */
        /**********************************************/
        private Timer keepRunModeTimer = null;
        /// <summary>
        /// Step counter passed by each keep-alive tick; it only increments and is never reset, so
        /// it keeps counting across run-mode sessions and connections.
        /// </summary>
        private int moveCount = 0;
        /// <summary>
        /// Native connection handle filled in by PTUDL_Connect through ref and passed to every
        /// later native call; it stays IntPtr.Zero until a connect succeeds.
        /// </summary>
        private nint handle = IntPtr.Zero;
        /// <summary>
        /// Divisor that GetEncPos applies to raw encoder counts; it starts at 1, becomes -1 when
        /// the batch object read fails and 1 when a denominator read is zero.
        /// </summary>
        private double electricGear = 1;
        /// <summary>
        /// Counts-per-turn multiplier that GetEncPos applies to multi-turn data; the object path
        /// sets it from object 34/55 and the parameter path from the encoder resolution table.
        /// </summary>
        private int encoderIncreaseValue = 0;
        /// <summary>
        /// Cached results of GetGearRatio; they stay 0 until it runs and drop back to 0 when any
        /// denominator read is zero.
        /// </summary>
        private double gearRatio = 0;
        private ulong gearRatioNumerator = 0;
        private ulong gearRatioDenominator = 0;
        /// <summary>
        /// Keep-alive period in milliseconds, read only when RunModeOn creates the timer, so a
        /// later change does not affect a timer that is already running.
        /// </summary>
        public int RunModeInterval { get; set; } = 500;
        public A6Comm()
        {
            // Binds the callback once, so every timer that RunModeOn creates calls KeepRunMode on
            // a thread-pool thread.
            Timer_delegate = new TimerCallback(KeepRunMode);
        }
        /**********************************************/
        /*         モーションライブラリ定義           */
        /**********************************************/
        public TimerCallback Timer_delegate { get; private set; }
        /**********************************************/
        /*               プロパティー定義             */
        /**********************************************/
        public bool IsConnected
        {
            get
            {
                // Sends two commands, model then serial; a failed read or null text counts as not
                // connected, so each access costs two round trips.
                if (GetMachineInfo(out string model, out string serial) == false)
                {
                    return false;
                }

                if (model is null || serial is null)
                {
                    return false;
                }

                return true;
            }
        }
        public bool IsRunMode
        {
            get
            {
                // Bit 1 (0x0002) of object 51/54 is the same bit that RunModeOn sets and
                // RunModeOff clears.
                GetObject(51, 54, out int value);

                return (value & 0x0002) == 2;
            }
        }
        public bool IsServoOn
        {
            get
            {
                GetObject(34, 3, out int value);

                // Only bits 0–3, 5 and 6 are compared; 39 is 0x27, so bits 0, 1, 2 and 5 must be
                // set and bits 3 and 6 clear. RunModeOff refuses to proceed while this holds.
                return (value & 0x006f) == (39);
            }
        }
        public AlarmStateTypes AlarmState
        {
            get
            {
                // A failed alarm read is reported as Error, so a lost link looks like an alarm,
                // and ClearAlarm's wait keeps polling in that case until its timeout.
                if (GetAlarmValue(out int errorNo, out int warningNo) == false || errorNo != 0)
                {
                    return AlarmStateTypes.Error;
                }
                else if (warningNo != 0)
                {
                    return AlarmStateTypes.Warning;
                }
                else
                {
                    return AlarmStateTypes.Normal;
                }
            }
        }
        public bool IsAtHome
        {
            get
            {
                // This getter can write: when object 34/10 is not 6, it writes 6 to object 34/9,
                // the object RunModeOn sets to 1, and waits 5 ms before sampling the status word.
                GetObject(34, 10, out int value);
                if (value != 6)
                {
                    SetObject(34, 9, 6);
                    Thread.Sleep(5);
                }

                GetObject(34, 3, out value);
                // Requires bit 12 set and bit 13 clear; for example 0x1027 masks to 0x1000 and
                // counts as home, while 0x3027 masks to 0x3000 and does not.
                return (value & 0x3000) == 0x1000;
            }
        }
        public bool MagneticPolePosEs
        {
            get
            {
                // Any value other than 7 in object 16/0 returns true without reading 44/67; only
                // when it is 7 does bit 7 of 44/67 decide.
                GetObject(16, 0, out int value);
                if (value != 7)
                {
                    return true;
                }

                GetObject(44, 67, out value);
                if ((value & 0x80) == 0x80)
                {
                    return true;
                }
                return false;
            }
        }
        public bool IsInteraxisCoordination
        {
            get
            {
                if (GetObject(18, 53, out int value) == false)
                {
                    return false;
                }

                // Tests bit 16 of object 18/53; a failed read gives false rather than null, unlike
                // Torque and Polarity.
                return (value & 0x00010000) == 0x00010000;
            }
        }
        public double? Torque
        {
            get
            {
                if (GetObject(34, 32, out int value) == false)
                {
                    return null;
                }

                // The raw reading is in tenths, so 125 becomes 12.5; null separates a failed read
                // from a zero reading.
                return (double)value * 0.1;
            }
        }
        public PolarityTypes? Polarity
        {
            get
            {
                if (GetObject(34, 43, out int value) == false)
                {
                    return null;
                }

                // Only the raw values 0 and 224 map to known polarities; any other successfully
                // read value yields NotSupported.
                if (value == 0)
                {
                    return PolarityTypes.NotReversal;
                }
                if (value == 224)
                {
                    return PolarityTypes.Reversal;
                }
                return PolarityTypes.NotSupported;
            }
        }
        public int? HomeOffset
        {
            get
            {
                if (GetObject(34, 39, out int value) == false)
                {
                    return null;
                }

                return value;
            }
        }
        /// <summary>
        /// These return cached values and send nothing; call GetGearRatio first to refresh them.
        /// </summary>
        public double GearRatio { get { return gearRatio; } }
        public ulong GearRatioNumerator { get { return gearRatioNumerator; } }
        public ulong GearRatioDenominator { get { return gearRatioDenominator; } }
        /// <summary>
        /// Unlike the gear-ratio properties, each of these getters sends a command on every access.
        /// </summary>
        public int PHASE { get { return GetPHASE(); } }
        public int PDSState { get { return GetPDSState(); } }
        public int EncResolution { get { return GetEncResolution(); } }
        /**********************************************/
        /*               関数定義                     */
        /**********************************************/
        // 接続機器初期化
        public bool Initialize()
        {
            // Initialization is only the batch gear read, so the result shows whether that one
            // command succeeded and whether all denominators were nonzero.
            return UpdateElectricGearAndResolutionFromObject();
        }

        // 減数比取得
        public void GetGearRatio()
        {

            // Reads three numerator/denominator pairs one object at a time: 34/55–56, 34/61–62 and
            // 34/64–65, the same objects that Initialize reads in one batch.
            GetObject(34, 55, out int ynum);
            GetObject(34, 56, out int yden);

            GetObject(34, 61, out int pnum);
            GetObject(34, 62, out int pden);

            GetObject(34, 64, out int lnum);
            GetObject(34, 65, out int lden);

            // A zero in any denominator resets all three cached fields to 0 instead of dividing.
            if (yden == 0 || pden == 0 || lden == 0)
            {
                gearRatioNumerator = 0;
                gearRatioDenominator = 0;
                gearRatio = 0;
                return;
            }

            // The third pair enters inverted, with lden in the numerator and lnum in the
            // denominator; e.g. 4/1, 10/1 and 5/2 give 80/5, a ratio of 16. The uint casts treat
            // each 32-bit reading as unsigned before widening, so -1 becomes 4294967295.
            gearRatioNumerator = (ulong)(uint)ynum * (ulong)(uint)pnum * (ulong)(uint)lden;
            gearRatioDenominator = (ulong)(uint)yden * (ulong)(uint)pden * (ulong)(uint)lnum;
            gearRatio = (double)gearRatioNumerator / (double)gearRatioDenominator;

        }
        // アンプ接続
        public ConnectResults Connect(int no)
        {
            try
            {
                // The device number is narrowed to a byte, which matches the 0 to 255 scan in
                // Connect(Device).
                var ret = NativeMethods.PTUDL_Connect((byte)no, ref handle);
                if (ret == 0)
                {
                    // After a successful open, execute permission is requested, the gear objects
                    // are read and the timeout is set; Ok is returned whatever those calls report.
                    GetExecutePermission();
                    Initialize();
                    NativeMethods.PTUDL_SetTimeout(handle, 2000);
                    return ConnectResults.Ok;
                }
                else if (ret == 0xe0000004u)
                {
                    // This one native code maps to AlreadyConnected; every other nonzero code, and
                    // any exception, gives Error.
                    return ConnectResults.AlreadyConnected;
                }
            }
            catch
            {
                return ConnectResults.Error;
            }
            return ConnectResults.Error;
        }
        public ConnectResults Connect(Device dev)
        {
            // The remembered port is tried first; only if it fails to connect or holds a different
            // device is every other port from 0 to 255 tried in order.
            if (TryConnect(dev, dev.UsbNo))
            {
                return ConnectResults.Ok;
            }

            for (int i = 0; i < 256; i++)
            {
                if (i == dev.UsbNo)
                {
                    continue;
                }
                if (TryConnect(dev, i))
                {
                    return ConnectResults.Ok;
                }
            }
            return ConnectResults.Error;
        }

        // アンプ切断
        public bool DisConnect()
        {
            try
            {
                // Run mode is left before the handle closes; if RunModeOff fails, for example
                // because the servo still reads as on, the handle stays open and false is
                // returned.
                if (IsRunMode)
                {
                    if (RunModeOff() == false)
                    {
                        return false;
                    }
                }
                NativeMethods.PTUDL_Disconnect(handle);
                ReleaseExecutePermission();
                
                return true;
            }
            catch
            {
                return false;
            }
        }
        // 送受信制御
        public bool SendCommand(A6CommandBase command)
        {
            // Cleared first so that a failed exchange leaves 0 rather than an earlier code.
            command.ErrorResultCode = 0;

            // The frame is the header from CreateCommandbuffer followed by the optional data
            // section; a command without a data section sends the header alone.
            byte[] data = command.GetDataSection();
            byte[] sendData = command.CreateCommandbuffer();
            if (data is not null)
            {
                sendData = sendData.Concat(data).ToArray();
            }

            var buffer = SendAndReceive(command, sendData);
            // A transport failure stops here with Result already set by SendAndReceive, before any
            // reply byte is read.
            if (command.Result != CommandResultTypes.OkResponse || buffer == null)
            {
                return false;
            }
            // The status byte is the last byte of the fixed-size receive buffer; bit 7 marks an
            // error reply, so 0x85 is an error and 0x05 is not.
            command.ErrorResultCode = buffer[(int)command.RecieveDataSize - 1];
            //エラーチェック
            if ((command.ErrorResultCode & 0x80) == 0x80)
            {
                command.Result = CommandResultTypes.ErrorResponse;
            }

            // Exactly ResponseSize bytes are copied, starting at RecieveDataStartIndex, and handed
            // to the command for parsing.
            byte[] receveData = new byte[command.ResponseSize];
            // The data section is still copied and parsed for error replies, but an error reply
            // returns false.
            Buffer.BlockCopy(buffer, command.RecieveDataStartIndex, receveData, 0, receveData.Length);

            // True only when parsing succeeds and the reply was not flagged; after a false result
            // the command's fields may come from an error reply or be unset.
            return command.SetDataSection(receveData) && command.Result == CommandResultTypes.OkResponse;
        }
        public bool SetObject(int assortment, int no, int value)
        {
            // Object access and user-parameter access use separate command classes; both return
            // the SendCommand result as it is.
            var command = new ComWriteSystemParameter(assortment, no, value);
            return SendCommand(command);
        }
        public bool GetObject(int assortment, int no, out int value)
        {
            var command = new ComReadSystemParameter(assortment, no);
            var result = SendCommand(command);
            // The out value is copied from the command even when the exchange fails, so a caller
            // that ignores the bool gets whatever the command holds.
            value = command.Value;
            return result;
        }
        public bool SetParameter(int assortment, int no, int value)
        {
            var command = new ComWriteUserParameter(assortment, no, value);
            return SendCommand(command);
        }
        public bool GetParameter(int assortment, int no, out int value)
        {
            var command = new ComReadUserParameter(assortment, no);
            var result = SendCommand(command);
            value = command.Value;
            return result;
        }
        public bool GetAmpVersion(int main, int sub, out string version)
        {
            var command = new ComGetAmpVersion(main, sub);
            var result = SendCommand(command);
            version = command.Version;
            return result;
        }
        public bool GetMachineInfo(out string model, out string serial)
        {
            if (GetModel(out model) == false)
            {
                // Either failure resets both outputs to empty strings, so a model is never
                // returned without its serial.
                model = string.Empty;
                serial = string.Empty;
                return false;
            }

            if (GetSerial(out serial) == false)
            {
                model = string.Empty;
                serial = string.Empty;
                return false;
            }

            return true;
        }
        public bool GetAlarmValue(out int errorNo, out int warningNo)
        {
            var command = new ComGetAlarm();
            var result = SendCommand(command);
            // Both numbers are copied even on failure; AlarmState treats that failure as Error
            // without looking at them.
            errorNo = command.ErrorNo;
            warningNo = command.WarningNo;
            return result;
        }
        public bool GetEncoderData(out int encoderID, out int encoderStatus, out int encoderSingleTurnData, out int encoderMultiTurnData)
        {
            var command = new ComGetEncoder();
            bool result = SendCommand(command);
            encoderID = command.EncoderID;
            encoderStatus = command.Status;
            encoderSingleTurnData = command.SingleTurnData;
            encoderMultiTurnData = command.MultiTurnData;
            return result;
        }
        public int GetPHASE()
        {
            // Returns command.Phase whatever the send result; RunModeOn expects phase 2 before it
            // writes the enable bits and 3 afterwards.
            var command = new ComRTEX(0);  // phase.BECで読み出す
            SendCommand(command);
            return command.Phase;
        }
        public int GetPDSState()
        {
            GetObject(34, 3, out int value);
            // Keeps the low six bits of status word 34/3, the same word that IsServoOn masks with
            // 0x6f.
            return value & 0x3F;
        }
        // アンプをサーボオン状態に移行
        public bool RunModeOn()
        {
            // ランモードになっているかチェック
            if (IsRunMode) return true;

            if (GetObject(34, 3, out int value) == false)
            {
                return false;
            }

            // 現在のアンプ状態をチェック アラームが発生していないか
            if ((value & 0xf) == 0xf) return false;
            // Run mode is only entered from phase 2.
            if (PHASE != 2) return false;

            // アンプをマニュアルモードに設定
            if (SetObject(34, 9, 1) == false) return false;

            // CDD020(フォース制御モード追加)以降のアンプ機種ではTEST_RUN_MODE_KEEP_ALIVE
            // を定期的に送信しないと切断時 アンプ内部で異常発生となる
            keepRunModeTimer?.Dispose();
            // The keep-alive starts before the enable bits are written and fires at once (due time
            // 0); each failed write or check up to the servo-on status read stops it again.
            keepRunModeTimer = new Timer(this.Timer_delegate, null, 0, RunModeInterval);

            // サーボオン有効化
            GetObject(51, 54, out int setData);
            uint setValue;
            // Read-modify-write keeps the other bits of 51/54: bit 1 is written alone first, then
            // bit 2 is added in a second write, the reverse of the order in which RunModeOff
            // clears them.
            setData |= 0x0002;
            setValue = (uint)setData;
            if (SetObject(51, 54, (int)setValue) == false) { StopKeepRunModeTimer(); return false; }

            // 仮想サーボオン有効化
            setValue |= 0x0004u;
            if (SetObject(51, 54, (int)setValue) == false) { StopKeepRunModeTimer(); return false; }

            // 有効化待ち
            Thread.Sleep(10);
            // The 10 ms pause lets the phase change; any phase but 3 aborts.
            if (PHASE != 3) { StopKeepRunModeTimer(); return false; }

            // サーボオン
            GetObject(34, 2, out setData);
            // Clears the low four bits and sets 6, keeping the upper bits; e.g. 0x1235 becomes
            // 0x1230 | 0x6 = 0x1236.
            setValue = (uint)(setData & 0xfffffff0);
            setValue |= 0x6;
            if (SetObject(34, 2, (int)setValue) == false) { StopKeepRunModeTimer(); return false; }

            // サーボオン完了チェック
            if (GetObject(34, 3, out value) == false) { StopKeepRunModeTimer(); return false; }

            bool ret = false;
            // With AutoReset false the timer clears Enabled once 5000 ms pass, which ends the
            // loop; the success pattern, loss of run mode, bit 3 or a failed read ends it sooner.
            using (var waitTimer = new System.Timers.Timer(5000))
            {

                waitTimer.AutoReset = false;
                waitTimer.Enabled = true;
                while (waitTimer.Enabled)
                {

                    // Success is masked status 0x21: bits 0 and 5 set, bits 1, 2, 3 and 6 clear.
                    if ((value & 0x006f) == (33))
                    {
                        ret = true;
                        break;
                    }

                    if (IsRunMode == false) break;
                    if ((value & 0x008) == 8) break;
                    // 測定中にデバイス切断するとソフト異常になるため対策 
                    Task.Delay(10).ConfigureAwait(false);
                    if (GetObject(34, 3, out value) == false) break;
                }
                waitTimer.Enabled = false;
            }


            return ret;
        }
        // アンプをサーボオフ状態に移行
        public bool RunModeOff()
        {
            // ランモードになっているかチェック
            if (IsRunMode == false) return true;

            // A servo that reads as on blocks the transition; this check comes before 34/2 is
            // written to 0.
            if (IsServoOn) return false;

            // サーボオフ
            if (SetObject(34, 2, 0) == false) return false;

            // 仮想サーボオンをオフにする
            uint setValue;
            GetObject(51, 54, out int setValue2);
            // Bit 2 is cleared first and bit 1 second, each in its own write, the reverse of
            // RunModeOn.
            setValue = (uint)(setValue2 & ~0x0004);
            if (SetObject(51, 54, (int)setValue) == false) return false;

            // サーボオンをオフにする
            setValue &= ~0x0002u;
            if (SetObject(51, 54, (int)setValue) == false) return false;

            // キープアライブコードを止める
            if (keepRunModeTimer is not null) keepRunModeTimer.Dispose();

            return true;
        }

        public bool ReadGantryParameters(out GantryParameters param)
        {
            // param stays null unless every read succeeds.
            param = null;

            // 開始位置
            if (GetObject(54, 123, out int gStartPosition) == false)
            {
                return false;
            }

            // ステップ
            if (GetObject(54, 124, out int gStep) == false)
            {
                return false;
            }

            // カウント数
            if (GetObject(53, 0, out int gCount) == false)
            {
                return false;
            }

            // 調整値
            List<int> gValues = new();
            // Entry i goes to slot i+1 of object 53 until that reaches 128: i=126 is 53/127, i=127
            // is 54/0 and i=249 is 54/122, just below the start position and step at 54/123 and
            // 54/124. A count of 0 or less reads no entries.
            for (int i = 0; i < gCount; i++)
            {
                var assort = 53 + (i + 1) / 128;
                var no = (i + 1) % 128;
                if (GetObject(assort, no, out int value) == false)
                {
                    return false;
                }
                gValues.Add(value);
            }

            param = new()
            {
                StartPosition = gStartPosition,
                Step = gStep,
                Count = gCount,
                Values = new(gValues)
            };
            return true;
        }
        /// <summary>
        /// Writes 0 to user parameter 5/106, the parameter that WriteGantryParametersToRAM sets to
        /// 0x30 before writing the table.
        /// </summary>
        public bool WriteGantryAdjustmentDisable()
        {
            // 非調整モードに切り換え
            if (SetParameter(5, 106, 0x00) == false)
            {
                return false;
            }

            return true;
        }
        /// <summary>
        /// Sets 5/106 to 0x30, then writes start position, step and count before the table; the
        /// first failed write returns false and leaves the earlier writes in place.
        /// </summary>
        public bool WriteGantryParametersToRAM(GantryParameters param)
        {
            // 調整モードに切り換え
            if (SetParameter(5, 106, 0x30) == false)
            {
                return false;
            }
            //調整値書き込み
            // 開始位置
            if (SetObject(54, 123, param.StartPosition) == false)
            {
                return false;
            }

            // ステップ
            if (SetObject(54, 124, param.Step) == false)
            {
                return false;
            }

            // カウント数
            if (SetObject(53, 0, param.Count) == false)
            {
                return false;
            }

            // 調整値
            for (int i = 0; i < 250; i++)
            {
                // All 250 slots are written on every call, with 0 past Values.Count; e.g. three
                // values fill 53/1 to 53/3 and zero every slot up to 54/122, overwriting any
                // longer earlier table.
                var assort = 53 + (i + 1) / 128;
                var no = (i + 1) % 128;
                int value;
                if (i < param.Values.Count)
                {
                    value = param.Values[i];
                }
                else
                {
                    value = 0;
                }
                if (SetObject(assort, no, value) == false)
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Run mode must be left first, so this fails while the servo reads as on; user then
        /// generic parameters are stored, and run mode is entered again without its result changing
        /// the true that is returned.
        /// </summary>
        public bool WriteGantryParametersToEEPROM()
        {
            // ランモードオフ
            if (RunModeOff() == false)
            {
                return false;
            }

            // ユーザパラメータ書込み
            var comRun = new ComWriteUserParametersToEEPROM();
            // Success is judged from Result alone, which SendCommand sets to ErrorResponse for
            // flagged replies; a data section that fails to parse does not count as failure here.
            SendCommand(comRun);
            if (comRun.Result != CommandResultTypes.OkResponse)
            {
                return false;
            }

            // 汎用パラメータ書込み
            var comGeneric = new ComWriteGenericParametersToEEPROM();
            SendCommand(comGeneric);
            if (comGeneric.Result != CommandResultTypes.OkResponse)
            {
                return false;
            }

            // ランモードオン
            RunModeOn();

            return true;
        }
        /// <summary>
        /// Stores user and generic parameters as WriteGantryParametersToEEPROM does, but leaves run
        /// mode as it is.
        /// </summary>
        public bool WriteLaserGantryParametersToEEPROM()
        {
            // ユーザパラメータ書込み
            var comRun = new ComWriteUserParametersToEEPROM();
            SendCommand(comRun);
            if (comRun.Result != CommandResultTypes.OkResponse)
            {
                return false;
            }

            // 汎用パラメータ書込み
            var comGeneric = new ComWriteGenericParametersToEEPROM();
            SendCommand(comGeneric);
            if (comGeneric.Result != CommandResultTypes.OkResponse)
            {
                return false;
            }

            return true;
        }

        public bool ReadGantryAxisControlParameter(int assort, int no, out int value)
        {
            // Routes by assort: 5 or below, negatives included, goes to user parameters, 34 to 45
            // goes to objects, and anything else, e.g. 10, fails with value 0 and sends nothing.
            if (assort <= 5)
            {
                if (GetParameter(assort, no, out value) == false)
                {
                    value = 0;
                    return false;
                }
                return true;
            }
            if (assort >= 34 && assort <= 45)
            {
                if (GetObject(assort, no, out value) == false)
                {
                    value = 0;
                    return false;
                }
                return true;
            }
            value = 0;
            return false;
        }
        /// <summary>
        /// Uses the same assort routing as ReadGantryAxisControlParameter; an assort outside both
        /// ranges returns false and writes nothing.
        /// </summary>
        public bool WriteGantryAxisControlParameter(int assort, int no, int value)
        {
            if (assort <= 5)
            {
                if (SetParameter(assort, no, value) == false)
                {
                    return false;
                }
                return true;
            }
            if (assort >= 34 && assort <= 45)
            {
                if (SetObject(assort, no, value) == false)
                {
                    return false;
                }
                return true;
            }
            return false;
        }
        public async Task<bool> ClearAlarm()
        {
            // アラームクリア
            if (SendCommand(new ComAlarmClear()) == false)
            {
                return false;
            }
            // ランモードオン
            GetObject(51, 54, out int result);
            // The compound assignment stores bit 1 back into result, so the next write carries
            // bits 1 and 2 together; e.g. a read of 0 sends 0x2 and then 0x6.
            if (SetObject(51, 54, result |= 0x0002) == false)
            {
                return false;
            }



            if (SetObject(51, 54, result | 0x0004) == false)
            {
                return false;
            }
            // アラームを解除するのを待つ
            Task waitingAlarmState;
            using (var tokenSource = new CancellationTokenSource())
            {
                // The task polls AlarmState every 100 ms; WhenAny against a 5000 ms delay bounds
                // the wait, and on timeout the token stops the loop before false is returned.
                waitingAlarmState = Task.Run(async () =>
                {
                    while (tokenSource.IsCancellationRequested == false && AlarmState == AlarmStateTypes.Error)
                    {
                        await Task.Delay(100).ConfigureAwait(false);
                    }
                });
                await Task.WhenAny(Task.Delay(5000), waitingAlarmState).ConfigureAwait(false);
                if (waitingAlarmState.IsCompleted == false)
                {
                    tokenSource.Cancel();
                    return false;
                }
            }
            // サーボオン
            if (SetObject(34,2,6) == false)
            {
                return false;
            }
            // Object 34/2 was written above as a plain 6, replacing its upper bits, unlike
            // RunModeOn. ret is set by the polling task through the closure, and success is the
            // same masked 33 pattern that RunModeOn waits for.
            bool ret = false;
            // サーボオフを解除するのを待つ
            using (var tokenSource = new CancellationTokenSource())
            {
                waitingAlarmState = Task.Run(async () =>
                {
                    while (tokenSource.IsCancellationRequested == false)
                    {
                        if (GetObject(34, 3, out result) == false)
                        {
                            ret = false;
                            break;
                        }
                        if ((result & 0x006f) == 33)
                        {
                            ret = true;
                            break;
                        }
                        await Task.Delay(100).ConfigureAwait(false);
                    }
                });
                await Task.WhenAny(Task.Delay(5000), waitingAlarmState).ConfigureAwait(false);
                // On timeout the token is cancelled so the polling task stops at its next check.
                if (waitingAlarmState.IsCompleted == false && ret == false)
                {
                    tokenSource.Cancel();
                    ret = false;
                }
            }

            return ret;
        }
        public bool GetMotorType(out int value)
        {
            // Motor type comes from one generic-parameter read; -1 marks failure, and the extra
            // Result test also rejects flagged replies.
            var comRun = new ComReadGenericParameter(1, 0, 0, 0, 5);
            if (SendCommand(comRun) == false || comRun.Result != CommandResultTypes.OkResponse)
            {
                value = -1;
                return false;
            }

            value = comRun.Value;
            return true;
        }

        public bool GetControlMode(out int value)
        {
            // Control mode is user parameter 0/1; -1 replaces the value on failure.
            if (GetParameter(0, 1, out value) == false)
            {
                value = -1;
                return false;
            }
            return true;
        }
        /**********************************************/
        /*               奥部品                       */
        /**********************************************/
        private bool TryConnect(Device dev, int usbNo)
        {
            // Each attempt opens the port fully, so a wrong device is disconnected before the next
            // number is tried; a match records the port in dev.UsbNo for next time.
            var ret = Connect(usbNo);
            if (ret == ConnectResults.Ok)
            {
                if (GetMachineInfo(out string model, out string serial))
                {
                    if (dev.Model.Equals(model) && dev.Serial.Equals(serial))
                    {
                        dev.UsbNo = usbNo;
                        return true;
                    }
                }
                DisConnect();
            }
            return false;
        }
        private byte[] SendAndReceive(CommandBase command, byte[] sendData)
        {
            byte[] receiveData = new byte[command.RecieveDataSize];
            // Both arrays are pinned so the native call gets fixed addresses; the finally block
            // frees the handles whether the call returns or throws.
            var sendHandle = GCHandle.Alloc(sendData, GCHandleType.Pinned);
            var receiveHandle = GCHandle.Alloc(receiveData, GCHandleType.Pinned);


            try
            {
                // The native call is given command.SendDataSize as the send length. A return of 0
                // sets OkResponse, any other value ErrorResponse, and an exception sets Exception;
                // the receive buffer is returned in every case, so Result decides.
                if (NativeMethods.PTUDL_SndCmdAndRcvRsp(
                                handle,
                                command.SendDataSize,
                                sendHandle.AddrOfPinnedObject(),
                                command.RecieveDataSize,
                                receiveHandle.AddrOfPinnedObject()) == 0)
                {
                    command.Result = CommandResultTypes.OkResponse;
                }
                else
                {
                    command.Result = CommandResultTypes.ErrorResponse;
                }
            }
            catch (Exception)
            {
                command.Result = CommandResultTypes.Exception;
            }
            finally
            {
                sendHandle.Free();
                receiveHandle.Free();
            }

            return receiveData;
        }

        private bool GetModel(out string model)
        {
            var command = new ComGetModel();
            var result = SendCommand(command);
            model = command.Model;
            return result;
        }
        private bool GetSerial(out string serial)
        {
            var command = new ComGetSerial();
            var result = SendCommand(command);
            serial = command.Serial;
            return result;
        }
        private void KeepRunMode(System.Object source)
        {
            // Runs on a thread-pool thread at each tick, passing the incremented counter as the
            // step command's second argument; the serial read adds a second exchange on the same
            // handle.
            moveCount++;
            var command = new ComStepOperation(9, moveCount, 0, 0, 0);
            SendCommand(command);

            GetSerial(out string serial);
        }
        private void StopKeepRunModeTimer()
        {
            // The field is nulled after disposing, so the ?. calls in RunModeOn see no timer.
            keepRunModeTimer?.Dispose();
            keepRunModeTimer = null;
        }
        private bool GetExecutePermission()
        {
            // Argument 1 requests execute permission and 0 releases it; Connect requests it and
            // DisConnect releases it.
            var command = new ComControlExecutePermission(1);
            return SendCommand(command);
        }

        private bool ReleaseExecutePermission()
        {
            var command = new ComControlExecutePermission(0);
            return SendCommand(command);
        }
        private bool UpdateElectricGearAndResolutionFromObject()
        {
            // One batch command reads the same six gear objects as GetGearRatio; the last two
            // entries are 0/0 and their results are not used.
            var commandInput = new ComReadObjectParameters(
                new ComReadObjectParameters.InputTypes() { Assort = 34, No = 55 },
                new ComReadObjectParameters.InputTypes() { Assort = 34, No = 56 },
                new ComReadObjectParameters.InputTypes() { Assort = 34, No = 61 },
                new ComReadObjectParameters.InputTypes() { Assort = 34, No = 62 },
                new ComReadObjectParameters.InputTypes() { Assort = 34, No = 64 },
                new ComReadObjectParameters.InputTypes() { Assort = 34, No = 65 },
                new ComReadObjectParameters.InputTypes() { Assort = 0, No = 0 },
                new ComReadObjectParameters.InputTypes() { Assort = 0, No = 0 });
            if (SendCommand(commandInput) == false)
            {
                electricGear = -1;
                return false;
            }

            var ynum = commandInput.Data[0].Value;
            var yden = commandInput.Data[1].Value;
            var pnum = commandInput.Data[2].Value;
            var pden = commandInput.Data[3].Value;
            var lnum = commandInput.Data[4].Value;
            var lden = commandInput.Data[5].Value;
            // The first numerator becomes the multi-turn scale before the zero check, so it is
            // updated even when the gear falls back to 1.
            encoderIncreaseValue = ynum;
            if (yden == 0 || pden == 0 || lden == 0)
            {
                electricGear = 1;
                return false;
            }
            // The first two ratios are multiplied and the third divides; e.g. 8/2, 6/3 and 4/2
            // give 4 × 2 / 2 = 4.
            electricGear = (double)((ynum / yden) * (pnum / pden)) / (lnum / lden);
            return true;
        }
        /// <summary>
        /// The table is rebuilt on every call; a failed read or an encoder ID that is not listed
        /// yields 0.
        /// </summary>
        private int GetEncResolution()
        {
            // 分解能対応表
            var resolutionTable = new Dictionary<int, int>
            {
                { 0x0000, 0x20000 },        // 131072(17bit)
                { 0x1103, 0x20000 },        // 131072(17bit)
                { 0x1203, 0x20000 },        // 131072(17bit)
                { 0x2103, 0x20000 },        // 131072(17bit)
                { 0x2203, 0x20000 },        // 131072(17bit)
                { 0x240C, 0x100000 },       // 1048576(20bit)
                { 0x7105, 10000 },        // 10000(13.3 bit)
                { 0x8105, 8192 },         // 8192(13bit)
                { 0x9108, 0x20000 },        // 131072(17bit)
                { 0x9408, 0x100000 },       // 1048576(20bit)
                { 0xA40A, 0x100000 },       // 1048576(20bit)
                { 0xA70B, 0x800000 },       // 8388608(23bit)
                { 0xA50B, 0x100000 },       // 1048576(20bit)
            };

            var command = new ComGetEncoder();
            if (SendCommand(command) == false)
            {
                return 0;
            }

            if (resolutionTable.TryGetValue(command.EncoderID, out int value))
            {
                return value;
            }
            return 0;
        }
        private int GetEncPos()
        {
            var command = new ComGetEncoder();
            if (SendCommand(command) == false)
            {
                return 0;
            }
            var singleTurn = command.SingleTurnData;

            // Total counts are multi-turn × counts per turn plus single-turn, divided by
            // electricGear and rounded; e.g. 2 × 131072 + 1000 = 263144, which a gear of 4 turns
            // into 65786.
            return (int)Math.Round(((command.MultiTurnData * encoderIncreaseValue) + singleTurn) / electricGear);
        }
        private bool UpdateElectricGearAndResolutionFromParams()
        {
            var commandInput = new ComReadUserParameters(
                new ComReadUserParameters.InputTypes() { Assort = 119, No = 0 },
                new ComReadUserParameters.InputTypes() { Assort = 8, No = 0 },
                new ComReadUserParameters.InputTypes() { Assort = 9, No = 0 },
                new ComReadUserParameters.InputTypes() { Assort = 10, No = 0 },
                new ComReadUserParameters.InputTypes() { Assort = 0, No = 0 },
                new ComReadUserParameters.InputTypes() { Assort = 0, No = 0 },
                new ComReadUserParameters.InputTypes() { Assort = 0, No = 0 },
                new ComReadUserParameters.InputTypes() { Assort = 0, No = 0 });
            // Entries 0 to 2 drive the gear choice below.
            var param0 = commandInput.Data[0].Value;
            var param1 = commandInput.Data[1].Value;
            var param2 = commandInput.Data[2].Value;
            var enc = GetEncResolution();
            // A zero resolution means the encoder read failed or its ID is not in the table; the
            // gear is then left as it was.
            if (enc == 0)
            {
                return false;
            }

            encoderIncreaseValue = enc;
            // A nonzero param0 wins, giving gear = resolution / param0; otherwise param2 must be
            // nonzero, and the gear is resolution / param2 when param1 is 0, else param1 / param2.
            // E.g. resolution 1048576 with 0, 0, 10000 gives 104.8576.
            if (param0 == 0)
            {
                if (param2 == 0)
                {
                    return false;
                }
                if (param1 == 0)
                {
                    electricGear = (double)encoderIncreaseValue / param2;
                }
                else
                {
                    electricGear = (double)param1 / param2;
                }
            }
            else
            {
                electricGear = (double)encoderIncreaseValue / param0;
            }

            return true;
        }

        private void KeepAlive()
        {

        }
    }

}
