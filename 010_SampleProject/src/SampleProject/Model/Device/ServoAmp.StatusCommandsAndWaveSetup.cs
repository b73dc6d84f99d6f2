/*
 * Runs ServoAmp operations that talk to the drive through Comm: troubleshooting reads (safety
 * check bits, life assessment values, RTEX error counters, alarm supplementary data), alarm and
 * history clearing, connection polling, reboot result classification, operating-state decoding,
 * waveform measurement setup and drive recorder parameter handoff. Most methods build a command
 * object and send it with Comm.SendCommand. A null Comm or a failed send counts as failure. The
 * raw reply is then combined with reference tables from PanatermManager, and the result is stored
 * in TroubleShootingInfo, AlarmAndWarnings or parameter objects. Many operations work only on
 * Childs[0], so at least one motor must exist. Virtual members with empty or constant bodies are
 * override points; waveform reading runs on the 100 ms polling event between
 * StartReadingWaveGraphic and StopReadingWaveGraphic.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;
using System.Windows;
using System.Windows.Input;
using CyleVik;
using CyleVik.Models;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.Alarm;
using SampleProject.Model.Common;
using SampleProject.Model.DeviceInformation;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.MotorAutoSetupControl;
using SampleProject.Model.Monitor;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.TroubleShooting;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using SampleProject.UserControls;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.Drivers.WELVAREX7.A6Command;

namespace SampleProject.Model.Device
{
    /// <summary>
    /// サーボアンプ管理クラス
    /// </summary>
    public partial class ServoAmp : ViewModel.ViewModelBase, IDeviceTreeItem
    {

        #region 基本パターン

        /// <summary>
        /// アラーム詳細、履歴情報をドライブから取得する
        /// </summary>
        /// <returns></returns>
        public virtual bool GetSafetyCheckError()
        {
            //共通のサーボアンプ情報格納 //A6以降は基本使用してない
            ComGetSafetyCheckError command = new ComGetSafetyCheckError();
            // A missing Comm and a failed send both return false before any reply field is read,
            // so TroubleShootingInfo keeps its previous safety check list.
            if (Comm == null || !Comm.SendCommand(command))
            {
                return false;
            }
            // Each index of this array is an error number: a true at index i means error No i is
            // active, and it is matched against the DB table by that number below.
            bool[] errorValues = command.SafetyCheckError;

            // For models other than A6, the upper half of the bit array is taken from a second
            // command.
            if (!this.IsA6)
            {
                ComGetSafetyCheckErrorA7 command2 = new ComGetSafetyCheckErrorA7();
                if (Comm == null || !Comm.SendCommand(command2))
                {
                    return false;
                }
                bool[] errorValues2 = command2.SafetyCheckError;
                // Bits 16 to 31 of the first reply are overwritten with the same positions of the
                // A7 reply, while bits 0 to 15 stay as read; both arrays need at least 32 entries.
                for (int i = 0; i < 16; i++)
                {
                    errorValues[i + 16] = errorValues2[i + 16];
                }
            }


            // The reference table is chosen by productNo; if it cannot be loaded the method fails
            // even though the drive answered.
            var safetyCheckInfoList = PanatermManager.Instance.GetSafetyCheckErrorInfo(this.productNo);
            if (safetyCheckInfoList == null) { return false; }

            var errorList = new List<SafetyCheckErrorInfo>();
            for (int i = 0; i < errorValues.Length; i++)
            {
                // Example: bits 3 and 17 set gives a list with the table entries whose No is 3 and
                // 17, in ascending bit order; when no entry has that No, FirstOrDefault adds null.
                if (errorValues[i])
                {
                    var no = i;
                    errorList.Add(safetyCheckInfoList.Where(x => x.No == no).FirstOrDefault());
                }
            }
            // No active bit also returns false and leaves the stored list untouched, so false here
            // does not by itself mean a communication failure.
            if (errorList.Count == 0) { return false; }

            TroubleShootingInfo.SafetyCheckErrorInfo = errorList;

            return true;
        }

        /// <summary>
        /// 寿命診断障害項目　一覧取得
        /// </summary>
        /// <returns></returns>
        public virtual bool GetLifeAssessmentInfo()
        {
            ComGetLifeAssessment command = new ComGetLifeAssessment();
            // The comparison with true leaves the test equal to a failed send, so both a null Comm
            // and a failed send end the call here.
            if (Comm == null || !Comm.SendCommand(command) == true)
            {
                return false;
            }

            // The raw values are passed on unscaled; GetLifeAssessmentInfoFromDB applies the DB
            // scaling and display format by position.
            List<double> valueList = command.GetDataList();

            List<LifeAssessmentInfo> dataInfoList;
            // On any DB problem the previously stored LifeAssessmentInfo is kept, because the
            // assignment below is skipped.
            if (!GetLifeAssessmentInfoFromDB(valueList, out dataInfoList)) return false;

            //Entity に格納
            TroubleShootingInfo.LifeAssessmentInfo = dataInfoList;
            return true;
        }

        /// <summary>
        /// 寿命診断の取得情報にDBの情報を追加し情報を作成
        /// </summary>
        /// <param name="valueList">アンプから取得した値一覧</param>
        /// <param name="list">作成した情報一覧</param>
        public virtual bool GetLifeAssessmentInfoFromDB(List<double> valueList, out List<LifeAssessmentInfo> list)
        {
            // The out list is created before any check, so callers get an empty list rather than
            // null when false is returned.
            list = new List<LifeAssessmentInfo>();
            var dbList = PanatermManager.Instance.GetLifeAssessmentDB(this.productNo);

            // The DB table supplies name, scaling and unit per position, so entry k of dbList
            // describes entry k of valueList.
            if (dbList == null)//L2035 Life assessment information reference acquisition
            {
                P7Log.Print(P7LogTypes.Abnormal, "寿命診断のDBが取得できない");
                return false;
            }

            int itemCount = 10;
            // Exactly the first 10 entries are used; extra DB entries are ignored, and valueList
            // must also hold at least 10 values, since it is indexed the same way.
            if (dbList.Count < itemCount) //DBの項目数が10未満なら中断　仕様変更などにより変わる可能性あり
            {
                P7Log.Print(P7LogTypes.Abnormal, "寿命診断のDBの項目数が想定より少ない");
                return false;
            }

            // One format string per position; positions 0, 4, 5 and 6 show one decimal place, the
            // others show whole numbers.
            string[] formatList = new string[itemCount];
            formatList[0] = "{0:#####0.0}";
            formatList[1] = "{0:##0}";
            formatList[2] = "{0:#########0}";
            formatList[3] = "{0:#########0}";
            formatList[4] = "{0:#####0.0}";
            formatList[5] = "{0:##0.0}";
            formatList[6] = "{0:##0.0}";
            formatList[7] = "{0:##0}";
            formatList[8] = "{0:##0}";
            formatList[9] = "{0:#########0}";

            for (int valueCount = 0; valueCount < itemCount; valueCount++)
            {
                //情報に格納
                LifeAssessmentInfo info = new LifeAssessmentInfo();
                info.Name = dbList[valueCount].Name;
                // The displayed value is the raw value times the DB scaling, e.g. raw 1234 with
                // Scaling 0.1 gives 123.4, which position 0's format prints as "123.4".
                info.Value = valueList[valueCount] * dbList[valueCount].Scaling;
                info.StringValue = string.Format(formatList[valueCount], info.Value);
                info.Unit = dbList[valueCount].Unit;
                //リストに格納
                list.Add(info);
            }
            return true;
        }

        /// <summary>
        /// ドライブから通信エラー情報を取得します
        /// </summary>
        /// <returns></returns>
        public virtual bool GetConnectionError()
        {
            // The command reply carries the five RTEX error counters copied into the list below.
            ComGetConnectionError command = new ComGetConnectionError();
            if (Comm == null || !Comm.SendCommand(command) == true)
            {
                return false;
            }
            // 情報一覧の取得
            var dbList = PanatermManager.Instance.GetRtexComErrorDB();
            // The DB table, not the command, decides names, units and order of the displayed rows.
            if (dbList == null) return false; //DB取得に失敗したら中断

            // One row is made per DB entry, with value left unset; the writes below then fill rows
            // 0 to 4 from the counters, so the table must have at least five entries and any
            // further rows keep their default value.
            List<ConnectionErrorInfo> connectionErrorInfoList = dbList.Select((item, valueCount) => new ConnectionErrorInfo
            {
                Name = item.Name,
                Unit = item.Unit
            }).ToList();

            //読込んだ値を情報に格納

            connectionErrorInfoList[0].Value = command.RtexErrorCount1;
            connectionErrorInfoList[1].Value = command.RtexErrorCount2;
            connectionErrorInfoList[2].Value = command.RtexErrorTimeoutCount;
            connectionErrorInfoList[3].Value = command.RtexErrorCyclicDataCount;
            connectionErrorInfoList[4].Value = command.RtexErrorUpdateCounterCount;

            // The stored list replaces the previous one only after all five counters have been
            // written.
            TroubleShootingInfo.ConnectionErrorInfo = connectionErrorInfoList;
            return true;
        }

        /// <summary>
        /// ドライブから付帯情報を取得し、アラームの付帯情報として格納
        /// </summary>
        /// <returns></returns>
        public void UpdateSupplementaryInfo()
        {

            // One DB row per supplementary field, giving Id, name, unit, display order, scaling
            // and byte size; without it no alarm entry is touched.
            var option = PanatermManager.Instance.GetErrorAdditionalInformationDB(this.ProductNo);

            if (option == null)
            {
                return;
            }

            //<<アラームと警告の付帯情報更新>>
            for (int alarmCount = 0; alarmCount < AlarmAndWarnings.AlarmList.Length; alarmCount++)
            {
                //アラーム及び警告の付帯情報は、4つしか更新しない
                if (alarmCount < 4)
                {
                    //取得の失敗は見ない
                    if (!this.AmpInfo.Update(alarmCount))
                    {
                        // On a failed read the slot is skipped and keeps whatever items it had
                        // before, rather than being cleared.
                        P7Log.Print(P7LogTypes.Abnormal, String.Format("付帯情報の更新に失敗 履歴番号:{0}", alarmCount));
                        continue;
                    }
                    // AmpInfo now holds the raw supplementary words of history slot alarmCount,
                    // read by the Update call just above.
                    var amp = this.AmpInfo;

                    if (amp != null)
                    {
                        //ドライブから取得した付帯情報はバイト配列なので、DBの情報と読み替えながら格納する
                        AlarmAndWarnings.AlarmList[alarmCount].IncidentalItemList.Clear();

                        //表示順は-1以下（アドレス減少エラー）は表示対象外
                        Enumerable.Range(0, option.Count()).ToList().ForEach(v =>
                        {
                            // The item list is rebuilt from scratch with one item per DB row in DB
                            // order, so the value loop below can address items by index.
                            AlarmAndWarnings.AlarmList[alarmCount].IncidentalItemList.Add(new IncidentalItem(option[v].Id,
                                                                                                              option[v].Name,
                                                                                                              option[v].Unit,
                                                                                                              option[v].ViewOrder,
                                                                                                              option[v].Scaling));
                        });

                        // itemCountA indexes the display items and itemCountB indexes the raw
                        // 32-bit words in IncidentalInformations; they advance together for
                        // ordinary fields.
                        int itemCountA = 0;
                        int itemCountB = 0;
                        for (int itemCount = 0; itemCount < option.Count; itemCount++)
                        {
                            // A field wider than 8 bytes consumes Size/4 raw words (Size 16 skips
                            // 4 words) but gets no value and does not advance itemCountA, so later
                            // values are written at itemCountA rather than at their own DB row
                            // position.
                            if (option[itemCount].Size > 8)
                            {
                                itemCountB = itemCountB + (option[itemCount].Size / 4);
                                continue;
                            }

                            // Id 0x24 takes two raw words: the one before itemCountB and the one
                            // at itemCountB.
                            if (option[itemCount].Id == 0x24)//IO状態はフォーマットが違う
                            {
                                long value0 = amp.IncidentalInformations[itemCountB - 1] ?? 0 & 0xffffffff;
                                long value1 = amp.IncidentalInformations[itemCountB] ?? 0 & 0xffffffff;
                                // On a little-endian host, the low 4 bytes of value0 become bytes
                                // 0 to 3 and the low 4 bytes of value1 become bytes 4 to 7, so
                                // value0 is the lower half of the resulting 64-bit number.
                                byte[] byteData = new byte[8];
                                byte[] srcData0 = BitConverter.GetBytes(value0);
                                byte[] srcData1 = BitConverter.GetBytes(value1);
                                Array.Copy(srcData0, 0, byteData, 0, 4);
                                Array.Copy(srcData1, 0, byteData, 4, 4);
                                AlarmAndWarnings.AlarmList[alarmCount].IncidentalItemList[itemCountA - 1].Value = BitConverter.ToInt64(byteData, 0);
                                itemCountA = itemCountA + 1;
                                itemCountB = itemCountB + 1;
                                continue;
                            }
                            // Ordinary fields take one raw word each; a null word is stored as 0,
                            // and scaling is not applied here but handed to IncidentalItem.
                            AlarmAndWarnings.AlarmList[alarmCount].IncidentalItemList[itemCountA].Value = amp.IncidentalInformations[itemCountB] ?? 0;
                            itemCountA = itemCountA + 1;
                            itemCountB = itemCountB + 1;
                        }

                        // Only non-A6 models get an occurrence timestamp for the slot.
                        if (!this.IsA6)
                        {
                            this.SetAlarmOccurTimestamp(alarmCount);
                        }

                        //指定範囲外のリストは表示しない
                        AlarmAndWarnings.AlarmList[alarmCount].IncidentalItemList = AlarmAndWarnings.AlarmList[alarmCount].IncidentalItemList
                                                                                                    .Where(x => x.ViewOrder >= 0)
                                                                                                    .OrderBy(x => x.ViewOrder).ToList();
                    }
                    // Before reaching this point the items are filtered to ViewOrder 0 or above
                    // and sorted by ViewOrder; the continue skips the clear that is meant for
                    // slots 4 and up.
                    continue;

                }
                // Slots from index 4 onward are always emptied, so only the four newest history
                // slots show supplementary data.
                AlarmAndWarnings.AlarmList[alarmCount].IncidentalItemList.Clear();
            }
        }

        /// <summary>
        /// ドライブから発生中のアラームを取得する
        /// </summary>
        /// <returns></returns>
        public virtual void GetAlarmHistories()
        {
        }

        /// <summary>
        /// ドライブの発生中のアラーム消去を行う
        /// </summary>
        /// <returns></returns>
        public bool ClearAlarm()
        {
            //<<感度解析異常時アラームリセットコマンドの送信>>
            ComAlarmClear command = new ComAlarmClear();
            // Success needs three things in order: a Comm, a sent command, and a zero error code
            // in the reply.
            return Comm != null && Comm.SendCommand(command) && command.ErrorResultCode == 0;
        }

        /// <summary>
        /// Comである程度上位にあるアラームのメモリを初期化
        /// DB更新前　A6〜σ7であったコマンド
        /// </summary>
        /// <returns></returns>
        public bool ClearAlarmHistory()
        {
            //<<アラーム、警告履歴の初期化>>
            ComClearAlarmHistory command = new ComClearAlarmHistory();

            // A send failure is logged and returns false; after a successful send the reply's
            // error code decides the result.
            if (Comm == null || !Comm.SendCommand(command))
            {
                P7Log.Print(P7LogTypes.Abnormal, "エラー");
                return false;
            }
            // Any nonzero error code from the drive means the history was not cleared.
            return command.ErrorResultCode == 0;
        }

        /// <summary>
        /// Comである程度上位にあるアラームのメモリを初期化
        /// A6-32とA6-34間で排他とするコマンド
        /// </summary>
        /// <returns></returns>
        public bool ClearSystemAlarmHistory()
        {
            // Same send-then-check-code pattern as ClearAlarmHistory, but with the system history
            // command.
            ComClearSystemAlarmHistory command = new ComClearSystemAlarmHistory();

            if (Comm == null || !Comm.SendCommand(command))
            {
                P7Log.Print(P7LogTypes.Abnormal, "エラー");
                return false;
            }
            // Zero error code is the only success value.
            return command.ErrorResultCode == 0;
        }

        /// <summary>
        /// 接続断
        /// </summary>
        /// <returns></returns>
        public bool DisConnected()
        {
            // With no Comm there is nothing to close, so this counts as already disconnected.
            if (Comm == null)
            {
                return true;
            }
            // The execution right held for this amp is released before the link is closed.
            PanatermManager.Instance.ReleaseExecutionRight(this);
            return Comm.DisConnect();
        }

        /// <summary>
        /// 接続管理ポーリング
        /// </summary>
        public void ConnectionPolling()
        {
            // Polling is gated by IsPolling; when it is false, connection state, amp status and
            // encoder state are all left as they are.
            if (!IsPolling)
            {
                return;
            }

            bool lockTaken = false;
            try
            {
                // The zero timeout makes an overlapping poll return at once instead of waiting, so
                // at most one poll body runs at a time and skipped ticks are not queued.
                System.Threading.Monitor.TryEnter(pollingLock, 0, ref lockTaken);
                if (lockTaken)
                {
                    //接続状態の更新
                    bool oldOnline = IsOnline;

                    //オフライン動作中ではない場合に接続状態を更新する
                    //オフライン動作中は別でオフラインかどうかチェックしている
                    if (IsMock || !IsOfflineMode)
                    {
                        // Online state is refreshed only for mock devices or when not in offline
                        // mode; in offline mode IsOnline is kept as it is here.
                        UpdateOnlineState();
                    }

                    // Amp status, motor type and linear scale type are read only while online,
                    // because they need the drive to answer.
                    if (IsOnline)
                    {
                        //アンプ状態取得
                        UpdateAmpStatus();

                        //モータ種別から情報格納するデータを変更する
                        UpdateMotorType();

                        //リニアスケール接続種別から情報格納するデータを変更する
                        UpdateLinearAmpMotorType();
                    }

                    //エンコーダ状態の更新
                    UpdateEncoderStatus();

                    //接続状態が切り替わった場合は関連する画面を閉じる
                    if (oldOnline != IsOnline)
                    {
                        //自動調整の再接続
                        if (motorAutoSetupControl.IsWindowVisible)
                        {
                            // The auto setup window is refreshed only when its target is this amp.
                            if (motorAutoSetupControl.TargetAmp?.Equals(this) == true)
                            {
                                // Runs on any change of IsOnline, to online or to offline.
                                motorAutoSetupControl.UpdateAmpState();
                            }
                        }

                        // Only on a change to online is a servo OFF command sent to the first
                        // motor.
                        if (IsOnline)
                        {
                            //店頭デモにて再接続タイミングでサーボOFFコマンドを発行する
                            Childs[0].SendServoOFFCommand();
                        }

                        // Raised with a null sender and this amp as the argument, and only when
                        // IsOnline actually changed during this poll.
                        if (ConnectionChanged != null)
                        {
                            // 更新イベント発行
                            ConnectionChanged(null, this);
                        }
                    }

                    //自動調整の再接続
                    if (motorAutoSetupControl.IsReConnect && IsReConnectParameterLoad)
                    {
                        // Resume runs on every poll while the reconnect and parameter-load flags
                        // are set and this amp is the target, not only on a state change.
                        if (motorAutoSetupControl.TargetAmp?.Equals(this) == true)
                        {
                            motorAutoSetupControl.ConnectResume();
                        }
                    }
                }
            }
            catch
            {
                //固有のドライバエラーなどが発生した場合は例外キャッチし、接続を切ります
                //拡張性が高く網羅するのは難しいのでCatchAllに
                //基本的にケアしているのでCatchAllにならないようにすることを推奨

            }
            finally
            {
                if (lockTaken)
                {
                    // The lock is released only if TryEnter took it, so a skipped poll never exits
                    // a lock it does not own.
                    System.Threading.Monitor.Exit(pollingLock);
                }
            }
        }

        /// <summary>
        /// オンライン状態更新
        /// ※各アンプクラスのインスタンスを取りたい時は、Pn7Docomentにキャストして使用する
        /// </summary>
        public virtual void UpdateOnlineState()
        {
        }

        /// <summary>
        /// アンプ状態更新
        /// ※各アンプクラスのインスタンスを取りたい時は、Pn7Docomentにキャストして使用する
        /// </summary>
        public virtual void UpdateAmpStatus()
        {
        }

        /// <summary>
        /// エンコーダ情報取得
        /// </summary>
        /// <returns></returns>
        public void GetEncoderInfo()
        {
            // The encoder info is refreshed first, so the resolution copied next comes from the
            // latest read.
            EncoderInfo.Update();
            // The first motor's pulses per rotation follow the encoder resolution.
            Childs[0].PulsePerRotate = EncoderInfo.ResolutionNum;
        }

        #endregion

        #region サーボON

        /// <summary>
        /// ※注意　サーボアンプ単位で処理はします
        /// 対象のサーボアンプ全てのサーボ状態変更フラグがなくなるまでサーボ状態判定となる
        /// NOTE 受け取って別途サーボ判定を取る位置情報をもたないとここが手動/調整/モニタのどこからサーボON状態を取ってきているか、問題になる
        /// </summary>
        /// <param name="sender"></param>
        public void ServoStateChangeEventHandler(object sender, bool isServoOn_)
        {
            // The value passed in is set first but then replaced by the child check below, so the
            // final IsServoOn depends only on the motors.
            this.IsServoOn = isServoOn_;

            // The amp counts as servo on if any motor is; with no motors the result is false.
            foreach (var motor in Childs)
            {
                if (motor.IsServoOn)
                {
                    this.IsServoOn = true;
                    return;
                }
            }

            this.IsServoOn = false;
        }

        #endregion

        #region リブートコマンド

        /// <summary>
        /// Here no command is sent and the call always reports success; model-specific overrides do
        /// the actual reboot.
        /// </summary>
        public virtual bool Reboot(Motor motor, out RebootErrorType rebootErrorType, RebootMode rebootMode = RebootMode.Config)
        {
            rebootErrorType = RebootErrorType.Success;
            return true;
        }
        #endregion

        #region リブート関連


        /// <summary>
        /// Rebootコマンドの結果からエラー種類を判別
        /// </summary>
        /// <param name="errorCode">Rebootコマンドのエラーコード</param>
        /// <param name="commandResultType">Rebootコマンド送信結果</param>
        /// <returns>Rebootのエラー種類</returns> 
        public RebootErrorType GetRebootErrorType(byte errorCode, CommandResultTypes commandResultType)
        {
            // Timeout and CommandNotPossible are reported as TimeoutError whatever the error code
            // is.
            if (commandResultType == CommandResultTypes.Timeout || commandResultType == CommandResultTypes.CommandNotPossible)
            {
                return RebootErrorType.TimeoutError;
            }
            else if (errorCode > 0 || commandResultType != CommandResultTypes.OkResponse)
            {
                // Example: error code 0x21 gives 0x21 & 0xA0 = 0x20, so CommandError; 0x01 gives
                // 0, so AnotherError; 0 with OkResponse falls through to Success.
                if ((errorCode & 0xA0) != 0)
                {
                    return RebootErrorType.CommandError;//コマンド不可
                }
                return RebootErrorType.AnotherError;//通信エラー、ハードウェアエラー
            }
            else
            {
                return RebootErrorType.Success;
            }
        }
        /// <summary>
        /// EtherCAT状態取得コマンド(A6非対応、A7以降対応)
        /// </summary>
        /// <returns></returns>
        public bool GetEtherCatState(out byte phase)
        {
            // The command is sent to the first motor's axis.
            ComEtherCatState command = new ComEtherCatState(Childs[0].AxisNo);
            var ret = Comm != null && Comm.SendCommand(command);
            // phase is 0 whenever the send fails or there is no Comm, so callers must check the
            // return value before using it.
            phase = 0;
            if(ret) phase = command.Phase;
            return ret;
        }
    
        /// <summary>
        /// 通信再開始　A7以降対応
        /// A6ホーム追従試験の通信復帰、RebootをA6以外で行うために仮保存した処理
        /// </summary>
        public virtual void GetEtherCatState()
        {

        }
        #endregion

        #region 動作状態表示関連

        /// <summary>
        /// 動作状態取得
        /// </summary>
        /// <returns>PDSState.Unknown コマンド失敗,PDSState.Undefined 該当状態なし</returns>
        public virtual void GetPDSState(Motor motor)
        {
            // 動作状態取得コマンド(A6フィールドバス用コマンド)
            //※デバイス上の内部変数IDは異なる可能性はあるので、Paramを都度管理する仕組みがよい
            var stateParam = motor.DisplayParameters.Where(x => x.ObjectCode != null && x.ObjectCode.Contains(AmpStateMainIndex)).FirstOrDefault();
            // Without a display parameter whose ObjectCode contains AmpStateMainIndex, the state
            // is Unknown and nothing is read.
            if (stateParam != null)
            {
                long param;
                // A failed parameter read also gives Unknown, unlike the no-match case below.
                if (!ReadParameter(stateParam, out param))
                {
                    PDSState = PDSState.Unknown;
                    return;
                }

                //パラメータを読むと32bitで返ってくる
                bool ledDecided = false;
                // Each mask entry holds (mask bits, expected value, state); the first entry where
                // param AND mask equals the expected value wins, so the order of
                // servoAmpStateMasks decides overlaps.
                foreach (var mask in servoAmpStateMasks)
                {
                    var maskedParam = param & mask.Item1;
                    if (maskedParam == mask.Item2)
                    {
                        PDSState = mask.Item3;
                        ledDecided = true;
                        break;
                    }
                }

                //取得した32bitで　一致するマスクがなかった場合はUndifinedを返す
                if (ledDecided == false)
                {
                    // A successful read that matches no mask gives Undefined, which keeps it apart
                    // from a read failure.
                    PDSState = PDSState.Undefined;
                    return;
                }

            }
            else
            {
                PDSState = PDSState.Unknown;
            }
        }


        /// <summary>
        /// 波形計測情報をドライブ上のパラメータとしてコピー
        /// </summary>
        /// <param name="src">波形計測情報</param>
        /// <returns>コピーが実行されたら真</returns>
        public bool CopyToDisplayParameter(WaveGraphicData src)
        {
            bool ret = false;
            // Only the first motor's display parameters are updated.
            foreach (Parameter ampPara in Childs[0].DisplayParameters)
            {
                // Matching here is by Id only; the overload with outOfRangeFlag also checks name,
                // unit and input type.
                WaveGraphicData.LightParameter param =
                    src.Parameters.Where(s => s.Id == ampPara.Id).FirstOrDefault();
                // SYSTEM parameters are copied only in maker mode; other types are copied in any
                // mode.
                if (param != null)
                {
                    //メーカーモードで必要な場合はコピーする
                    if (PanatermManager.Instance.IsMakerMode ||
                        ampPara.ParameterType != ParameterType.SYSTEM)
                    {
                        //値が違う場合だけコピーを実行してtrueを返す
                        if (ampPara.Value != param.Value)
                        {
                            ampPara.Value = param.Value;
                            // The return value is true if at least one parameter value changed;
                            // equal values are not written again.
                            ret = true;
                        }
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// 波形計測情報をドライブ上のパラメータとしてコピー
        /// </summary>
        /// <param name="src">波形計測情報</param>
        /// <returns>コピーが実行されたら真</returns>
        public bool CopyToDisplayParameter(WaveGraphicData src, out bool outOfRangeFlag)
        {
            // Same copy rules as the overload above, plus a range check against each target
            // parameter's Max and Min.
            bool ret = false;
            outOfRangeFlag = false;
            foreach (Parameter ampPara in Childs[0].DisplayParameters)
            {
                WaveGraphicData.LightParameter param =
                    src.Parameters.Where(s =>
                                            s.Id == ampPara.Id &&
                                            s.Name == ampPara.Name &&
                                            s.Unit == ampPara.Unit &&
                                            s.InputType == ampPara.InputType).FirstOrDefault();
                // Only a source parameter matching on Id, Name, Unit and InputType is used, so a
                // same-Id entry with a different unit is skipped.
                if(param != null)
                {
                    //メーカーモードで必要な場合はコピーする
                    if (PanatermManager.Instance.IsMakerMode ||
                        ampPara.ParameterType != ParameterType.SYSTEM)
                    {
                        //値が違う場合だけコピーを実行してtrueを返す
                        if (ampPara.Value != param.Value)
                        {
                            long value = param.Value;
                            // Offline, an out-of-range value is kept as is and only flagged;
                            // online, it is clamped to the nearest limit and flagged.
                            if(IsOfflineMode)
                            {
                                //オフライン時はMax,Min更新しない
                                if (ampPara.Max < value)//Max値超で内部保持値
                                {
                                    outOfRangeFlag = true;
                                }
                                else if (ampPara.Min > value)//Min値未満で内部保持値
                                {
                                    outOfRangeFlag = true;
                                }
                            }
                            else
                            {
                                //オフライン時以外はMax,Minで更新
                                if (ampPara.Max < value)//Max Min範囲外なら、Max値適用　本来は内部保持値を表示するのが正しい
                                {
                                    // Example online: Max 1000 and a source value 1500 stores 1000
                                    // and sets the flag; offline the same input stores 1500 and
                                    // sets the flag.
                                    value = ampPara.Max;
                                    outOfRangeFlag = true;
                                }
                                else if (ampPara.Min > value)//Max Min範囲外なら、Min値適用　本来は内部保持値を表示するのが正しい
                                {
                                    value = ampPara.Min;
                                    outOfRangeFlag = true;
                                }
                            }
                            // The flag is only ever set for parameters whose value actually
                            // differs and is copied; a matching value is never range-checked.
                            ampPara.Value = value;
                            ret = true;
                        }
                    }
                }
            }
            return ret;
        }



        #endregion

        #region 簡易取り込みコマンド


        /// <summary>
        /// 外部アブソ情報消去コマンド(26-41)
        /// 本題dコマンドは主軸のみに送る
        /// </summary>
        /// <returns></returns>
        public bool DetachAmpIo(Motor motor, byte outputSignal, bool isReverse, out byte errorCode)
        {
            // errorCode stays 0 unless a real command is sent.
            errorCode = 0;

            ComDetachAmpIo command = new ComDetachAmpIo
            {
                OutputSignal = outputSignal,
                IsReverse = isReverse
            };
            var ret = true;

            // With a mock Comm nothing is sent; the result is forced to OkResponse and the
            // simulated device is switched to absolute output mode if it exists.
            if (Comm is MockCom)
            {
                errorCode = 0;
                command.Result = CommandResultTypes.OkResponse;
                //モック用処理　振動抑制を解除[アブソバルス出力方式]
                var mock = MockManager.Instance.GetMockDevice(ProductNo, SerialNo);
                if (mock != null)
                {
                    mock.IsAbsOutputMode = true;
                }
            }
            else
            {
                // On real hardware, a send failure or a nonzero drive error code makes the call
                // return false, and the code is passed back either way.
                ret = Comm != null && Comm.SendCommand(command);
                errorCode = command.ErrorResultCode;
                if(errorCode != 0)
                {
                    ret = false;
                }
            }

            return ret;
        }
        #endregion

        #region 内部変数一括取得コマンド

        /// <summary>
        /// ステータス情報一括取得コマンド(93-17)
        /// </summary>
        /// <param name="axisNo">制御対象軸番</param>
        /// <returns></returns>
        public virtual AmpState GetReadArrays(byte axisNo, byte[] pinList = null)
        {
            // The command is built for the given axis with its own default pin list.
            ComBulkReadArray command = new ComBulkReadArray(axisNo);
            if (pinList != null)
            {
                // A supplied pin list must be at least as long as the command's list; only its
                // first PinNoList.Length entries are copied, and a shorter list returns null
                // without sending.
                if (pinList.Length < command.PinNoList.Length)
                {
                    return null;
                }
                for (int i = 0; i < command.PinNoList.Length; i++)
                {
                    command.PinNoList[i] = pinList[i];
                }
            }
            // The decoded state is returned only after a successful send; on failure the error is
            // logged and null is returned.
            if (Comm != null && Comm.SendCommand(command))
            {
                return command.State;
            }
            P7Log.Print(P7LogTypes.Abnormal, "内部変数一括読み込みエラー");
            return null;
        }

        /// <summary>
        /// ステータス情報一括取得コマンド(93-17)
        /// </summary>
        /// <param name="axisNo">制御対象軸番</param>
        /// <returns></returns>
        public ExtendLogicalSignals GetLogicalSignals(byte axisNo = 0)
        {
            // axisNo defaults to 0; a failed send returns null, so callers must null-check the
            // result.
            ComGetLogicalSignals command = new ComGetLogicalSignals(axisNo);
            if (Comm != null && Comm.SendCommand(command))
            {
                return command.ExtendLogicalSignalsState;
            }
            P7Log.Print(P7LogTypes.Abnormal, "内部変数一括読み込みエラー");
            return null;
        }

        #endregion

        #region ブロック動作No.読み込みコマンド

        /// <summary>
        /// ブロック動作No.読み込みコマンド(A6固有)
        /// </summary>
        /// <param name="motor">対象の軸</param>
        /// <returns></returns>
        public bool GetActiveBlockNo(Motor motor, out int blockNo)
        {
            // A MODBUS_DATA general-purpose read with fixed expansion fields; the result value is
            // taken as the block number.
            ComGeneralPurpose command = new ComGeneralPurpose(Expansion1Classification.MODBUS_DATA)
            {
                FuncNo = 0,
                Expansion1 = 6,
                Expansion2 = 22,
                Expansion3 = 68,
                Expansion4 = 0
            };

            if (Comm == null || !Comm.SendCommand(command))
            {
                P7Log.Print(P7LogTypes.Abnormal, "ブロック動作No.読み込みエラー");
                // blockNo is 0 on failure, so the return value, not the number, tells failure
                // apart.
                blockNo = 0;
                return false;
            }
            blockNo = command.ResultValue;
            return true;
        }

        #endregion

        /// <summary>
        /// 波形計測を開始
        /// </summary>
        /// <param name="isSingleTrigger"></param>
        public void StartReadingWaveGraphic(bool isSingleTrigger, bool isExcutedFromA7Tuning = false,
            bool isExecuteFromAITuning = false)
        {
            // Flags are set before subscribing, so the first 100 ms tick already sees the new
            // measuring state.
            IsMeasuring = true;
            IsMeasurementCompleted = false;
            IsSingleTrigger = isSingleTrigger;
            IsMeasuringFromA7Tuning = isExcutedFromA7Tuning;

            IsMeasuringFromAITuning = isExecuteFromAITuning;

            // Removing before adding keeps exactly one subscription, so repeated starts do not
            // make GetWaveGraphicData run twice per tick.
            PollingManager.Instance.Event_Every100ms -= GetWaveGraphicData;
            PollingManager.Instance.Event_Every100ms += GetWaveGraphicData;
        }

        /// <summary>
        /// 波形計測を停止
        /// </summary>
        public void StopReadingWaveGraphic(bool isCompletedSingle = false)
        {
            // Unsubscribing first stops further data reads while the final status is decided.
            PollingManager.Instance.Event_Every100ms -= GetWaveGraphicData;

            //データ取得前に計測状態でエラーになった(タイムアウト、解放失敗等)
            if (!IsMeasurementCompleted && !IsMeasuring)
            {
                // Error is chosen only when IsMeasuring was already false on entry without a
                // completed measurement, since this method clears IsMeasuring only further down.
                WaveMeasurementStatus = WaveMeasurementStatus.Error;
            }

            //単発発動で単発をしていなかったら完了しない
            if (WaveMeasurementStatus != UserControls.Pt7DeviceTree.WaveMeasurementStatus.Error)
            {
                // Ok needs both a completed measurement and a caller that reports the single
                // trigger as done; every other non-error case becomes Non, and an earlier Error
                // stays Error.
                if (isCompletedSingle != false && IsMeasurementCompleted == true)
                {
                    WaveMeasurementStatus = WaveMeasurementStatus.Ok;
                }
                else
                {
                    WaveMeasurementStatus = WaveMeasurementStatus.Non;
                }
            }

            IsMeasuring = false;
            IsMeasuringFromA7Tuning = false;
            IsMeasuringFromAITuning = false;
            // Binding parameters are applied from the last captured data set only when there was
            // no error, the measurement was not single trigger, and at least one data set exists.
            if (WaveMeasurementStatus != WaveMeasurementStatus.Error)
            {
                //オートチューニング波形取得後に更新　単発発動以外、かつTuningPage起動時
                if (!IsSingleTrigger && WaveGraphicDataList.Count > 0)
                {
                    SetWaveGraphicBindingParameters(WaveGraphicDataList.Last(), true);
                }
            }
        }

        /// <summary>
        /// 波形計測パラメタの取得
        /// </summary>
        /// <param name="waveGraphicParameter"></param>
        /// <returns></returns>
        public bool GetWaveGraphicParameter(WaveGraphicParameter waveGraphicParameter)
        {
            // A minimum sampling cycle of 0 means the read failed, and the remaining reads are
            // skipped.
            waveGraphicParameter.SamplingCycleMin = GetSamplingCycleMin();
            if (waveGraphicParameter.SamplingCycleMin == 0)
            {
                return false;
            }

            //ブート時波形選択取得
            if (!GetBootWaveGraphic(waveGraphicParameter))
            {
                // The reads run in order boot wave, wave, digital output; the first failure stops
                // the chain, so fields read before it keep their new values.
                return false;
            }

            //波形選択取得
            if (!GetWaveGraphic(waveGraphicParameter))
            {
                return false;
            }

            //デジタル出力モード取得
            if (!GetDigitalSignalPackage(waveGraphicParameter))
            {
                return false;
            }
            return true;
        }


        /// <summary>
        /// 波形計測パラメタをドライブに書く
        /// </summary>
        /// <returns></returns>
        public bool SetWaveGraphicParameter()
        {
            // The measurement status is reset before any write, so a failed write below still
            // leaves it reset.
            InitWaveMeasurementStatus();
            //波形選択
            if (!SetWaveGraphic())
            {
                // Writes go in order wave selection, digital output mode, boot wave selection,
                // which differs from the read order in GetWaveGraphicParameter; the first failure
                // stops the rest.
                return false;
            }

            //デジタル出力モード設定
            if (!SetDigitalSignalPackage())
            {
                return false;
            }

            //ブート時波形選択
            if (!SetBootWaveGraphic())
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// ドライブ波形選択コマンドを使い、パラメータを取得するサーボアンプ毎に処理が異なる
        /// </summary>
        /// <returns></returns>
        public bool GetDriveRecordParameter()
        {
            // Here nothing is read and true is always returned.
            return true;
        }


        /// <summary>
        /// ドライブ波形選択コマンドを使い、サーボアンプへパラメータを登録する　サーボアンプ毎に処理が異なる
        /// </summary>
        /// <returns></returns>
        public bool SetDriveRecordParameter()
        {
            // The status is reset even when the parameter dictionary turns out empty and the
            // method returns false.
            InitWaveMeasurementStatus();

            Dictionary<int, long> driveRecorderParameter = DriveRecorder.GetDriveRecorderParameter();
            // An empty dictionary from the drive recorder counts as failure.
            if (driveRecorderParameter.Count <= 0)
            {
                return false;
            }

            foreach (var diffparam in driveRecorderParameter)
            {
                // Each key is a parameter Id on the first motor; an Id that is missing returns
                // false after earlier entries have already been assigned, so partial updates are
                // possible.
                var param = Childs[0].DisplayParameters.Where(p => p.Id == diffparam.Key).FirstOrDefault();
                if (param == null)
                {
                    return false;
                }
                param.Value = diffparam.Value;
            }
            return true;
        }
        /// <summary>
        /// 波形計測通信パラメタの設定
        /// </summary>
        public void InitWaveGraphicParameter()
        {
            //波形計測用の初期設定
            if (WaveGraphicParameter != null)
            {
                // Runs once: an existing WaveGraphicParameter is kept and nothing is reloaded.
                return;
            }

            //ドライブ波形選択コマンドに使用するパラメータを設定
            List<PresetDataInfo> pdrParamList = PanatermManager.Instance.GetPresetDataInfoDB(ProductNo);
            // If the preset table cannot be loaded, WaveGraphicParameter stays null, so a later
            // call tries again.
            if (pdrParamList == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "PresetDataInfoDBの取得に失敗 ProductId:" + ProductNo);
                return;
            }

            // Only the first preset row is used, so the table must have at least one entry.
            WaveGraphicParameter = new WaveGraphicParameter(ProductNo, pdrParamList[0]);
            WaveGraphicParameter.SamplingCycleMin = GetSamplingCycleMin();
            if (WaveGraphicParameter.SamplingCycleMin == 0)
            {
                P7Log.Print(P7LogTypes.Abnormal, "最小周期取得に失敗 暫定で全ての機種で使える250を設定");
                // The fallback is 250000 ns, that is 250 µs, matching the 250 in the log text,
                // since GetSamplingCycleMin works in nanoseconds.
                WaveGraphicParameter.SamplingCycleMin = 250000;
                return;
            }

        }

        /// <summary>
        /// Like InitWaveGraphicParameter, this runs once, until the drive recorder holds a
        /// WaveGraphicParameter.
        /// </summary>
        public void InitDriveRecorderWaveGraphicParameter()
        {
            // After the first successful setup, later calls leave the drive recorder data
            // unchanged.
            if (DriveRecorder.WaveGraphicParameter != null)
            {
                return;
            }

            // The drive recorder gets the current minimum sampling cycle and the first motor's
            // display parameter list; here no check is made for a zero cycle.
            DriveRecorder.InitDriveRecorderData(GetSamplingCycleMin(), this.Childs.First().DisplayParameters);
        }

        /// <summary>
        /// Passes the first motor's display parameter list to the drive recorder's update.
        /// </summary>
        public void UpdateDriveRecorderParameters()
        {
            // Needs at least one motor, since First throws on an empty Childs.
            DriveRecorder.UpdateDriveRecorderParameters(this.Childs.First().DisplayParameters);
        }

        /// <summary>
        /// Passes the same first-motor parameter list to the drive recorder's UpdateParameters.
        /// </summary>
        public void UpdateParametersFromDriveRecorder()
        {
            // Needs at least one motor, since First throws on an empty Childs.
            DriveRecorder.UpdateParameters(this.Childs.First().DisplayParameters);
        }

        /// <summary>
        /// アンプサンプリング周期　最小を取得
        /// A7はON時可変可能
        /// A6〜A6_Fも都度取る必要あり
        /// </summary>
        /// <returns>周期[ns]、取得失敗時は0が返る</returns>
        public virtual long GetSamplingCycleMin()
        {
            // Here the result is always 0, which GetWaveGraphicParameter treats as failure and
            // InitWaveGraphicParameter replaces with 250000.
            return 0;
        }

    }
}
