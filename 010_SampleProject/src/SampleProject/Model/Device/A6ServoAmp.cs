/*
 * Models an A6-series servo amplifier on top of ServoAmp. It talks to the drive only through Comm,
 * by building Com* command objects, sending them and reading their result fields. Three entry
 * points fill the same instance: UpdateForOnline reads serial and product numbers from a live
 * drive, SeriesUnkwonAmpsUpdateForOnline uses a product number supplied by the caller, and
 * UpdateForOffline rebuilds the amplifier from project data with motors that have no Comm. Each
 * path loads the enabled parameters for a product number, fills Childs with A6Motor axes and sets
 * up pin and waveform items; UpdateOnlineState later reattaches or drops the connection. The FFT
 * methods share FrequencyParameter and the IsFFTServoOn and IsFFTAutoServoOn flags, and
 * GetTotalFftData depends on GetFFTData and on Childs[0] holding the buffer parameters.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Model.A7StandardTuning;
using SampleProject.Model.Alarm;
using SampleProject.Model.DeviceInformation;
using SampleProject.Model.DriveRecorder;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types;
using SampleProject.Types.Enums;
using SampleProject.Drivers.WELVAREX7.A6Command;

namespace SampleProject.Model.Device
{
    /// <summary>
    /// A6内蔵バンドのクラス
    /// </summary>
    public class A6ServoAmp : ServoAmp
    {
        /// <summary>
        /// プロダクトNoの値が取得失敗した時に設定する値
        /// </summary>
        public const string ReadErrorProductNo = "ErrA6ProductNo";

        /// <summary>
        /// 周波数間隔
        /// </summary>
        public static readonly double FrequencySpan = 6.25e-05;

        #region アラーム＆ワーニング情報のリストの長さを保持しておく変数群
        /// <summary>
        /// アラーム履歴のリストの長さ
        /// </summary>
        private readonly int alarmListLength = 15;

        /// <summary>
        /// 同時発生アラームのリストの長さ
        /// </summary>
        private readonly int simultaneousAlarmListLength = 4;
        #endregion

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="com">通信インスタンス</param>
        public A6ServoAmp(ICom com) : base(com)
        {
            // IsA6 is read back in ChangeFFTServoOnOff, where it gates the analog-amplifier
            // branch.
            IsA6 = true;
            // The alarm history holds 15 entries and the simultaneous-alarm list holds 4;
            // CanBootBatteryRefresh inspects index 0 of each.
            AlarmAndWarnings = new AlarmAndWarningsInfo(alarmListLength, simultaneousAlarmListLength);
            // VersionInfo is filled later, either by Update() on the online paths or by
            // ReadServoAmpVersionInfo from project data on the offline path.
            VersionInfo = new DeviceInformation.FirmwareVersionInfo.A6FirmwareVersionInfo(GetCom);
            EncoderInfo = new DeviceInformation.EncoderInfo.A6EncoderInfo(GetCom);
            this.DriveRecorder = new NullDriveRecorder(GetCom, GetProductNo, GetSequenceNo, GetProductNo);
        }

        #region パブリック関数
        /// <summary>
        /// サンプリング周期取得
        /// </summary>
        /// <param name="productNo">プロダクト番号</param>
        /// <returns></returns>
        public static long GetSamplingCycleMin(string productNo)
        {
            // Returns the minimum sampling period in nanoseconds, matching the instance overload's
            // [ns] summary. Analog-type product numbers give 250000 ns (250 µs); every other
            // product number gives 125000 ns (125 µs).
            return SeriesInfo.Instance.IsAnalogTypeServoAmp(productNo) ? 250000 : 125000;
        }

        /// <summary>
        /// オンライン：情報を更新
        /// </summary>
        public override bool UpdateForOnline()
        {
            // ドライブのシリアルNo読み込み
            if (!GetAmpSerialNo())
            {
                // A failed serial-number read aborts before any other state is touched, and
                // IsOnline is left as it was.
                return false;
            }

            // The return value is ignored. On failure ProductNo becomes ReadErrorProductNo and
            // initialization continues with that value, so the parameter lookup below runs against
            // the placeholder.
            GetAmpProductNo();

            // ニックネームの取得
            GetAmpNickName();

            // バージョン情報の読み込み
            VersionInfo.Update();

            // パラメータ一覧を読み込む
            var dBParameter = PanatermManager.Instance.GetParameterDB(ProductNo);
            // When no database matches ProductNo, Parameters keeps whatever list it held before
            // this call instead of being cleared.
            if (dBParameter != null)
            {
                // Only enabled entries are kept, and this one filtered list is handed to every
                // A6Motor created below.
                Parameters = dBParameter.Where(p => p.IsEnable).ToList();
            }
            
            //オンラインモードを初期化
            IsOfflineMode = false;

            // 軸数を取得して子(Motors)を初期化する
            int ampTypeOfMotorCount = MaxMotorCount; //モータ数
            // A single-axis amplifier creates one motor, axis 0, and only when no child exists
            // yet, so calling this method again does not add a second motor.
            if ((ampTypeOfMotorCount == 1) && (Childs.Count == 0))
            {
                var motor = new A6Motor(Comm, Parameters);
                // A motor whose online update fails is logged and discarded, so Childs can end up
                // shorter than MaxMotorCount.
                if (!motor.UpdateForOnline())
                {
                    P7Log.Print(P7LogTypes.Abnormal, "単軸の初期化エラー");
                }
                else
                {
                    motor.AxisNo = 0;
                    Childs.Add(motor);
                }
            }
            else if (ampTypeOfMotorCount > 1 && Childs.Count < ampTypeOfMotorCount)
            {
                // Only the missing motors are created. For example, MaxMotorCount 3 with one
                // existing child gives initMotorCnt 2, and the new motors get axes 1 and 2,
                // because AxisNo follows the loop counter rather than Childs.Count.
                int initMotorCnt = ampTypeOfMotorCount - Childs.Count;
                for (int motorNum = 1; motorNum <= initMotorCnt; motorNum++)
                {
                    var motor = new A6Motor(Comm, Parameters);
                    if (!motor.UpdateForOnline())
                    {
                        P7Log.Print(P7LogTypes.Abnormal, string.Format("モータ{0}の初期化エラー", motorNum));
                    }
                    else
                    {
                        motor.AxisNo = (byte)(motorNum);
                        Childs.Add(motor);
                    }
                }
            }

            // With no usable motor the amplifier stays offline. Childs[0] is dereferenced a few
            // lines below, so this check must come before it.
            if (Childs.Count == 0)
            {
                return false;
            }

            //オンラインモードに設定
            IsOnline = true;

            //信号表示のピン定義を設定
            InitPinSettingItem(false);

            //波形グラフィック表示の項目を構築
            SetWaveGraphicItemsDB(Childs[0].LinearAmpType);

            //電子ギアの情報を作成
            CreateElectronicGearSetting();

            // The FrequencyParameter built here is what ApplySignal, CheckFftStart,
            // ChangeFFTServoOnOff and GetTotalFftData read later. It is only reached once at least
            // one motor exists.
            CreateFrequencyParameter();
            // True means at least one motor was created and IsOnline has been set.
            return true;
        }

        /// <summary>
        /// オンライン：シリーズ固有情報（）情報を更新
        /// </summary>
        public override bool SeriesUnkwonAmpsUpdateForOnline(string productNo)
        {
            // バージョン情報の読み込み
            VersionInfo.Update();

            // パラメータ一覧を読み込む
            var dBParameter = PanatermManager.Instance.GetParameterDB(productNo);
            // Unlike UpdateForOnline, a missing database aborts here. The productNo argument is
            // used only for this lookup; this method neither reads nor changes SerialNo or
            // ProductNo.
            if (dBParameter == null)
            {
                return false;
            }

            // The same filtered list is shared by every motor created below.
            Parameters = dBParameter.Where(p => p.IsEnable).ToList();

            //オンラインモードを初期化
            IsOfflineMode = false;

            // 軸数を取得して子(Motors)を初期化する
            int ampTypeOfMotorCount = MaxMotorCount; //モータ数
            // The motor-creation rules match UpdateForOnline: one axis 0 for a single-axis
            // amplifier, otherwise only the missing axes, numbered from 1.
            if ((ampTypeOfMotorCount == 1) && (Childs.Count == 0))
            {
                var motor = new A6Motor(Comm, Parameters);
                if (!motor.UpdateForOnline())
                {
                    P7Log.Print(P7LogTypes.Abnormal, "単軸の初期化エラー");
                }
                else
                {
                    motor.AxisNo = 0;
                    Childs.Add(motor);
                }
            }
            else if (ampTypeOfMotorCount > 1 && Childs.Count < ampTypeOfMotorCount)
            {
                int initMotorCnt = ampTypeOfMotorCount - Childs.Count;
                for (int motorNum = 1; motorNum <= initMotorCnt; motorNum++)
                {
                    var motor = new A6Motor(Comm, Parameters);
                    if (!motor.UpdateForOnline())
                    {
                        P7Log.Print(P7LogTypes.Abnormal, string.Format("モータ{0}の初期化エラー", motorNum));
                    }
                    else
                    {
                        motor.AxisNo = (byte)(motorNum);
                        Childs.Add(motor);
                    }
                }
            }

            // Without a motor, the Childs[0] access below would fail, so the method stops here
            // with false.
            if (Childs.Count == 0)
            {
                return false;
            }

            //オンラインモードに設定
            IsOnline = true;

            //信号表示のピン定義を設定
            InitPinSettingItem(false);

            //波形グラフィック表示の項目を構築
            SetWaveGraphicItemsDB(Childs[0].LinearAmpType);

            //切断状態に設定
            DisConnected();
            // Returns true after DisConnected() has run, so the instance ends with motors, pins
            // and waveform items built but in the state DisConnected sets. Electronic-gear and
            // frequency settings are not created on this path.
            return true;
        }

        /// <summary>
        /// UpdateForOffline
        /// オフライン：サーボアンプの情報を取得
        /// </summary>
        public override bool UpdateForOffline(
            string ampProductNo,
            string ampSerialNo,
            string ampNickName,
            bool isLoadParameter = true,
            ProjectFile.ServoAmpVersionInfo ampVersionInfo = null,
            string motorType = "")
        {
            // ProductNo is assigned first because the linear-amp check and the parameter lookup
            // below both read it. It stays changed even if a later step returns false.
            ProductNo = ampProductNo;


            //シリーズに応じて測定波形のアイテムを作成
            if (SeriesInfo.Instance.IsLinearAmp(ProductNo))
            {
                // 直動機能の搭載機種

                // FrequencySetupViewModelを作る前にモータを作る必要がある。
                // モータタイプが空の場合
                if (motorType == string.Empty)
                {
                    // デフォルトはモータタイプは回転型とする
                    SetWaveGraphicItemsDB(Motor.MotorType.Basic);
                }

                // motorNumber = 0 : 直動アンプ
                // motorNumber >= 1 : 回転アンプ
                else if (int.Parse(motorType) == 0)
                {
                    // motorType is parsed as an integer before the Enum branches. int.Parse throws
                    // FormatException on non-numeric text, so only numeric strings get further,
                    // and "0" always selects the linear type.
                    SetWaveGraphicItemsDB(Motor.MotorType.Liner);
                }
                else if (Enum.TryParse(motorType, out Motor.MotorType modelNumber))
                {
                    // Enum.TryParse accepts any numeric string, even one with no named member such
                    // as "99". IsDefined filters those out, and the method then returns false.
                    if (Enum.IsDefined(typeof(Motor.MotorType), modelNumber))
                    {
                        SetWaveGraphicItemsDB(modelNumber);
                    }
                    else
                    {
                        // An undefined motor type number stops offline setup before parameters or
                        // motors are touched.
                        return false;
                    }
                }
                else
                {
                    // Reached only when Enum.TryParse rejects the text.
                    return false;
                }
            }
            else
            {
                // 回転機能の搭載機種
                SetWaveGraphicItemsDB(Motor.MotorType.Basic);
            }

            // パラメータ一覧を読み込む
            if (isLoadParameter)
            {
                // Skipped when the caller passes isLoadParameter false; Parameters then keeps its
                // current contents and may be null when motors are created.
                var dBParameters = PanatermManager.Instance.GetParameterDB(ProductNo);
                // The null-conditional yields null when no database exists for ProductNo, and that
                // case is rejected just below.
                Parameters = dBParameters?.Where(p => p.IsEnable).ToList();
                // Both a missing database and a database with no enabled entry end offline setup
                // with false.
                if (Parameters == null || Parameters.Count == 0)
                {
                    return false;
                }
            }

            // バージョン情報
            if (ampVersionInfo != null)
            {
                // Version data comes from the project file, not the drive. It is applied only when
                // VersionInfo is the A6 reader created in the constructor.
                if (VersionInfo is DeviceInformation.FirmwareVersionInfo.A6FirmwareVersionInfo)
                {
                    (VersionInfo as DeviceInformation.FirmwareVersionInfo.A6FirmwareVersionInfo).ReadServoAmpVersionInfo(ampVersionInfo);
                }
            }

            // These are assigned after the early returns, so a false result leaves SerialNo and
            // NickName unchanged while ProductNo has already been replaced.
            SerialNo = ampSerialNo;
            NickName = ampNickName;
            // The offline path always ends with IsOnline false, whatever state the instance had
            // before.
            IsOnline = false;

            // 軸数を取得して子(Motors)を初期化する
            int ampTypeOfMotorCount = MaxMotorCount; //モータ数
            // Offline motors get a null Comm and empty identifiers. The creation rules match the
            // online path, and a motor that fails UpdateForOffline is logged and skipped.
            if ((ampTypeOfMotorCount == 1) && (Childs.Count == 0))
            {
                var motor = new A6Motor(null, Parameters);
                if (!motor.UpdateForOffline(string.Empty, string.Empty, string.Empty))
                {
                    P7Log.Print(P7LogTypes.Abnormal, "単軸の初期化エラー");
                }
                else
                {
                    motor.AxisNo = 0;
                    Childs.Add(motor);
                }
            }
            else if (ampTypeOfMotorCount > 1 && Childs.Count < ampTypeOfMotorCount)
            {
                int initMotorCnt = ampTypeOfMotorCount - Childs.Count;
                for (int motorNum = 1; motorNum <= initMotorCnt; motorNum++)
                {
                    var motor = new A6Motor(null, Parameters);
                    if (!motor.UpdateForOffline(string.Empty, string.Empty, string.Empty))
                    {
                        P7Log.Print(P7LogTypes.Abnormal, string.Format("モータ{0}の初期化エラー", motorNum));
                    }
                    else
                    {
                        motor.AxisNo = (byte)(motorNum);
                        Childs.Add(motor);
                    }
                }
            }

            //オフラインモードに設定
            IsOfflineMode = true;
            
            //信号表示のピン定義を設定
            InitPinSettingItem(false);
            
            // 標準パラメータの設定(最小変更単位、最大、最小、制限方式)読み込み
            LoadFactoryDefaultUserParameters();

            // パラメータデータベースの標準パラメータ設定読み込み
            LoadDataBeseDefaultParameters();

            //電子ギアの情報を作成
            CreateElectronicGearSetting();

            //周波数特性算出パラメータ
            CreateFrequencyParameter();

            // Unlike the online paths, success here does not require any motor in Childs. Pin
            // items, default parameters, gear settings and frequency parameters are built
            // regardless.
            return true;
        }

        /// <summary>
        /// ドライブの接続状態をチェック
        /// </summary>
        public override void UpdateOnlineState()
        {
            // 0. モジュールへの接続
            ServoAmp device = PanatermManager.Instance.ConnectModule(SerialNo, ProductNo, true);
            // A mock module is tried only when no real module answered for this serial and product
            // number.
            if (device == null)
            {
                // 1. モックモジュールへの接続
                device = PanatermManager.Instance.ConnectMockModule(SerialNo, ProductNo);
            }

            if (device != null)
            {
                // The found module's Comm replaces this instance's own, and each motor is rebound
                // to it further down.
                Comm = device.Comm;

                // A module that connected while an execution right is held is treated as unusable:
                // the dialog may be shown, then the connection is dropped and the amplifier marked
                // offline.
                if (device.IsUsingGetExecutionRight())
                {
                    // 実行権確保しているかつ、Connectが失敗した場合は他のツールによりシリアルNo取得中の状態とする。
                    if (!IsViewedEnableGetExecutionRightMsg)
                    {
                        // UIスレッドでメッセージを表示する。
                        Application.Current.Dispatcher.Invoke(() =>
                        {
                            // Dispatcher.Invoke runs the dialog synchronously on the UI thread, so
                            // this method blocks until the user closes it.
                            string body = string.Format(Resources.MsgErrorCannotConnectForGetExecutionRight, device.DisplayPIN);
                            string caption = Resources.TitleError;
                            SolveRex.MessageDialog.ShowDialog(SolveRex.MessageDialog.MessageTypes.OK, body, Application.Current.MainWindow, SolveRex.MessageDialog.DefaultButton.Button1, caption);
                        });
                        // 一度表示したらメッセージ表示状態を維持する。
                        // Connect失敗したが、他ツールはシリアルNo読み込み中で処理終了後にNo取得し、接続可能な場合があるため。
                        IsViewedEnableGetExecutionRightMsg = true;
                    }
                    // The module's Comm has already been adopted above, so disconnecting it here
                    // also closes this instance's connection.
                    IsOnline = false;
                    Comm.DisConnect();
                    return;
                }
                else
                {
                    // Clearing the flag lets the execution-right dialog appear again the next time
                    // that situation arises.
                    IsViewedEnableGetExecutionRightMsg = false;
                    IsOnline = true;
                    foreach (Motor motor in Childs)
                    {
                        motor.Comm = Comm;
                        // Each motor gets up to RetryMax attempts. A motor that never succeeds
                        // stays in Childs, and the amplifier still counts as online.
                        for (int i = 0; i < RetryMax; i++)
                        {
                            if (motor.UpdateForOnline())
                            {
                                break;
                            }
                        }
                    }
                    return;
                }
            }
            else
            {
                // With no module found and no earlier Comm there is nothing to verify, so the
                // amplifier is simply marked offline.
                if (Comm == null)
                {
                    IsOnline = false;
                    return;
                }

                if (IsOnline)
                {
                    //コネクト状態を確認
                    //接続方向入替の影響によるなりすまし確認のため、シリアルNo.の確認
                    var comSerialNo = new ComSerialNo();
                    // The serial number read back over the existing connection must equal
                    // SerialNo. A different drive answering on the same port is treated as
                    // disconnected.
                    if (Comm != null && Comm.SendCommand(comSerialNo))
                    {
                        if (SerialNo == comSerialNo.SerialNo)
                        {
                            IsOnline = true;
                            // The connection is confirmed, so all motors are refreshed over the
                            // current Comm without creating new ones.
                            UpdateForAllMotor();
                            return;
                        }
                    }
                }
                // Reached when the amplifier was already offline or the serial check failed. Comm
                // is disconnected but not cleared, so a later call goes through the IsOnline test
                // again.
                Comm.DisConnect();
                IsOnline = false;
            }
        }

        /// <summary>
        /// 外部センサーによるサーオートオン状態取得
        /// </summary>
        public override bool GetExternalServoOnState()
        {
            //サーボON要求状態取得コマンド
            var comGetNoRotateCause = new ComGetNoRotateCause();
            // Returns true only when Comm exists, the query succeeds and element 1 of
            // NoRotateCause is clear. Any communication failure reads as false.
            return Comm != null && Comm.SendCommand(comGetNoRotateCause) && !comGetNoRotateCause.NoRotateCause[1];
        }

        /// <summary>
        /// アンプの状態を更新する
        /// </summary>
        public override void UpdateAmpStatus()
        {
            // アンプ情報を更新する。
            GetAmpNickName();

            // アラームの履歴を参照しておく
            if (GetAlarms())
            {
                // アラーム発生回数とワーニング発生を決めるための処理。
                SetAlarmCount();
                // Alarm and warning counts are recomputed only when GetAlarms succeeded, so a
                // failed read keeps the previous counts.
                SetWarningCount();
            }

            // 保存しておく
            var prevServoOn = IsServoOn;

            // 現在の状態を保存しておく
            var isExternalServoOn = GetExternalServoOnState();
            // OR-ing with the earlier IsServoOn keeps IsExternalServoOn true while the servo is
            // on, even when the external query reports off or fails.
            IsExternalServoOn = isExternalServoOn || prevServoOn;
        }

        /// <summary>
        /// 履歴情報取得
        /// </summary>
        public override void GetAlarmHistories()
        {
            // The result of GetAlarms is dropped, so callers cannot tell whether the history was
            // refreshed.
            GetAlarms();
        }

        /// <summary>
        /// ドライブを再起動
        /// </summary>
        public override bool Reboot(Motor motor, out RebootErrorType rebootErrorType, RebootMode rebootMode = RebootMode.Config)
        {
            // Success is assumed at first, and each failure branch below overwrites it with a
            // specific error type.
            rebootErrorType = RebootErrorType.Success;
            if (!IsOnline)
            {
                rebootErrorType = RebootErrorType.OfflineError;
                return false;
            }

            // Three sends reuse one ComReboot instance and differ only in CmdCounter 0, 1 and 2.
            // Each must succeed with ErrorResultCode 0 before the next one is sent.
            try
            {
                // コマンドインスタンス
                var command = new ComReboot(0, RebootMode.Config);

                // 第1段の送信(0x97)
                command.CmdCounter = 0;
                // On failure, the error code and Result of the stage that failed are passed to
                // GetRebootErrorType, so the reported type reflects that stage.
                if (!Comm.SendCommand(command) || command.ErrorResultCode != 0)
                {
                    P7Log.Print(P7LogTypes.Abnormal, "Reboolエラー(ユーザー) 0");
                    rebootErrorType = GetRebootErrorType(command.ErrorResultCode, command.Result);
                    return false;
                }

                // A 100 ms pause separates each stage from the next send.
                Thread.Sleep(100);

                // 第2段の送信(0x98)
                command.CmdCounter = 1;
                if (!Comm.SendCommand(command) || command.ErrorResultCode != 0)
                {
                    P7Log.Print(P7LogTypes.Abnormal, "Reboolエラー(ユーザー) 1");
                    rebootErrorType = GetRebootErrorType(command.ErrorResultCode, command.Result);
                    return false;
                }

                Thread.Sleep(100);

                // 第3段の送信(0x9F)
                command.CmdCounter = 2;

                // 送信した直後、ドライブの再起動する可能性があるため、
                // 返答が得られない場合が想定される。その場合は送信失敗となる。
                if (!Comm.SendCommand(command) || command.ErrorResultCode != 0)
                {
                    P7Log.Print(P7LogTypes.Abnormal, "Reboolエラー(ユーザー) 2");
                    rebootErrorType = GetRebootErrorType(command.ErrorResultCode, command.Result);
                    return false;
                }
            }
            catch (Exception ex)
            {
                P7Log.Print(P7LogTypes.Exception, ex.Message);
            }

            return true;
        }
        #endregion
        #region モデルバージョン＆リビジョン情報用の関数
        /// <summary>
        /// CPU1メインプログラムのバージョンor改訂情報を取得する。
        /// </summary>
        /// <param name="getMode">0 Version, 1 Revision</param>
        public string GetCpu1MainVersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // getMode 0 requests the version, and any other value, not only 1, requests the
            // revision.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU1Main, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU1Main, 1);
            }
            // A failed send yields string.Empty rather than null.
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// CPU1ブートプログラムのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetCpu1BootVersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // Same 0 / non-zero mapping as the CPU1 main getter, here selecting the CPU1 boot
            // program.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU1Boot, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU1Boot, 1);
            }
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// CPU2メインプログラムのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetCpu2MainVersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // Same mapping, selecting the CPU2 main program.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU2Main, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU2Main, 1);
            }
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// CPU2ブートプログラムのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetCpu2BootVersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // Same mapping, selecting the CPU2 boot program.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU2Boot, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU2Boot, 1);
            }
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// FPGAプログラムのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetFpgaVersionOrRevision(int getMode)
        {
            // Unlike the other getters, this one passes getMode through unchanged, so each value
            // from 0 to 6 selects its own item. Anything outside that range returns string.Empty
            // without sending a command.
            if (getMode < 0 || getMode > 6)
            {
                return string.Empty;
            }
            var comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.FPGA, getMode);
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// CPU1共通モジュールのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetCpu1CommonVersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // Same 0 / non-zero mapping, selecting the CPU1 common module.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU1Common, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU1Common, 1);
            }
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// CPU2共通モジュールのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetCpu2CommonVersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // Same mapping, selecting the CPU2 common module.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU2Common, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.CPU2Common, 1);
            }
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Diagサブマイコンのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetDiagnoseSubMicomVersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // Same mapping, selecting the Diag sub-microcontroller.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.Diag, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.Diag, 1);
            }
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// セーフティユニットのCPU1プログラムのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetSafetyUnitCpu1VersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // Same mapping, selecting the safety unit's CPU1 program.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.SafetyCPU1, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.SafetyCPU1, 1);
            }
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// セーフティユニットのCPU2プログラムのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetSafetyUnitCpu2VersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // Same mapping, selecting the safety unit's CPU2 program.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.SafetyCPU2, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.SafetyCPU2, 1);
            }
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// セーフティユニットのFPGAプログラムのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetSafetyUnitFpgaVersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // Same mapping, selecting the safety unit's FPGA program.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.SafetyFPGA, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.SafetyFPGA, 1);
            }
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// セーフティユニットのCPUブートプログラムのバージョンor改訂情報を取得する。
        /// </summary>
        public string GetSafetyUnitCpuBootVersionOrRevision(int getMode)
        {
            ComGetVersionAndRevision comGetVersionAndRevision;
            // Same mapping, selecting the safety unit's boot program.
            if (getMode == 0)
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.SafetyBoot, 0);
            }
            else
            {
                comGetVersionAndRevision = new ComGetVersionAndRevision(GetVersionAndRevisionSelectMain.SafetyBoot, 1);
            }
            if (Comm.SendCommand(comGetVersionAndRevision))
            {
                return comGetVersionAndRevision.VersionOrRevisionInfo;
            }
            else
            {
                return string.Empty;
            }
        }
        #endregion

        /// <summary>
        /// バッテリレス アブソリュートエンコーダを初期化できるかどうか判定する
        /// </summary>
        /// <returns>バッテリレス アブソリュートエンコーダを初期化できればtrue</returns>
        public override bool CanBootBatteryRefresh()
        {
            // Refresh is allowed only if every test below passes: the first motor is online, an
            // alarm is present, and that alarm is neither main 21 / sub 0 nor flagged with bit
            // 0x08 in the first simultaneous entry's HardErr.
            bool ret = true;

            // モータオフラインは阻害とする
            ret &= Childs[0].IsOnline;

            bool readError = false;
            // readError is required by HasAlarm's ref signature; its value is not inspected here.
            if (HasAlarm(ref readError))
            {
                // Only the first entry of each list is examined. For example, AlarmList[0] equal
                // to 21-0 blocks the refresh even when the motor is online.
                if (AlarmAndWarnings.AlarmList[0].AlarmNoMain == 21 && AlarmAndWarnings.AlarmList[0].AlarmNoSub == 0)
                {
                    ret = false;
                }
                else if ((AlarmAndWarnings.SimultaneousAlarmList[0].HardErr & 0x08) > 0)
                {
                    // For example, HardErr 0x0C has bit 0x08 set and blocks the refresh, while
                    // 0x04 does not.
                    ret = false;
                }
            }
            else
            {
                // With no alarm at all the refresh is refused as well.
                ret = false;
            }

            return ret;
        }

        /// <summary>
        /// 絶対値出力状態であるかどうかを判定する
        /// </summary>
        public override bool IsForceOutput()
        {
            var comGetAmpStatus = new ComGetAmpStatus();
            // Returns false for a missing Comm or a failed send, as well as when the amplifier is
            // not in absolute-output mode.
            return Comm != null && Comm.SendCommand(comGetAmpStatus) && comGetAmpStatus.IsAbsOutputMode;
        }

        /// <summary>
        /// サンプリング周期取得 [ns]
        /// </summary>
        public override long GetSamplingCycleMin()
        {
            // Delegates to the static overload with this instance's ProductNo, so the result
            // depends on ProductNo being set first.
            return GetSamplingCycleMin(ProductNo);
        }

        /// <summary>
        /// ホワイトノイズ信号の生成指示
        /// </summary>
        /// <param name="fftErrorFactor">エラー要因</param>
        /// <returns>送信結果</returns>
        public override bool ApplySignal(out FftErrorFactor fftErrorFactor)
        {
            // This default remains when the send fails without a servo-off result, or when an
            // exception occurs.
            fftErrorFactor = FftErrorFactor.ConnectionFaildError;
            try
            {
                // MeasurementMode is cast directly, so its stored integer must match an
                // FftMeasureMode value.
                var fftMeasureMode = (FftMeasureMode)FrequencyParameter.MeasurementMode;

                var comApplieWhitNoise = new ComApplyWhiteNoise(fftMeasureMode)
                {
                    SamplingRate = (byte)FrequencyParameter.SamplingRate
                };

                // The servo on/off modes send the command with rate, amplitude and offset all
                // zero. TorqueSpeedPosClosedLoop keeps the sampling rate and sets neither
                // amplitude nor offset.
                if (fftMeasureMode == FftMeasureMode.ServoOn ||
                    fftMeasureMode == FftMeasureMode.ServoOff)
                {
                    // サーボOn、サーボOffは、ホワイトノイズ生成の必要がないので、生成したくないようにしておく。
                    comApplieWhitNoise.SamplingRate = 0;
                    comApplieWhitNoise.OnesidedAmplitude = 0;
                    comApplieWhitNoise.Offset = 0;
                }
                else if (fftMeasureMode == FftMeasureMode.TorqueSpeedPosClosedLoop)
                {
                }
                else
                {
                    // Velocity closed loop sends Amplitude and Offset as they are. Every other
                    // mode scales both by 20; for example, Amplitude 15 and Offset -3 become 300
                    // and -60.
                    if (fftMeasureMode == FftMeasureMode.VelocityClosedLoop)
                    {
                        comApplieWhitNoise.OnesidedAmplitude = (short)FrequencyParameter.Amplitude;
                        comApplieWhitNoise.Offset = (short)FrequencyParameter.Offset;
                    }
                    else
                    {
                        comApplieWhitNoise.OnesidedAmplitude = (short)(FrequencyParameter.Amplitude * 20);
                        comApplieWhitNoise.Offset = (short)(FrequencyParameter.Offset * 20);
                    }
                }

                if (Comm.SendCommand(comApplieWhitNoise))
                {
                    fftErrorFactor = FftErrorFactor.Normal;
                    // IsFFTServoOn is set only when auto servo-on is enabled; otherwise the servo
                    // state is left to ChangeFFTServoOnOff.
                    if (IsFFTAutoServoOn)
                    {
                        IsFFTServoOn = true;
                    }
                    return true;

                }
                else
                {
                    // A servo-off rejection is reported as a measurement error, and any other
                    // failure keeps ConnectionFaildError.
                    if (comApplieWhitNoise.ResultIsServoOffError)
                    {
                        fftErrorFactor = FftErrorFactor.MeasurementFaildError;
                    }
                    return false;
                }
            }
            catch
            {
                // Any exception also returns false, with ConnectionFaildError.
                return false;
            }
        }

        /// <summary>
        /// FFTKickでのFFTスタートチェック
        /// </summary>
        /// <param name="errorMessage">エラーメッセージ</param>
        /// <returns>エラー判定</returns>
        public override bool CheckFftStart(out string errorMessage)
        {
            errorMessage = string.Empty;

            // 速度閉ループ特性以外はチェック項目が無いのでTrueを返答
            if ((FftMeasureMode)FrequencyParameter.MeasurementMode != FftMeasureMode.VelocityClosedLoop)
            {
                // Only velocity closed loop has start conditions; every other mode passes with an
                // empty message.
                return true;
            }

            // 測定設定エラー判定
            int ampOffsetSum = FrequencyParameter.Amplitude + Math.Abs(FrequencyParameter.Offset);
            // Amplitude plus the absolute offset must stay strictly below AmplitudeOffsetMax. For
            // example, Amplitude 300, Offset -250 and max 500 give 550 and fail; Amplitude 200
            // with the same offset gives 450 and passes. Equality also fails.
            if (ampOffsetSum >= FrequencyParameter.AmplitudeOffsetMax)
            {
                errorMessage = string.Format(Resources.MsgErrFftCondition, FrequencyParameter.AmplitudeOffsetMax);
                P7Log.Print(P7LogTypes.Abnormal, $"測定モード速度閉ループ特性、測定設定エラー 振幅＋オフセット絶対値{FrequencyParameter.AmplitudeOffsetMax}以上 v:{ampOffsetSum}");
                return false;
            }

            return true;
        }

        /// <summary>
        /// FFT測定時のサーボオンオフの切替
        /// </summary>
        /// <param name="servoOn">オンオフ指示</param>
        /// <returns>送信結果</returns>
        public override bool ChangeFFTServoOnOff(bool servoOn)
        {
            // isSendAutoSrvOn decides whether a servo command is sent at all. With auto servo-on,
            // switching on sends nothing and only starts the FFT.
            bool isSendAutoSrvOn = IsFFTAutoServoOn;

            // Switching on first requires the FFT servo parameter to be prepared; switching off
            // skips this step.
            if (servoOn && !ChangeEnableFFTServoParameter(isSendAutoSrvOn))
            {
                return false;
            }

            // アナログアンプで指令値位置フィードバック学習を行う場合、該当パラメータ(0x20 98)がないため、後の判定を満たすためオートサーボオンを立てる。
            if (IsA6 && SeriesInfo.Instance.IsAnalogTypeServoAmp(ProductNo))
            {
                // For analog A6 amplifiers, an external servo-on request refuses the switch when
                // auto servo-on is set; otherwise auto servo-on behaviour is forced.
                if (IsFFTAutoServoOn && GetExternalServoOnState())
                {
                    return false; // サーボオン送信が許可されていない。
                }
                isSendAutoSrvOn = true;
            }

            // Traced: with auto off, a command is sent for both on and off. With auto on and
            // servoOn true, no command is sent and StartFFTServoON runs alone. With auto on and
            // servoOn false, a ServoOff command is sent.
            bool sendStopFFT = (!servoOn) & isSendAutoSrvOn;
            if (!isSendAutoSrvOn || sendStopFFT)
            {
                var comRotate = new ComApplyWhiteNoise(servoOn ? FftMeasureMode.ServoOn : FftMeasureMode.ServoOff);
                // Success requires both a completed send and ErrorResultCode 0.
                if (Comm.SendCommand(comRotate) && (comRotate.ErrorResultCode == 0))
                {
                    IsFFTServoOn = servoOn;

                    if(IsFFTServoOn)
                    {
                        // The FFT start or stop follows the new IsFFTServoOn value only after the
                        // drive accepted the command.
                        StartFFTServoON();
                    }
                    else
                    {
                        CallStopFFT();
                    }
                    return true;
                }
                else
                {
                    // On failure, only an off request clears IsFFTServoOn; a failed on request
                    // leaves it unchanged.
                    if (!servoOn)
                    {
                        // オフ送信失敗した場合は、収集情報でサーボオフとなってしまうためサーボオン状態を戻しておく。
                        IsFFTServoOn = false;
                    }
                    return false;
                }
            }
            else
            {
                // Auto servo-on switching on: the drive is not commanded here, and only the FFT
                // servo-on sequence is started.
                StartFFTServoON();
                return true;
            }
        }

        /// <summary>
        /// FFTキャンセル
        /// </summary>
        public override void CanceledFFT()
        {
            // Resends the current measurement mode with zero amplitude; no other field of the
            // command is set here.
            var command = new ComApplyWhiteNoise((FftMeasureMode)FrequencyParameter.MeasurementMode)
            {
                OnesidedAmplitude = 0
            };

            if ((Comm != null) && Comm.SendCommand(command))
            {
                // IsFFTServoOn is cleared only when the send succeeded and auto servo-on is
                // enabled, matching the condition under which ApplySignal set it.
                if (IsFFTAutoServoOn)
                {
                    IsFFTServoOn = false;
                }
            }
        }

        /// <summary>
        /// EtherCATステータス取得
        /// </summary>
        public override void GetEtherCatState()
        {
            // The state is reset on every call, so an offline amplifier or a failed read leaves
            // Unknown.
            EtherCatState = EtherCatState.Unknown;
            if (!IsOnline)
            {
                return;
            }
            // Only status 2 counts as Init; every other value read successfully maps to
            // OtherThanInit.
            if (GetEtherCatState(out var status))
            {
                // EtherCAT 開始中かどうか判定 (2:Init)
                if (status == 2)
                {
                    EtherCatState = EtherCatState.Init;
                }
                else
                {
                    EtherCatState = EtherCatState.OtherThanInit;
                }
            }
        }

        /// <summary>
        /// 【A6シリーズ】ニックネーム取得
        /// </summary>
        public override bool GetAmpNickName()
        {
            // With no Comm, as in an offline instance, the nickname is kept and the call counts as
            // success.
            if (Comm == null)
            {
                return true;
            }

            var comAmpNickName = new ComAmpNickName();
            if (!Comm.SendCommand(comAmpNickName))
            {
                P7Log.Print(P7LogTypes.Abnormal, "ニックネーム取得エラー");
                return false;
            }
            // The nickname is overwritten only after a successful read.
            NickName = comAmpNickName.NickName;

            return true;
        }

        /// <summary>
        /// FFT測定波形取得
        /// </summary>
        /// <param name="frequencyData">測定波形取得用データ</param>
        /// <param name="fftErrorFactor">エラー要因</param>
        /// <returns>送信結果</returns>
        public override bool GetTotalFftData(FrequencyData frequencyData, out FftErrorFactor fftErrorFactor)
        {
            // Starts as Normal and may become TorqueSaturationError while the method still returns
            // true.
            fftErrorFactor = FftErrorFactor.Normal;
            List<short> resultData = new List<short>();
            // Blocks 0 to 63 are requested in order; blockCnt advances only when a block's data is
            // accepted.
            const int reqestFftDataNum = 64; // 必要な測定データ数
            int blockCnt = 0;                // 測定データ数
            bool isFirst = true;             // 初回ステップに対する処理
            while (blockCnt < reqestFftDataNum)
            {
                // FFT測定データ読み込み
                if (!GetFFTData((byte)blockCnt, out var readFFT, out var errorCode))
                {
                    // A transport failure aborts, and frequencyData is left untouched because
                    // ResultDatas is assigned only after the loop.
                    fftErrorFactor = FftErrorFactor.MeasurementFaildError;
                    return false;
                }

                // エラー要因判定
                if ((errorCode & (1 << 1)) != 0)
                {
                    // ビット1(コマンドブロック番号異常ビット) によるエラー
                    fftErrorFactor = FftErrorFactor.MeasurementFaildError;
                    return false;
                }
                // Torque saturation is never cleared once set. From then on the next branch is
                // skipped, so later blocks are accepted without checking bit 0.
                if ((errorCode & (1 << 2)) != 0)
                {
                    // ビット2 はトルク飽和として扱い、そのまま続行する。
                    fftErrorFactor = FftErrorFactor.TorqueSaturationError;
                }

                // 測定波形
                if (errorCode > 0 && fftErrorFactor != FftErrorFactor.TorqueSaturationError)
                {
                    // ビット0 が立っている場合は待機して再読込
                    // 上記以外はエラー
                    if (0 != (errorCode & (1 << 0)))
                    {
                        // FFT測定データの読み込みを20[ms]毎に行う
                        Thread.Sleep(20);
                    }
                    else
                    {
                        // Any non-zero code without bit 0 ends the measurement, for example 0x08.
                        // When bit 0 is set, the same block number is requested again after 20 ms.
                        fftErrorFactor = FftErrorFactor.MeasurementFaildError;
                        return false;
                    }
                }
                else if (isFirst && blockCnt == 0)
                {
                    // 分析開始後、1回目のステップでビット7により
                    // データが不定の場合がある。
                    // その場合、次のステップで正しいデータを取得できるので取得しない。
                    isFirst = false;
                    // The first clean read of block 0 is dropped once, and block 0 is read again
                    // after 20 ms.
                    Thread.Sleep(20);
                }
                else
                {
                    // 測定データ取得
                    resultData.AddRange(readFFT);
                    // Each accepted block appends all its samples, so the total length is the sum
                    // of the 64 block lengths.
                    blockCnt++;
                }
            }

            // 測定データ取得
            frequencyData.ResultDatas = resultData.ToList();

            // パラメータ読み込み
            List<Parameter> paramDatas = new List<Parameter>();

            // Each buffer parameter must exist in the first motor's SettingParameters. A single
            // missing ID aborts with fftErrorFactor unchanged, after ResultDatas has already been
            // assigned.
            int[] bufMonitorParams = FrequencyData.A6BufferParamIds;
            foreach (var bufferParamId in bufMonitorParams)
            {
                var paramData = Childs[0].SettingParameters.Where(x => x.Id == bufferParamId).FirstOrDefault();
                if (paramData == null)
                {
                    P7Log.Print(P7LogTypes.Abnormal, $"パラメータ(ID:{bufferParamId})が取得できませんでした。");
                    return false;
                }
                // Velocity closed loop uses the stored setting. Other modes re-read the value from
                // the drive, and a failed read keeps the stored value.
                if ((FftMeasureMode)FrequencyParameter.MeasurementMode != FftMeasureMode.VelocityClosedLoop)
                {
                    // 速度閉ループ測定以外は、実際の値を取得。
                    if (ReadParameter(Parameter.GetAnssrotment(bufferParamId), Parameter.GetNo(bufferParamId), out long value))
                    {
                        paramData.Value = value;
                    }
                }
                paramDatas.Add(paramData);
            }

            bool isLinearAmp = SeriesInfo.Instance.IsLinearAmp(frequencyData.AmpProductId);         // 直動アンプであるか
            // These four values are taken from paramDatas and feed the two conversion coefficients
            // below.
            long rate = paramDatas.Where(x => x.Id == 9005000).FirstOrDefault().Value;              // 0x90 05:エンコーダ分解能設定
            long resolution = paramDatas.Where(x => x.Id == 20040000).FirstOrDefault().Value;       // 0x20 40:ユーザ設定インダクタンス分解能
            long inductance = paramDatas.Where(x => x.Id == 20041000).FirstOrDefault().Value;       // 0x20 41:ユーザー設定モータインダクタンス
            long unitSetting = paramDatas.Where(x => x.Id == 9000000).FirstOrDefault().Value;       // 0x90:単位系選択

            // トルク→回転数換算率 と 単位系換算率 算出
            double torqueToRpmCoefficient = FrequencyData.CalcA6TorqueToRpmCoefficient(isLinearAmp, rate, resolution, inductance);
            double unitConvertCoefficient = FrequencyData.CalcA6UnitConvertCoefficient(false, isLinearAmp, unitSetting);

            int samplingRate = FrequencyParameter.SamplingRate;

            // バッファに保存した測定波形読込データを入出力波形データに加工し設定する。
            frequencyData.BuildA6IOBuffer(FrequencyParameter, torqueToRpmCoefficient, unitConvertCoefficient, samplingRate);

            // Returns true even when torque saturation was flagged; callers tell the cases apart
            // through fftErrorFactor.
            return true;
        }

        /// <summary>
        /// 自動調整コマンド
        /// </summary>
        /// <param name="monitor">結果モニタ</param>
        /// <returns>送信結果</returns>
        public override bool AutoTuning(out A7TuningResult.TuningResultMonitors monitor)
        {
            // An empty parameter list is handed to ComAutoTuning, and the result is read from
            // command.TuningResult.
            List<Parameter> autoParameter = new List<Parameter>();
            var command = new ComAutoTuning(AutoTuningMeasurementMode, (byte)AutoTuningMeasurementNum, (short)AutoTuningMeasurementTime, IsEnableProtective ? 1 : 0, (short)OscillationDetectionLevel, autoParameter);
            // A missing Comm or a failed send still returns a new monitor object, so the out value
            // is never null.
            if (Comm == null || !Comm.SendCommand(command))
            {
                monitor = new A7TuningResult.TuningResultMonitors();
                return false;
            }
            monitor = new A7TuningResult.TuningResultMonitors(command.TuningResult);
            return true;
        }

        /// <summary>
        /// モータタイプの取得
        /// </summary>
        /// <returns></returns>
        public override long GetAmpMotorType()
        {
            // Reads a single user parameter with arguments 9 and 0.
            var command = new ComUserParameterReadSingle(9, 0, true);
            if (!Comm.SendCommand(command))
            {
                P7Log.Print(P7LogTypes.Abnormal, $"モータタイプ取得エラー");
                // 0 is returned on failure, which a caller cannot tell apart from a read value of
                // 0.
                return 0;
            }

            return command.Value;
        }

        /// <summary>
        /// FFT測定結果を取得
        /// </summary>
        /// <param name="blockNo">要求ブロックNo</param>
        /// <param name="resultData">測定結果</param>
        /// <param name="errorCode">エラー要因</param>
        /// <returns>送信結果</returns>
        public bool GetFFTData(byte blockNo, out List<short> resultData, out byte errorCode)
        {
            // The outputs are initialised first so they hold defined values even when an exception
            // is thrown.
            resultData = new List<short>();
            errorCode = 0;
            var command = new ComReadFFTData(blockNo);
            bool ret = false;
            try
            {
                // 通信時に エラー応答振動注意シーケンス を行う。
                ret = Comm.SendCommandForGetMotorError(command);

                // エラー要因
                errorCode = command.ErrorResultCode;

                // Data and error code are copied even when the send returned false, so
                // GetTotalFftData can inspect the error bits of a refused block.
                for (var ii = 0; ii < command.ResultData.Length; ii++)
                {
                    resultData.Add(command.ResultData[ii]);
                }
                return ret;
            }
            catch
            {
                // An exception returns false; resultData keeps whatever was copied before it, and
                // errorCode keeps the value set so far.
                return false;
            }
        }

        /// <summary>
        /// 【A6シリーズ】シリアル番号取得
        /// </summary>
        public bool GetAmpSerialNo()
        {
            var comSerialNo = new ComSerialNo();
            // On failure SerialNo keeps its previous value and UpdateForOnline stops.
            if (!Comm.SendCommand(comSerialNo))
            {
                P7Log.Print(P7LogTypes.Abnormal, "シリアル番号取得エラー");
                return false;
            }
            SerialNo = comSerialNo.SerialNo;

            return true;
        }

        /// <summary>
        /// 【A6シリーズ】プロダクト番号取得
        /// </summary>
        public bool GetAmpProductNo()
        {
            var comProductNo = new ComProductNo();
            if (!Comm.SendCommand(comProductNo))
            {
                P7Log.Print(P7LogTypes.Abnormal, "プロダクト番号取得エラー");
                // The placeholder replaces any earlier ProductNo, so later lookups see this fixed
                // value rather than a stale product number.
                ProductNo = ReadErrorProductNo;
                return false;
            }
            // Assigned only after a successful read.
            ProductNo = comProductNo.ProductNo;
            return true;
        }

        #region プロテクト

        /// <summary>
        /// FFTスタート実行後、FFTサンプリングが行われたかどうかを判断する関数
        /// </summary>
        protected override bool CheckFFTSamplingFinished(out bool isSampling, out FftErrorFactor fftErrorFactor)
        {
            // This default remains when a refused read shows neither bit 0 nor bit 1.
            fftErrorFactor = FftErrorFactor.ConnectionFaildError;
            var comReadFFTData = new ComReadFFTData(0);
            if (!Comm.SendCommand(comReadFFTData))
            {
                // A refused read with bit 0 set means sampling is still running, which counts as
                // success with isSampling true.
                isSampling = (comReadFFTData.ErrorResultCode & (1 << 0)) == (1 << 0);
                if (isSampling)
                {
                    fftErrorFactor = FftErrorFactor.Normal;
                    return true;
                }
                else
                {
                    // 測定中以外による読込エラー:回転指令前
                    // ビット1(要求ブロック番号測定中異常ビット) によるエラー
                    if ((comReadFFTData.ErrorResultCode & (1 << 1)) != 0)
                    {
                        // Bit 1 marks a measurement error; otherwise the failure stays
                        // ConnectionFaildError.
                        fftErrorFactor = FftErrorFactor.MeasurementFaildError;
                    }
                    return false;
                }
            }
            // When the read is accepted, isSampling still reflects bit 0 and the result is success
            // with Normal.
            isSampling = (comReadFFTData.ErrorResultCode & (1 << 0)) == (1 << 0);
            fftErrorFactor = FftErrorFactor.Normal;
            return true;
        }
        #endregion
    }
}
