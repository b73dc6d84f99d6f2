/*
 * Drives a servo amplifier through a native USB library. It connects either by port number or by
 * scanning ports for a drive whose model and serial match, then exchanges command objects whose
 * byte buffers SendCommand builds and parses. Object and parameter access, version, encoder and
 * phase queries all go through SendCommand and SendAndReceive, which share the handle that Connect
 * fills. RunModeOn enters run mode by a fixed sequence of control-word writes and status polls,
 * and a repeating timer keeps it alive. The timer's callback clears IsRunMode and the servo flag
 * when its command fails. RunModeOff leaves run mode, and DisConnect calls it first. Several
 * interface members are fixed stubs that return false or constant values.
 */
using Minas6Tools.Drivers.Commands;
using Minas6Tools.Drivers.Commands.Enums;
using Minas6Tools.Globals;
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;

namespace Minas6Tools.Drivers
{
    /// <inheritdoc/>
    public class A5B02Comm : IComm
    {
        #region -- 変数

        // 移動カウント
        private int moveCount;
        // 通信ハンドル
        private IntPtr handle = IntPtr.Zero;
        // 運転モード保持タイマ
        private Timer keepRunModeTimer;
        // サーボON状態からの強制解除に使用
        private bool isServoOn = false;

        /// <summary>
        /// Only GetGearRatio assigns these three fields, and it always sets them to 1, so until it
        /// is called they read as 0.
        /// </summary>
        private double gearRatio;
        private ulong gearRatioNumerator;
        private ulong gearRatioDenominator;
        // 電子ギア比
        private double electricGear = 1;
        #endregion


        /// <summary>異常ステータス</summary>
        public AlarmStateTypes AlarmState { get; set; } = AlarmStateTypes.Normal;
        /// <summary>原点</summary>
        public bool IsAtHome { get; } = true;
        /// <summary>励磁符号Es</summary>
        public bool MagneticPolePosEs { get; } = true;
        /// <summary>原点オフセット</summary>
        public int? HomeOffset { get; } = 0;
        /// <summary>運転モード保持コマンド コマンド送信間隔</summary>
        public int RunModeInterval { get; set; } = 500;

        /// <inheritdoc/>
        public bool IsConnected
        {
            // Each read of this property makes two device round trips: the model query and the
            // serial query.
            get
            {
                // GetMachineInfo puts empty strings in both outputs on failure, so the null checks
                // only matter when a command succeeds but leaves its string field null.
                return GetMachineInfo(out string model, out string serial) && model != null && serial != null;
            }
        }

        /// <inheritdoc/>
        public bool IsRunMode
        {
            // Set to true partway through RunModeOn, after the second control-word write. Cleared
            // by RunModeOff, or by KeepRunMode when the hold command fails.
            get;
            private set;
        }

        /// <inheritdoc/>
        public bool IsServoOn
        {
            // The backing field is also cleared by KeepRunMode on a failed hold command. While it
            // is true, RunModeOff refuses to run and returns false.
            get => isServoOn;
            set => isServoOn = value;
        }

        /// <inheritdoc/>
        public bool IsInteraxisCoordination { get; }

        /// <inheritdoc/>
        public double? Torque
        {
            // Reads object 0x22/0x20 and scales the raw integer by 0.1, so a raw 123 gives 12.3.
            // Returns null when the read fails.
            get => GetObject(0x22, 0x20, out int data) ? data * 0.1 : (double?)null;
        }

        /// <inheritdoc/>
        public PolarityTypes? Polarity { get; }

        /// <inheritdoc/>
        public double GearRatio => gearRatio;

        /// <inheritdoc/>
        public ulong GearRatioNumerator => gearRatioNumerator;

        /// <inheritdoc/>
        public ulong GearRatioDenominator => gearRatioDenominator;

        /// <inheritdoc/>
        public int PHASE => GetPHASE();

        /// <inheritdoc/>
        public int PDSState => GetPDSState();

        /// <summary>電子ギア比計算</summary>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool Initialize()
        {
            // Reads the six gear-related objects in one batched command and reports whether it
            // succeeded and the divisors were nonzero.
            return UpdateElectricGearAndResolutionFromObject();
        }
        /// <summary>電子ギア比とギア比を設定</summary>
        public void GetGearRatio()
        {
            // Fixes a 1:1 ratio locally without contacting the drive, regardless of what the drive
            // is set to.
            gearRatioNumerator = 1;
            gearRatioDenominator = 1;
            gearRatio = 1;
        }

        /// <inheritdoc/>
        public int EncResolution { get; }

        /// <summary>接続</summary>
        /// <param name="no">遅延時間</param>
        /// <returns>接続結果</returns>
        public ConnectResults Connect(int no)
        {
            // The number is cast to byte before the native call, so values above 255 wrap around,
            // for example 256 becomes 0.
            try
            {
                uint ret = NativeMethods.PTUDL_Connect((byte)no, ref handle);
                if (ret == 0)
                {
                    // Execute permission is requested and the gear objects are read before the
                    // timeout is set, so these first exchanges run under the library's default
                    // timeout.
                    GetExecutePermission();
                    Initialize();
                    NativeMethods.PTUDL_SetTimeout(handle, 2000);
                    return ConnectResults.Ok;
                }
                // This specific native return code is reported as AlreadyConnected. Any other
                // nonzero code falls through to Error.
                if (ret == 0xE0000004)
                {
                    return ConnectResults.AlreadyConnected;
                }
            }
            catch
            {
                return ConnectResults.Error;
            }
            return ConnectResults.Error;
        }
        /// <summary>接続</summary>
        /// <param name="dev">候補一覧</param>
        /// <returns>接続結果</returns>
        public ConnectResults Connect(Common.Device dev)
        {
            // The port stored in the device record is tried first, so a device that has not moved
            // reconnects with one attempt.
            if (TryConnect(dev, dev.UsbNo)) return ConnectResults.Ok;
            // Scans every byte-sized port number, skipping the one already tried. Each attempt
            // connects, checks model and serial, and disconnects again on a mismatch.
            for (int usbNo = 0; usbNo < 256; usbNo++)
            {
                if (usbNo == dev.UsbNo) continue;
                if (TryConnect(dev, usbNo)) return ConnectResults.Ok;
            }
            return ConnectResults.Error;
        }

        /// <summary>切断</summary>
        /// <returns>true:正常終了、 falseLlエラー</returns>
        public bool DisConnect()
        {
            try
            {
                // Run mode must be left before disconnecting. If RunModeOff refuses, for example
                // while isServoOn is true, the method returns false and the handle stays
                // connected.
                if (IsRunMode)
                {
                    if (!RunModeOff()) return false;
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

        /// <summary>コマンド送信</summary>
        /// <param name="command">送信コマンド</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool SendCommand(A6CommandBase command)
        {
            // The error byte is reset first so that a failed transfer does not leave the previous
            // exchange's code visible.
            command.ErrorResultCode = 0x00;
            byte[] sendData = command.GetDataSection();
            byte[] sndBuf = command.CreateCommandbuffer();
            if (sendData != null)
            {
                // The final frame is the header from CreateCommandbuffer followed by the optional
                // data section.
                sndBuf = sndBuf.Concat(sendData).ToArray();
            }
            byte[] response = SendAndReceive(command, sndBuf);
            // SendAndReceive reports transport failure only through command.Result, so that value
            // decides whether the response is parsed at all.
            if (command.Result != CommandResultTypes.OkResponse || response == null)
            {
                return false;
            }
            // The last byte of the receive buffer holds the result code. Its high bit marks an
            // error response; for example, 0x81 sets ErrorResponse and 0x01 does not.
            command.ErrorResultCode = response[command.RecieveDataSize - 1];
            bool isErrorResponse = (command.ErrorResultCode & 0x80) == 0x80;
            if (isErrorResponse)
            {
                command.Result = CommandResultTypes.ErrorResponse;
            }
            // The payload is still copied and handed to SetDataSection on an error response, so
            // the command's fields are filled either way, while the return value is false.
            byte[] buf = new byte[command.ResponseSize];
            Buffer.BlockCopy(response, command.RecieveDataStartIndex, buf, 0, buf.Length);
            return command.SetDataSection(buf) && !isErrorResponse;
        }

        /// <summary>オブジェクトの書込み</summary>
        /// <param name="assortment">表示群</param>
        /// <param name="no">番号</param>
        /// <param name="value">データ</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool SetObject(int assortment, int no, int value)
        {
            ComWriteSystemParameter Command = new ComWriteSystemParameter(assortment, no, value);
            return (SendCommand(Command));
        }
        /// <summary>オブジェクトの読込み</summary>
        /// <param name="assortment">表示群</param>
        /// <param name="no">番号</param>
        /// <param name="value">データ</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool GetObject(int assortment, int no, out int value)
        {
            ComReadSystemParameter Command = new ComReadSystemParameter(assortment, no);
            bool ret = SendCommand(Command);
            // Value is copied even when the exchange failed, so callers must check the return
            // value before trusting it.
            value = Command.Value;
            return ret;
        }

        /// <summary>ユーザーパラメタの書込み</summary>
        /// <param name="assortment">表示群</param>
        /// <param name="no">番号</param>
        /// <param name="value">データ</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool SetParameter(int assortment, int no, int value)
        {
            ComWriteUserParameter Command = new ComWriteUserParameter(assortment, no, value);
            return (SendCommand(Command));
        }
        /// <summary>ユーザーパラメタの読込み</summary>
        /// <param name="assortment">表示群</param>
        /// <param name="no">番号</param>
        /// <param name="value">データ</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool GetParameter(int assortment, int no, out int value)
        {
            ComReadUserParameter Command = new ComReadUserParameter(assortment, no);
            bool ret = SendCommand(Command);
            value = Command.Value;
            return ret;
        }

        /// <summary>アンプのバージョン取得</summary>
        /// <param name="main">メイン番号</param>
        /// <param name="sub">サブ番号</param>
        /// <param name="version">バージョン</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool GetAmpVersion(int main, int sub, out string version)
        {
            // The version string is taken from the command regardless of success, as in the other
            // getters that follow this pattern.
            ComGetAmpVersion Command = new ComGetAmpVersion(main, sub);
            bool ret = SendCommand(Command);
            version = Command.Version;
            return ret;
        }
        /// <summary>マシン情報取得</summary>
        /// <param name="model">機種名</param>
        /// <param name="serial">製造番号</param>
        /// <returns>true:正常終了、 false:異常終了</returns>
        public bool GetMachineInfo(out string model, out string serial)
        {
            // If either query fails, both outputs are overwritten with empty strings, discarding a
            // model that was already read.
            if (!GetModel(out model))
            {
                model = string.Empty;
                serial = string.Empty;
                return false;
            }
            if (!GetSerial(out serial))
            {
                model = string.Empty;
                serial = string.Empty;
                return false;
            }
            return true;
        }

        /// <summary>アラーム情報取得</summary>
        /// <param name="errorNo">エラーコード</param>
        /// <param name="warningNo">ワーニングコード</param>
        /// <returns>true:正常終了、 false:異常終了</returns>
        public bool GetAlarmValue(out int errorNo, out int warningNo)
        {
            // Fixed stub: no device query is made, both codes are zero and the result is always
            // false.
            errorNo = 0;
            warningNo = 0;
            return false;
        }

        /// <summary>エンコーダデータ取得</summary>
        /// <param name="encoderID">エンコーダID</param>
        /// <param name="encoderStatus">エンコーダ状態情報</param>
        /// <param name="encoderSingleTurnData">エンコーダシングルターンデータ</param>
        /// <param name="encoderMultiTurnData">エンコーダマルチターンデータ</param>
        /// <returns>true:正常終了、 false:異常終了</returns>
        public bool GetEncoderData(out int encoderID, out int encoderStatus, out int encoderSingleTurnData, out int encoderMultiTurnData)
        {
            // A single command returns all four encoder values. Each output is copied from the
            // command whether or not the exchange succeeded.
            ComGetEncoder Command = new ComGetEncoder();
            bool ret = SendCommand(Command);
            encoderID = Command.EncoderID;
            encoderStatus = Command.Status;
            encoderSingleTurnData = Command.SingleTurnData;
            encoderMultiTurnData = Command.MultiTurnData;
            return ret;
        }

        /// <summary>ドライバの外部信号の入力状況を読み込む</summary>
        /// <returns>外部電源端子等の状態(切断 = "0"または接続 = "1")</returns>
        public int GetPHASE()
        {
            // The success of SendCommand is not checked here. RunModeOn expects this value to be 2
            // before servo-on and 3 after the control-word writes.
            ComRTEX Command = new ComRTEX(0);
            SendCommand(Command);
            return Command.Phase;
        }

        /// <summary>PDS状態（フェーズ）取得</summary>
        /// <returns>取得結果 0:未接続、2:サーボOFF、3:サーボON</returns>
        public int GetPDSState()
        {
            // Only the low six bits of object 0x22/0x03 are returned; for example, a raw 0x63
            // gives 0x23. The read's success flag is not checked.
            GetObject(0x22, 0x03, out int data);
            return data & 0x3f;
        }

        /// <summary>運転モード開始</summary>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool RunModeOn()
        {
            // PDSｽﾃｰﾀｽ確認
            if (!GetObject(0x22, 0x03, out int PDS_state))
            {
                return false;
            }
            // A state whose low four bits are all set, such as 0x2F, blocks run mode before
            // anything is written.
            if ((PDS_state & 0x0F) == 15)
            {
                return false;
            }
            // PHASE状態確認
            if (PHASE != 2)
            {
                return false;
            }
            // サーボON
            if (!SetObject(0x22, 0x09, 0x0001))
            {
                // From here on, every failure path disposes the hold timer before returning false.
                return false;
            }
            // 運転モード保持タイマ起動
            keepRunModeTimer?.Dispose();
            // The timer fires on a thread-pool thread every RunModeInterval, first after one
            // interval. It runs KeepRunMode concurrently with the rest of this method.
            keepRunModeTimer = new Timer(KeepRunMode, null, RunModeInterval, RunModeInterval);

            // SM1 Control Word 設定
            GetObject(0x33, 0x36, out int PDS_smcontorlword);
            // The control word is edited one bit per write. Example starting from 0x09: clear bit
            // 0 gives 0x08, set bit 1 gives 0x0A, set bit 2 gives 0x0E, clear bit 3 gives 0x06.
            uint PDS_Setting = (uint)(PDS_smcontorlword & 0xFFFFFFFE);
            if (!SetObject(0x33, 0x36, (Int32)PDS_Setting))
            {
                keepRunModeTimer?.Dispose();
                return false;
            }
            PDS_Setting = PDS_Setting | 0x02;
            if (!SetObject(0x33, 0x36, (Int32)PDS_Setting))
            {
                keepRunModeTimer?.Dispose();
                return false;
            }
            // IsRunMode is raised before the last control-word write. This lets the polling loop
            // below detect the timer callback clearing it.
            IsRunMode = true;
            PDS_Setting = PDS_Setting | 0x04;
            if (!SetObject(0x33, 0x36, (Int32)PDS_Setting))
            {
                keepRunModeTimer?.Dispose();
                return false;
            }
            // PHASE=3確認
            if (PHASE != 3)
            {
                keepRunModeTimer?.Dispose();
                return false;
            }

            // SM1 Control Word off
            PDS_Setting = PDS_Setting & 0xFFFFFFF7;
            if (!SetObject(0x33, 0x36, (Int32)PDS_Setting))
            {
                keepRunModeTimer?.Dispose();
                return false;
            }

            // ”Switch On”のときは、PDS状態遷移（制御状態）をQ trigger Go state に遷移させる
            GetObject(0x22, 0x02, out PDS_smcontorlword);
            // Only the low nibble of object 0x22/0x02 is replaced by 6, and the upper bits are
            // kept; for example, 0x1234 becomes 0x1236.
            PDS_Setting = (uint)(PDS_smcontorlword & 0xFFFFFFF0);
            PDS_Setting |= 0x06;
            if (!SetObject(0x22, 0x02, (Int32)PDS_Setting))
            {
                keepRunModeTimer?.Dispose();
                return false;
            }

            // PDSｽﾃｰﾀｽ確認
            if (!GetObject(0x22, 0x03, out PDS_state))
            {
                keepRunModeTimer?.Dispose();
                return false;
            }

            // “Operation enable”までループ
            bool ret = false;
            // The loop polls the state every 10 ms for up to 5 seconds. The one-shot timer only
            // serves as a deadline: when it elapses it turns Enabled off and ends the loop.
            using (System.Timers.Timer timer = new System.Timers.Timer(5000))
            {
                timer.AutoReset = false;
                timer.Enabled = true;
                while (timer.Enabled)
                {
                    // Success when the bits selected by mask 0x6F equal 0x21. For example, 0x31 &
                    // 0x6F = 0x21 passes, while 0x33 & 0x6F = 0x23 keeps waiting.
                    if ((PDS_state & 0x6F) == 0x21)
                    {
                        ret = true;
                        break;
                    }
                    // The loop gives up early if the hold timer has cleared IsRunMode, or if the
                    // state reports bit 3, which RunModeOn treats as a failure.
                    if (!IsRunMode || (PDS_state & 0x08) == 0x08)
                    {
                        break;
                    }
                    Thread.Sleep(10);
                    if (!GetObject(0x22, 0x03, out PDS_state))
                    {
                        break;
                    }
                }
                timer.Enabled = false;
            }

            // On timeout or early exit the hold timer is stopped. IsRunMode is left as it was.
            if (!ret)
            {
                keepRunModeTimer?.Dispose();
            }
            return ret;
        }
        /// <summary>運転モード終了</summary>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool RunModeOff()
        {
            // ワークスペース上でサーボONの時はif文内に入る。
            if (isServoOn)
            {
                return false;
            }

            // Disable operation設定
            if (!SetObject(0x22, 0x02, 0))
            {
                return false;
            }
            // SM1 DIS ON
            GetObject(0x33, 0x36, out int PDS_Setting);
            uint PDS_setData = (uint)(PDS_Setting & 0xFFFFFFFE);
            if (!SetObject(0x33, 0x36, (Int32)PDS_setData))
            {
                return false;
            }
            // SM1 RUN OFF
            PDS_setData = PDS_setData & 0xFFFFFFFB;
            if (!SetObject(0x33, 0x36, (Int32)PDS_setData))
            {
                return false;
            }
            // SM1 SON OFF
            PDS_setData = PDS_setData & 0xFFFFFFFD;
            if (!SetObject(0x33, 0x36, (Int32)PDS_setData))
            {
                return false;
            }
            // IsRunMode is cleared and the timer disposed only after all writes succeed. An early
            // return leaves both running.
            IsRunMode = false;
            // 保持タイマ停止
            keepRunModeTimer?.Dispose();
            return true;
        }

        /// <summary>ガントリ調整用パラメータ群の読込み</summary>
        /// <param name="param">ガントリ調整用パラメータ</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool ReadGantryParameters(out GantryParameters param)
        {
            // Fixed stub: the gantry operations here return false without contacting the drive.
            param = null;
            return false;
        }
        /// <summary>ガントリ調整用パラメータ 調整ゲイン無効化命令</summary>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool WriteGantryAdjustmentDisable()
        {
            return false;
        }
        /// <summary>ガントリ調整用パラメータ群の書込み</summary>
        /// <param name="param">ガントリ調整用パラメータ</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool WriteGantryParametersToRAM(GantryParameters param)
        {
            return false;
        }
        /// <summary>ガントリのレーザ同期用パラメータ群を調整用メモリからEEPROMへ書き込む</summary>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool WriteGantryParametersToEEPROM()
        {
            return false;
        }
        /// <summary>ガントリのレーザ同期用パラメータ群を調整用メモリから、レーザオフ時専用EEPROMへ書き込む</summary>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool WriteLaserGantryParametersToEEPROM()
        {
            return false;
        }
        /// <summary>ガントリオプションの制御系パラメータの読込（イレギュラー命令）</summary>
        /// <param name="assort">表示群</param>
        /// <param name="no">番号</param>
        /// <param name="value">データ</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool ReadGantryAxisControlParameter(int assort, int no, out int value)
        {
            value = 0;
            return false;
        }
        /// <summary>ガントリオプションの制御系パラメータの書込（イレギュラー命令）</summary>
        /// <param name="assort">表示群</param>
        /// <param name="no">番号</param>
        /// <param name="value">データ</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        public bool WriteGantryAxisControlParameter(int assort, int no, int value)
        {
            return false;
        }

        /// <summary>アラームリセット</summary>
        /// <returns>非同期処理のタスク</returns>
        public Task<bool> ClearAlarm()
        {
            // Returns an already-completed task with true. No alarm reset is sent to the drive.
            return Task.FromResult(true);
        }

        /// <summary>モータ形式読込</summary>
        /// <param name="value">モータ形式（ロータリ：8、リニア：3）</param>
        /// <returns>true:正常終了、false:異常終了</returns>
        public bool GetMotorType(out int value)
        {
            // Uses a generic read addressed by the MotorType index. The result is checked both
            // through the return value and through command.Result.
            ComReadGenericParameter command = new ComReadGenericParameter(1, 0, 00, 00, (uint)ObjectIndexOperateTypes.MotorType);
            if (!SendCommand(command))
            {
                // -1 is the sentinel written on failure, because the documented valid values are 8
                // and 3.
                value = -1;
                return false;
            }
            if (command.Result != CommandResultTypes.OkResponse)
            {
                value = -1;
                return false;
            }
            value = command.Value;
            return true;
        }
        /// <summary>制御モード読込</summary>
        /// <param name="value">制御モード（クラシックモード：1、ネツトワークモード：65537、フルクローズ系：131073）</param>
        /// <returns>true:正常終了、false:異常終了</returns>
        public bool GetControlMode(out int value)
        {
            // Reads user parameter 0x00/0x01. On failure -1 replaces whatever the command
            // returned.
            if (!GetParameter(0x00, 0x01, out value))
            {
                value = -1;
                return false;
            }
            return true;
        }
        #region -- PrivateMenhod

        /// <summary>接続テスト</summary>
        /// <param name="dev">接続先候補</param>
        /// <param name="usbNo">接続先候補のUSBポート番号</param>
        /// <returns>true:接続成功、false:接続失敗</returns>
        private bool TryConnect(Common.Device dev, int usbNo)
        {
            // On a model or serial mismatch the connection just opened is closed again, so the
            // scan never leaves a wrong device connected.
            if (Connect(usbNo) == ConnectResults.Ok)
            {
                if (GetMachineInfo(out string model, out string serial)
                    && dev.Model.Equals(model)
                    && dev.Serial.Equals(serial))
                {
                    // Stores the matching port back into the caller's device record, so the next
                    // Connect(dev) tries it first.
                    dev.UsbNo = usbNo;
                    return true;
                }
                DisConnect();
            }
            return false;
        }

        /// <summary>命令発行/受信</summary>
        /// <param name="command">送信コマンド</param>
        /// <param name="sendData">送信データ</param>
        /// <returns>受信データ</returns>
        private byte[] SendAndReceive(CommandBase command, byte[] sendData)
        {
            // The receive buffer is sized from the command, and its last byte is the result code
            // that SendCommand reads.
            byte[] buffer = new byte[command.RecieveDataSize];
            // Both arrays are pinned so that the garbage collector cannot move them while the
            // native call uses their raw addresses. The finally block frees the handles on every
            // path.
            GCHandle sendHandle = GCHandle.Alloc(sendData, GCHandleType.Pinned);
            GCHandle recvHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                // Any nonzero return marks the command as ErrorResponse, and an exception marks it
                // as Exception. The buffer is returned in every case, so callers must check
                // command.Result.
                uint ret = NativeMethods.PTUDL_SndCmdAndRcvRsp(handle, command.SendDataSize, sendHandle.AddrOfPinnedObject(), command.RecieveDataSize, recvHandle.AddrOfPinnedObject());
                if (ret == 0)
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
                recvHandle.Free();
            }
            return buffer;
        }

        /// <summary>機種名取得</summary>
        /// <param name="model">応答</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        private bool GetModel(out string model)
        {
            ComGetModel Command = new ComGetModel();
            bool ret = SendCommand(Command);
            model = Command.Model;
            return ret;
        }
        /// <summary>製造番号取得</summary>
        /// <param name="serial">応答</param>
        /// <returns>true: 正常終了、 false:異常終了</returns>
        private bool GetSerial(out string serial)
        {
            ComGetSerial Command = new ComGetSerial();
            bool ret = SendCommand(Command);
            serial = Command.Serial;
            return ret;
        }

        /// <summary>運転モード保持命令</summary>
        /// <param name="source">没</param>
        private void KeepRunMode(object source)
        {
            // Each tick sends a step command carrying an incrementing counter.
            moveCount++;
            ComStepOperation command = new ComStepOperation(9, moveCount, 0, 0, 0);
            if (!SendCommand(command))
            {
                // A failed send clears both flags, which makes a RunModeOn call that is still
                // polling stop waiting.
                isServoOn = false;
                IsRunMode = false;
            }

            // A serial read follows every hold command; its result is discarded.
            GetSerial(out string serial);
        }

        /// <summary>実行保有権要求</summary>
        /// <returns>取得結果 true:正常終了、false:異常終了</returns>
        private bool GetExecutePermission()
        {
            // The argument 1 requests permission and 0 releases it, as ReleaseExecutePermission
            // below shows.
            ComControlExecutePermission command = new ComControlExecutePermission(1);
            return SendCommand(command);
        }
        /// <summary>実行保有権解放</summary>
        /// <returns>取得結果 true:正常終了、false:異常終了</returns>
        private bool ReleaseExecutePermission()
        {
            ComControlExecutePermission command = new ComControlExecutePermission(0);
            return SendCommand(command);
        }


        /// <summary>オブジェクトから電子ギア比を更新</summary>
        /// <returns>true:正常終了、false:異常終了</returns>
        private bool UpdateElectricGearAndResolutionFromObject()
        {
            // Six gear objects are requested in a single exchange. The last two slots address
            // group 0x00, number 0x00, and their values are not read.
            ComReadObjectParameters command = new ComReadObjectParameters(
            new ComReadObjectParameters.InputTypes[8]
            {
            new ComReadObjectParameters.InputTypes(){Assort=0x22,No=0x37},
            new ComReadObjectParameters.InputTypes(){Assort=0x22,No=0x38},
            new ComReadObjectParameters.InputTypes(){Assort=0x22,No=0x3D},
            new ComReadObjectParameters.InputTypes(){Assort=0x22,No=0x3E},
            new ComReadObjectParameters.InputTypes(){Assort=0x22,No=0x40},
            new ComReadObjectParameters.InputTypes(){Assort=0x22,No=0x41},
            new ComReadObjectParameters.InputTypes(){Assort=0x00,No=0x00},
            new ComReadObjectParameters.InputTypes(){Assort=0x00,No=0x00}
            }
            );
            if (!SendCommand(command))
            {
                // A failed read leaves the electronic gear at -1, while the zero-divisor case
                // below resets it to 1. Both cases return false.
                electricGear = -1;
                return false;
            }
            int GFA_SMT2_ElectronicGearNUM = command.Data[0].Value;
            int GFA_SMT2_Electric_Gear = command.Data[1].Value;
            int GFA_SMT2_Numerator_Pos_Command = command.Data[2].Value;
            int GFA_SMT2_Denominator_Pos_Command = command.Data[3].Value;
            int GFA_SMT2_Numerator_Feedback_Output = command.Data[4].Value;
            int GFA_SMT2_Denominator_Feedback_Output = command.Data[5].Value;
            // ゼロ除算回避
            if (GFA_SMT2_Electric_Gear == 0 || GFA_SMT2_Denominator_Pos_Command == 0 || GFA_SMT2_Denominator_Feedback_Output == 0)
            {
                electricGear = 1;
                return false;
            }
            electricGear = (double)((GFA_SMT2_ElectronicGearNUM / GFA_SMT2_Electric_Gear) * (GFA_SMT2_Numerator_Pos_Command / GFA_SMT2_Denominator_Pos_Command)) / (GFA_SMT2_Numerator_Feedback_Output / GFA_SMT2_Denominator_Feedback_Output);

            return true;
        }
        #endregion -- PrivateMenhod
    }
}
