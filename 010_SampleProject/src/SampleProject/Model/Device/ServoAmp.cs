/*
 * Models one servo amplifier as a change-notifying object whose state the device tree and the
 * screens bind to. Setters compare before storing where a flag has knock-on effects, and they
 * raise notifications for the display properties that derive from that flag. Derived properties
 * take their answers from the model's product number through SeriesInfo, or from the first child
 * motor in Childs. Command methods send through Comm, turn failures or exceptions into false with
 * a P7Log entry, and copy results into this object. UpdateByProjectFile rebuilds the same state
 * offline from a saved project entry instead.
 */
using Newtonsoft.Json.Linq;
using OxyPlot;
using SampleProject.Drivers.PANATERM7;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.Alarm;
using SampleProject.Model.AmpConnect;
using SampleProject.Model.AmpConnect.CanGetExecutionRight;
using SampleProject.Model.Common;
using SampleProject.Model.DeteriorationDiagnosis;
using SampleProject.Model.DeviceInformation;
using SampleProject.Model.DriveRecorder;
using SampleProject.Model.ElectronicGear;
using SampleProject.Model.IOSetting;
using SampleProject.Model.Linear;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.ProjectFile;
using SampleProject.Model.TroubleShooting;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.ViewModel;
using SampleProject.ViewModel.IOSetting;
using SampleProject.ViewModel.TroubleShooting;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Management;
using System.Windows;

namespace SampleProject.Model.Device
{
    /// <summary>
    /// サーボアンプの情報を格納したクラス
    /// </summary>
    public partial class ServoAmp : ViewModelBase, IDeviceTreeItem
    {
        #region プロパティ
        /// <summary>
        /// ピン割付に絡んだパラ群や極性値を変更するイベントを定義
        /// </summary>
        /// <param name="servoAmp"></param>

        /// <summary>
        /// 多回転データ
        /// </summary>
        public int MultiTurn
        {
            get { return this.multiTurn; }
            set
            {
                // The comparison means writing the same turn count again raises no
                // PropertyChanged, so bound views are not refreshed needlessly.
                if (this.multiTurn != value)
                {
                    this.multiTurn = value;
                    OnPropertyChanged(() => this.MultiTurn);
                }
            }
        }

        /// <summary>
        /// タイムスタンプ種別の表示文字列
        /// </summary>
        public string TimeStampTypeStr
        {
            get { return this.timeStampTypeStr; }
            set
            {
                // Notifies only on a real change, so assigning the same display string again does
                // nothing.
                if (this.timeStampTypeStr != value)
                {
                    this.timeStampTypeStr = value;
                    OnPropertyChanged(() => this.TimeStampTypeStr);
                }
            }
        }

        /// <summary>
        /// タイムスタンプに対応しているか否か
        /// </summary>
        public bool IsSupportTimeStamp
        {
            // Computed on every read from the product number, so it has no backing field and
            // raises no notification of its own when ProductNo changes.
            get { return SeriesInfo.Instance.IsSupportTimestamp(this.ProductNo); }
        }

        /// <summary>
        /// サーボオン状態
        /// </summary>
        public bool IsServoOn
        {
            get { return this.isServoOn; }
            set
            {
                // Everything inside this block runs only on a real change, so ServoChenged never
                // fires for a repeated write of the same state.
                if (this.isServoOn != value)
                {
                    this.isServoOn = value;
                    OnPropertyChanged(() => this.IsServoOn);
                    // DisplayState and DisplayStateText are derived from the servo-on flags, so
                    // they are re-announced here rather than stored.
                    OnPropertyChanged(() => this.DisplayState);
                    OnPropertyChanged(() => this.DisplayStateText);
                    // Raised last with a null sender and this amp as the argument, after the
                    // bindings have been told about the new state.
                    ServoChenged?.Invoke(null, this);
                }
            }
        }

        /// <summary>
        /// FFTでのサーボオン状態
        /// </summary>
        public bool IsFFTServoOn
        {
            get { return this.isFFTServoOn; }
            set
            {
                // There is no equality check here, so the FFT flag is announced on every
                // assignment, even when the value repeats.
                this.isFFTServoOn = value;
                // Writing through the IsServoOn property, not its field, means its own change
                // check, display notifications and ServoChenged still apply.
                this.IsServoOn = value;
                OnPropertyChanged(() => this.IsFFTServoOn);
            }
        }

        /// <summary>
        /// 外部サーボオン状態
        /// </summary>
        public bool IsExternalServoOn
        {
            get { return this.isExternalServoOn; }
            set
            {
                if (this.isExternalServoOn != value)
                {
                    this.isExternalServoOn = value;
                    OnPropertyChanged(() => this.IsExternalServoOn);
                    // External servo-on also feeds the display state, so both derived properties
                    // are re-announced; unlike IsServoOn it does not raise ServoChenged.
                    OnPropertyChanged(() => this.DisplayState);
                    OnPropertyChanged(() => this.DisplayStateText);
                }
            }
        }

        /// <summary>
        /// USBバスパワーで接続しているか否か
        /// </summary>
        public bool IsUsbBP
        {
            get { return this.isUsbBP; }
            set
            {
                // The early return means Comm.IsUsbBP is written only when the flag really
                // changes.
                if (this.isUsbBP == value)
                {
                    return;
                }
                this.isUsbBP = value;
                // Mirrors the flag into the communication object, which is dereferenced without a
                // null check, so Comm has to exist before this flag changes.
                this.Comm.IsUsbBP = value;
                // Uses a string name rather than a lambda, so the text must be kept in step if the
                // property is renamed.
                OnPropertyChanged("IsUsbBP");
            }
        }

        #region EtherCatState プロパティ(public EtherCatState型)
        /// <summary>
        /// EtherCatState プロパティ(public EtherCatState型)
        /// </summary>
        /// <value>
        /// 従局のステートマシン状態
        /// </value>
        public EtherCatState EtherCatState
        {
            get { return this.etherCatState; }
            set
            {
                // Stored and announced on every assignment, so a repeated state still refreshes
                // bound views.
                this.etherCatState = value;
                OnPropertyChanged(() => this.EtherCatState);
            }
        }
        #endregion

        #region PdsState プロパティ(public PDSState型)
        /// <summary>
        /// PdsState プロパティ(public PDSState型)
        /// </summary>
        /// <value>
        ///PDSの状態
        /// </value>
        public PDSState PDSState
        {
            get { return this.pdsState; }
            set
            {
                // Like EtherCatState, this notifies on every write with no comparison first.
                this.pdsState = value;
                OnPropertyChanged(() => this.PDSState);
            }
        }
        #endregion

        /// <summary>
        /// アンプ側のアラーム履歴情報画面でアラーム要因の表示に使用するリストのメインコード番号
        /// </summary>
        public int AlarmNoMain { get; set; }

        /// <summary>
        /// アンプ側のアラーム履歴情報画面でアラーム要因の表示に使用するリストのサブコード番号
        /// </summary>
        public int AlarmNoSub { get; set; }

        /// <summary>
        /// 保持パラメータの全テキストロードが成功しているか否か
        /// </summary>
        public bool IsSuccessLoadedFactoryDefaultUserParameters
        {
            get { return this.isSuccessLoadedFactoryDefaultUserParameters; }
            // The private setter limits changes to this class, and each assignment notifies, even
            // one that repeats the value.
            private set
            {
                this.isSuccessLoadedFactoryDefaultUserParameters = value;
                OnPropertyChanged(() => this.IsSuccessLoadedFactoryDefaultUserParameters);
            }
        }

        /// <summary>
        /// 最後のリフレッシュを行った時間
        /// </summary>
        public Stopwatch BatteryRefreshElapsedStopWatch { get; set; }
        /// <summary>
        /// IsModified プロパティ(public bool型)
        /// </summary>
        /// <value>
        /// 有効パラメータ内の未保存パラメータ数> 0  or  制御,出力信号モード設定項目内の未保存パラメータ数> 0　が設定値
        /// </value>
        public bool IsModified
        {
            get
            {
                bool result = false;
                // The answer is read from modifiedList after this call, so whatever
                // GetModifiedParameters leaves in that list decides the result; the value passed
                // back through result is not consulted.
                GetModifiedParameters(ref result);
                return this.modifiedList.Count > 0;
            }
        }
        /// <summary>
        /// 安全停止へ遷移しているか否かを表すプロパティ
        /// </summary>
        public bool IsEnableProtective { get; set; }


        /// <summary>
        /// モータタイプが選択されているか否かを表すプロパティ
        /// </summary>
        public bool IsMotorTypeSelected
        {
            get
            {
                // Non-linear amps have no motor-type choice to make, so they always count as
                // selected.
                if (!SeriesInfo.Instance.IsLinearAmp(this.ProductNo))
                {
                    return true;
                }

                // Looks for the parameter with classification 9 and number 0 among the first
                // motor's display parameters, so at least one child must exist here.
                Parameter pm = this.Childs[0].DisplayParameters.Find(p => 9 == p.Assrotment && 0 == p.No);

                // If this model defines no such parameter, the amp is treated as selected.
                if (null == pm)
                {
                    return true;
                }

                // Any positive value counts as a selected type: a value of 0 gives false, and a
                // value of 2 gives true.
                return (0 < pm.Value);
            }
        }
        /// <summary>
        /// 自動調整を起動した時点のアンプの状態を持つプロパティ
        /// </summary>
        public AutoTuningMeasurementMode AutoTuningMeasurementMode { get; set; }





        /// <summary>
        /// アンプにサーボオンコマンドが可能かどうか確認するためのクラスのインスタンスを持つプロパティ
        /// </summary>
        public ICanGetExecutionRight CanGetExecutionRight { get; protected set; }
        /// <summary>
        /// サーボアンプの画面状態を表すプロパティ
        /// </summary>
        public DeviceTreeState DeviceTreeViewState
        {
            get
            {
                return this.deviceTreeViewState;
            }

            set
            {
                // Notifies on every assignment, with no comparison against the previous state.
                this.deviceTreeViewState = value;
                this.OnPropertyChanged("DeviceTreeViewState");
            }
        }
        public bool IsLinearMotor
        {
            get
            {
                // With no child motor the amp is never treated as linear.
                if (Childs.Count == 0)  //モータがないときは考慮されない
                {
                    return false;
                }
                // Both None and DD count as non-linear; any other motor type on the first child
                // makes this true.
                if (Childs[0].LinearAmpType == Motor.MotorType.None || Childs[0].LinearAmpType == Motor.MotorType.DD)
                {
                    return false;
                }
                return true;
            }
        }

        public string StrVelocityUnit
        {
            get
            {
                // The unit string follows IsLinearMotor, so a linear motor reports mm/s and all
                // others report r/min.
                if (this.IsLinearMotor)
                {
                    return "mm/s";
                }
                else
                {
                    return "r/min";
                }
            }
        }
        /// <summary>
        /// ドライブレコーダのプロパティ
        /// </summary>
        public IDriveRecorder DriveRecorder { get; protected set; }
        /// <summary>
        /// 劣化診断のプロパティ
        /// </summary>
        public IDeteriorationDiagnosis DeteriorationDiagnosis { get; protected set; }
        /// <summary>
        /// 電子ギアのプロパティ
        /// </summary>
        public IElectronicGearSetting ElectronicGearSetting { get; protected set; }
        /// <summary>
        /// 再接続時にパラメータロードを行っうかどうか
        /// </summary>
        public bool IsReConnectParameterLoad { get; set; }

        /// <summary>
        /// 1回の通信で最大Byte読み出しが行える回数
        /// </summary>
        public int ReadParameterMax
        {
            get
            {
                // Reads the lowercase productNo field directly. Models that support the extended
                // parameter read/write command get 26, and all other models get 8.
                if(!SeriesInfo.Instance.IsParameterRWCommandEx(this.productNo))
                {
                    return 8;
                }
                else
                {
                     return 26;
                }
            }
        }
        #endregion

        #region メソッド
        /// <summary>
        /// テスト運転で外部サーボオン状態を取得することができるか
        /// 各型番に依って外部サーボオン状態を取得する
        /// 旧A5と一部の新フォーマットのアンプが対応している
        /// </summary>
        /// <returns>成否</returns>
        public virtual bool GetExternalServoOnState()
        {
            // The base implementation reports true without querying the amp; model-specific
            // subclasses can override it to ask the hardware.
            return true;
        }

        /// <summary>
        /// テスト運転のサーボオンが可能かどうかを取得する。
        /// </summary>
        /// <returns>テスト運転でサーボオン可能な状態ならtrue、そうでないならfalse</returns>
        public bool GetTrialRunServoOnOrFFTServoOnOrExternalServoOn()
        {
            // 外部サーボオンを取得
            // テスト運転でサーボオン・外部サーボオンどちらか取得されていれば、テスト運転でのサーボオンが可能であることとする。
            return (GetExternalServoOnState() || this.IsServoOn || this.Childs[0].IsServoOn);
        }

        /// <summary>
        /// テスト運転のサーボオンが可能かどうかを取得する。
        /// </summary>
        /// <returns>テスト運転でサーボオン可能な状態ならtrue、そうでないならfalse</returns>
        public bool GetTrialRunServoOnOrFFTServoOn()
        {
            // テスト運転でサーボオンが取得されていれば、テスト運転でのサーボオンが可能であることとする。
            return (this.IsServoOn || this.Childs[0].IsServoOn);
        }

        /// <summary>
        /// 端子割当設定項目リストを更新する
        /// </summary>
        /// <param name="needErrorCheck"></param>
        public void InitPinSettingItem(bool needErrorCheck)
        {
            // Both lists are emptied first, so a rebuild never duplicates items. Every new item is
            // given these same lists, so each one sees only the items added before it.
            this.InputPinSettingItems.Clear();
            this.OutputPinSettingItems.Clear();

            // 端子割付見出し リストデータ群
            var ioParams = this.Childs[0].DisplayParameters.Where(p => (p.IsIo == true) && (p.CanEdit)).ToList();

            // The control mode, pin allocation table, pin limits and input signal list are fetched
            // once per rebuild and shared by all items; the input signal list depends on the first
            // motor's linear type.
            ControlMode ctrlMode = IoSettings.Instance.GetControlMode(ProductNo);

            List<PinParamInfo> pinParamAllocations = IoSettings.Instance.GetPinParamAllocations(this.ProductNo);
            PinLimitInfo pinLimitInfo = IoSettings.Instance.GetPinLimit(this.ProductNo);
            List<PinSignalInfo> pinSignalInfoInputs = IoSettings.Instance.GetPinSignalInfoX4List(this.ProductNo, this.Childs[0].LinearAmpType);

            foreach (var ioParam in ioParams)
            {
                // Find returns null when no allocation entry has this parameter's Id, and that
                // null is passed on to the item.
                var param = pinParamAllocations.Find(x => x.ParamId == ioParam.Id);
                PinSettingItem2 item = new(this, ioParam, needErrorCheck, this.InputPinSettingItems, this.OutputPinSettingItems, ctrlMode, param, pinLimitInfo, pinSignalInfoInputs);
                // The item itself decides, from its parameter, whether it is an input or an output
                // pin.
                if (item.IsInput == true)
                {
                    this.InputPinSettingItems.Add(item);
                    // Removing before adding keeps at most one subscription of this handler per
                    // item, even if the same wiring runs twice.
                    item.UpdatePinAssignPageEvent -= this.UpdatePinAssignPageEvent;
                    item.UpdatePinAssignPageEvent += this.UpdatePinAssignPageEvent;
                }
                else
                {
                    this.OutputPinSettingItems.Add(item);
                    item.UpdatePinAssignPageEvent -= this.UpdatePinAssignPageEvent;
                    item.UpdatePinAssignPageEvent += this.UpdatePinAssignPageEvent;
                }
            }
            // Raised once, after both lists are complete, with the amp as the argument; the
            // null-conditional call makes having no subscribers harmless.
            UpdatePinAssignEvent?.Invoke(this);
        }

        /// <summary>
        /// 埋め込みプログラム実行
        /// </summary>
        public bool DoAmpEmbeded()
        {
            try
            {
                ComAmpEmbeded ampEmbededCmd = new ComAmpEmbeded();
                // With no Comm object nothing is sent and the method returns false.
                if (this.Comm != null)
                {
                    if (this.Comm.SendCommand(ampEmbededCmd) == true)
                    {
                        // Success needs both a completed send and an ErrorResultCode of 0; any
                        // other code returns false.
                        return ampEmbededCmd.ErrorResultCode == 0;
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged by message only and then fall through to the false return.
                P7Log.Print(P7LogTypes.Exception, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// アンプにニックネームを書き込む
        /// </summary>
        /// <param name="nickname"></param>
        /// <returns>成功：true 失敗：false</returns>
        public bool WriteNickName(string nickname)
        {
            try
            {
                // Saving takes two steps: first the nickname is written, then a separate command
                // stores the system parameters to EEPROM. The local NickName changes only after
                // both steps succeed.
                ComWriteAmpNickName comWriteAmpNickNameCmd = new ComWriteAmpNickName() { NickName = nickname };
                if (this.Comm != null && this.Comm.SendCommand(comWriteAmpNickNameCmd))
                {
                    ComWriteSystemParameterToEeprom comWriteSystemParameterToEepromCmd = new ComWriteSystemParameterToEeprom();
                    if (this.Comm != null && this.Comm.SendCommand(comWriteSystemParameterToEepromCmd))
                    {
                        // An empty nickname is still sent to the amp as empty, but locally it
                        // shows as the NoNameSet resource text.
                        this.NickName = nickname != string.Empty ? nickname : Resources.NoNameSet;
                    }
                    else
                    {
                        // If the first write succeeded but the EEPROM save fails, NickName keeps
                        // its old value and false is returned.
                        P7Log.Print(P7LogTypes.Abnormal, "エラー");
                        return false;
                    }
                }
                else
                {
                    // Reached when Comm is missing or the nickname write itself fails; nothing
                    // local is changed.
                    P7Log.Print(P7LogTypes.Abnormal, "エラー");
                    return false;
                }
            }
            catch (Exception ex)
            {
                P7Log.Print(P7LogTypes.Exception, ex.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// アラーム一覧履歴を取得する
        /// </summary>
        /// <returns>成功:true 失敗:false</returns>
        public virtual bool GetAlarms()
        {
            bool result = false;
            if (this.Comm != null)
            {
                // The command is sized from the current lengths of AlarmList and
                // SimultaneousAlarmList, so those arrays must already exist before the first call.
                ComGetAlarms cmd = new ComGetAlarms(this.AlarmAndWarnings.AlarmList.Length, this.AlarmAndWarnings.SimultaneousAlarmList.Length);
                if (this.Comm.SendCommand(cmd))
                {
                    // Replaces the whole AlarmAndWarnings object with the one the command built,
                    // rather than copying entries into the existing arrays.
                    this.AlarmAndWarnings = cmd.AlarmAndWarnings;
                    result = true;
                }
                else
                {
                    P7Log.Print(P7LogTypes.Abnormal, "エラー");
                    // A failed send marks the amp offline, because result is still false here. A
                    // missing Comm returns false and leaves IsOnline as it was.
                    this.IsOnline = result;
                }
            }
            return result;
        }

        #region トラブルシュータの情報を更新
        /// <summary>
        /// トラブルシュータの情報を更新
        /// </summary>
        public virtual void UpdateTroubleShootingInfos()
        {
            // Runs the queries one after another and ignores each one's result, so a failed query
            // does not stop the queries after it.
            GetRotationCause();
            GetLifeAssessmentInfo();
            GetSafetyCheckError();
            // The connection-error query runs only for RTEX-type amps.
            if (SeriesInfo.Instance.IsRTEXTypeServoAmp(this.ProductNo))
            {
                GetConnectionError();
            }
        }
        #endregion

        #region (public virtual)UpdateForOnline 更新
        /// <summary>
        /// 接続させた時に情報を更新する
        /// </summary>
        public virtual bool UpdateForOnline()
        {
            // The base version does nothing and reports success; model-specific subclasses
            // override it.
            return true;
        }
        #endregion
        #region (public virtual)SeriesUnkwonAmpsUpdateForOnline 更新
        /// <summary>
        /// 未知の型番の時はアンプ情報を更新する
        /// </summary>
        /// <param name="productNo">型番</param>
        public virtual bool SeriesUnkwonAmpsUpdateForOnline(string productNo)
        {
            // The base version ignores productNo and reports success.
            return true;
        }
        #endregion

        #region (public virtual)UpdateForOffline オフライン用情報更新
        /// <summary>
        /// オフライン用情報更新
        /// </summary>
        /// <param name="ampProductNo">型番</param>
        /// <param name="ampSerialNo">シリアル番号</param>
        /// <param name="ampNickName">ニックネーム</param>
        /// <param name="isLoadParameter">パラメータのロードをするか</param>
        /// <param name="ampVersionInfo">アンプファームウェアバージョン</param>
        /// <param name="motorType">モータタイプ情報</param>
        public virtual bool UpdateForOffline(string ampProductNo, string ampSerialNo, string ampNickName, bool isLoadParameter = true, ServoAmpVersionInfo ampVersionInfo = null, string motorType = "")
        {
            // The base version ignores every argument and reports success; UpdateByProjectFile
            // calls it with isLoadParameter set to false.
            return true;
        }
        #endregion

        #region UpdateForAllMotor 接続しているすべてのモータを更新する
        /// <summary>
        /// 接続しているすべてのモータを更新する
        /// </summary>
        public void UpdateForAllMotor()
        {
            foreach (var m in this.Childs)
            {
                // A failing motor is logged by its AxisNo and the loop moves on, so the caller
                // never learns of the failure.
                if (!m.UpdateForOnline())
                {
                    P7Log.Print(P7LogTypes.Abnormal, string.Format("モータ{0}の初期化エラー", m.AxisNo));
                }
            }
        }

        #endregion

        #region UpdateByProjectFile プロジェクトファイルで更新する
        /// <summary>
        /// プロジェクトファイルで更新する
        /// </summary>
        /// <param name="deviceInfo">各アンプ情報</param>
        /// <returns>true:成功 false:失敗</returns>
        public bool UpdateByProjectFile(ProjectFileDeviceInfo deviceInfo)
        {
            try
            {
                // The amp is put into offline mode and marked Disconnected before any data is
                // loaded from the file.
                this.IsOfflineMode = true;

                this.NickName = deviceInfo.NickName;
                this.SequenceNo = deviceInfo.SequenceNo;
                this.IsExpanded = deviceInfo.IsExpanded;
                this.IsSelected = deviceInfo.IsSelected;
                this.ConnectionType = deviceInfo.ConnectionType;
                this.Visibility = System.Windows.Visibility.Visible;

                this.ConnectionState = ConnectionStatus.Disconnected;

                // ProductNo has to be set before the parameter database lookup below, because that
                // database is chosen by product number.
                this.ProductNo = deviceInfo.ProductNo;
                this.SerialNo = deviceInfo.SerialNo;

                List<Parameter> ampParams = PanatermManager.Instance.GetParameterDB(this.ProductNo).Where(p => p.IsEnable == true).ToList();
                List<Parameter> invalid = new List<Parameter>();
                // Enabled database parameters whose Id is missing from the first saved child are
                // collected first and removed afterwards, which avoids changing ampParams while it
                // is being enumerated.
                foreach (Parameter param in ampParams)
                {
                    if (deviceInfo.Children[0].Parameters.Where(p => p.Id == param.Id).FirstOrDefault() == null)
                    {
                        invalid.Add(param);
                    }
                }
                foreach (var item in invalid)
                {
                    ampParams.Remove(item);
                }
                // Each saved parameter found in the database updates that database object's Value,
                // which is then added. One not found is copied into a new Parameter, so every
                // saved entry ends up in Parameters.
                foreach (var param in deviceInfo.Children[0].Parameters)
                {
                    Parameter p = ampParams.Where(m => m.Id == param.Id).FirstOrDefault();
                    if (p == null)
                    {
                        Parameter pm = new Parameter(param);
                        this.Parameters.Add(pm);
                    }
                    else
                    {
                        p.Value = param.Value;
                        this.Parameters.Add(p);
                    }
                }

                //型番とシリアル番号を設定
                //モータオフラインが使用するためモータより先に更新する 
                long motorType = GetProjectFileMotorType();
                // Receives the motor type read from the project file as a string, and
                // isLoadParameter is false because Parameters was already filled above.
                this.UpdateForOffline(this.ProductNo, this.SerialNo, this.NickName, false, deviceInfo.AmpVersionInfo, motorType.ToString());

                int resolution = 0; //エンコーダの分解能
                // If Resolution does not parse, resolution stays 0, and 0 is what SetEncoderInfo
                // receives.
                int.TryParse(deviceInfo.Resolution, out resolution);
                this.SetEncoderInfo(resolution);

                this.ProtocolType = deviceInfo.ProtocolType;

                long sepalateValue = 0;
                // Always builds seven entries in fixed order: power-on time, amp temperature,
                // inrush relay, DB relay, fan time, fan life and capacitor life. Any text that
                // does not parse as a long becomes null. The shared out variable is read right
                // after its own TryParse, so reusing it is harmless.
                List<long?> lifeEstimations = new() { (long.TryParse(deviceInfo.PowerOnTime, out sepalateValue) ? sepalateValue : null), (long.TryParse(deviceInfo.AmplifierTemperature, out sepalateValue) ? sepalateValue : null), (long.TryParse(deviceInfo.InrushResistanceRelay, out sepalateValue) ? sepalateValue : null),
                (long.TryParse(deviceInfo.DbRelay, out sepalateValue) ? sepalateValue : null), (long.TryParse(deviceInfo.FanOperatingTime, out sepalateValue) ? sepalateValue : null), (long.TryParse(deviceInfo.IntegratedFanLife, out sepalateValue) ? sepalateValue : null),
                (long.TryParse(deviceInfo.IntegratedCapacitorLife, out sepalateValue) ? sepalateValue : null) };

                this.AmpInfo.UpdateLifeInformations(lifeEstimations);

                // Alarm and warning data are copied only when the file holds alarms; otherwise the
                // current warning fields stay untouched.
                if (deviceInfo.AlarmAndWarnings.Count > 0)
                {
                    List<ErrorAdditionalInformationItem> incidentalDef = PanatermManager.Instance.GetErrorAdditionalInformationDB(this.ProductNo); //アラームのインシデンタル情報の定義

                    for (int index = 0; index < deviceInfo.AlarmAndWarnings.Count; index++)
                    {
                        // Each saved alarm overwrites the entry at the same index of the existing
                        // array. A file with more alarms than the array holds throws, and the
                        // catch then returns false.
                        this.AlarmAndWarnings.AlarmList[index] = new AlarmAndWarningsInfo.AlarmInfo
                        {
                            AlarmNoMain                 = deviceInfo.AlarmAndWarnings[index].AlarmNoMain,
                            AlarmNoSub                  = deviceInfo.AlarmAndWarnings[index].AlarmNoSub,
                            AlarmNoFactor               = deviceInfo.AlarmAndWarnings[index].AlarmNoFactor,
                            AlarmOccurTime              = deviceInfo.AlarmAndWarnings[index].AlarmOccurTime,
                            PowerOnAccrualDetailCount   = deviceInfo.AlarmAndWarnings[index].PowerOnAccrualDetailCount,
                            PowerOnAccrualDetailTime    = deviceInfo.AlarmAndWarnings[index].PowerOnAccrualDetailTime,
                            RecoveryDetailCount         = deviceInfo.AlarmAndWarnings[index].RecoveryDetailCount,
                            RecoveryDetailTime          = deviceInfo.AlarmAndWarnings[index].RecoveryDetailTime,
                            Time                        = deviceInfo.AlarmAndWarnings[index].Time
                        };

                        // Only the first four alarms get incidental details. Every defined item is
                        // added first with a default value, then values from the file are matched
                        // by Id, and file items with unknown Ids are ignored.
                        if (index < 4)
                        {
                            Enumerable.Range(0, incidentalDef.Count()).ToList()
                                .ForEach(v =>
                                {
                                    this.AlarmAndWarnings.AlarmList[index].IncidentalItemList.Add(new IncidentalItem(incidentalDef[v].Id, incidentalDef[v].Name, incidentalDef[v].Unit, incidentalDef[v].ViewOrder, incidentalDef[v].Scaling));
                                });

                            if (deviceInfo.AlarmAndWarnings[index].IncidentalItemList != null)
                            {
                                foreach (IncidentalItem item in deviceInfo.AlarmAndWarnings[index].IncidentalItemList)
                                {
                                    IncidentalItem active = this.AlarmAndWarnings.AlarmList[index].IncidentalItemList.Where(l => l.Id == item.Id).FirstOrDefault();
                                    if (active != null)
                                    {
                                        active.Value = item.Value;
                                    }
                                }
                                // Items with a negative ViewOrder are dropped and the rest are
                                // sorted; ViewOrders 2, 0 and −1 become 0 then 2. This runs only
                                // when the file had incidental items.
                                this.AlarmAndWarnings.AlarmList[index].IncidentalItemList = this.AlarmAndWarnings.AlarmList[index].IncidentalItemList.Where(x => x.ViewOrder >= 0).OrderBy(x => x.ViewOrder).ToList();
                            }
                        }
                    }

                    for (int count = 0; count < deviceInfo.SimultaneousAlarms.Count; count++)
                    {
                        // Simultaneous alarms are copied by index in the same way, so the file
                        // must not hold more than the array can take.
                        this.AlarmAndWarnings.SimultaneousAlarmList[count] = new AlarmAndWarningsInfo.SimultaneousAlarmInfo
                        {
                            SoftErr = deviceInfo.SimultaneousAlarms[count].SoftErr,
                            HardErr = deviceInfo.SimultaneousAlarms[count].HardErr
                        };
                    }
                    this.AlarmAndWarnings.CurrentWarning = deviceInfo.CurrentWarning;
                    this.AlarmAndWarnings.WarningFlg = deviceInfo.WarningFlg;
                }
                // The counts are recomputed even when no alarms were loaded, so they always
                // reflect the current arrays.
                SetAlarmCount();
                SetWarningCount();

                if (deviceInfo.Children != null)
                {
                    // The loop is bounded by both counts, so extra children on either side are
                    // skipped; a file with two children and an amp with one updates only the
                    // first.
                    for (int index = 0; index < deviceInfo.Children.Count && index < this.Childs.Count; index++)
                    {
                        this.Childs[index].UpdateByProjectFile(deviceInfo.Children[index]);
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                // Only the exception's InnerException is logged; every exception makes the method
                // return false.
                P7Log.Print(P7LogTypes.Exception, ex.InnerException);
                return false;
            }
        }
        #endregion

        #region GetNotRotationCauseInfo リニア種別によって非回転要因情報を取得します
        /// <summary>
        /// リニア種別によって非回転要因情報を取得する
        /// </summary>
        /// <returns></returns>
        public List<NoRotationCauseInfo> GetNotRotationCauseInfoList()
        {
            // Starts from the model's standard list of non-rotation causes.
            var nocs = PanatermManager.Instance.GetNotRotationCauseInfo(this.ProductNo);

            Motor.MotorType mtype = this.Childs[0].LinearAmpType;
            // A first motor of type None gets the standard list unchanged.
            if (mtype == Motor.MotorType.None)
            {
                return nocs;
            }

            // Motor-type-specific wording is looked up by product number and motor type; if none
            // exists, the standard list is returned.
            List<MotorTypeNotRotationFactor> linerNotRotationFactors = PanatermManager.Instance.GetMotorTypeNotRotationFactorDB(this.ProductNo, (byte)mtype);
            if (linerNotRotationFactors == null)
            {
                return nocs;
            }

            foreach (var linear in linerNotRotationFactors)
            {
                var item = nocs.Find(x => x.No == linear.FactorId);
                if (item != null)
                {
                    // A cause whose No equals the factor's FactorId takes the factor's Name and
                    // Detail. Factors without a matching cause are ignored.
                    item.Item = item.Item != linear.Name ? linear.Name : item.Item;
                    item.Content = item.Content != linear.Detail ? linear.Detail : item.Content;
                }
            }
            return nocs;
        }
        #endregion
        #region GetRotationCurse 非回転要因調査
        /// <summary>
        /// 非回転要因調査を行う
        /// </summary>
        /// <returns></returns>
        public virtual bool GetRotationCause()
        {
            var cmd = new ComGetNoRotateCause();

            // When Comm is missing or the send fails, nothing is changed and false is returned.
            if (this.Comm == null || !this.Comm.SendCommand(cmd))
            {
                return false;
            }

            // Flag i stands for cause number i+1, so if flags[0] and flags[3] are set, causes 1
            // and 4 are selected.
            bool[] flags = cmd.NoRotateCause;
            List<NoRotationCauseInfo> nocs = this.GetNotRotationCauseInfoList();

            if (nocs == null)
            {
                return false;
            }

            List<NoRotationCauseInfo> listNocinfo = new();
            for (int i = 0; i < flags.Length; i++)
            {
                if (flags[i])
                {
                    int no = i + 1; //0はnot使用のため1からNo振ってある
                    listNocinfo.Add(nocs.Where(x => x.No == no).FirstOrDefault());
                }
            }
            // When no flag is set, the first entry of the cause list is shown as the unknown
            // cause, so that list must not be empty.
            if (listNocinfo.Count == 0)
            {
                listNocinfo.Add(nocs[0]); //「△△△△不明な原因」を表示する為に必要  
            }

            // Replaces the previous list outright, so causes from an earlier query do not linger.
            this.TroubleShootingInfo.NoRotationCauseInfo = listNocinfo;


            return true;
            //文字列再生成はビューの方でNoRotationCauseInfoを用いて行う
        }
        #endregion
        #endregion

    }
}
