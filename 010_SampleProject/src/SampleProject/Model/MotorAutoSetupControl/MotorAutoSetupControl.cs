/*
 * Connects the selected servo amplifier in the device list to the MotorAutoSetupManager singleton,
 * so that the motor auto-setup screen can read and write parameters, run waveform and
 * frequency-response measurements and run linear auto-setup on that amplifier. Start must run
 * first. It fixes TargetAmp and isMock from the selected device and builds the amplifier
 * description. It then calls Init, which hands this object's private methods to the manager as
 * callbacks and registers the fixed parameter list. After that, each callback either forwards to
 * MotorAutoSetupMockDevice or drives TargetAmp directly. The blockNum and wgBlockNum counters
 * carry state between a Start… callback and the repeated Get… callbacks that follow it.
 */
using MotorAutoSetup.Model;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Threading;
using System.Windows.Controls;
using SampleProject.View;
using SampleProject.Model;
using SampleProject.Model.Device;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using ControlUnit = System.Int32;
using System.Globalization;
using SampleProject.Model.Managers;
using SampleProject.Model.Linear;
using Sample = SampleProject.Properties.Resources;
using ServoAmp = SampleProject.Model.Device.ServoAmp;
using AmpConnectionState = MotorAutoSetup.Model.ServoAmp.ConnectionState;

namespace SampleProject.Model.MotorAutoSetupControl
{
    /// <summary>
    /// Holds one target amplifier per Start call; every callback relies on TargetAmp having been
    /// set, and most index Childs[0] as the amplifier's single parameter holder.
    /// </summary>
    public class MotorAutoSetupControl
    {
        /// <summary>
        /// モック使用時かどうか
        /// </summary>
        private bool isMock;
        /// <summary>
        /// FFTで計測したブロック数
        /// </summary>
        private byte blockNum;
        /// <summary>
        /// 周波数特性テスト用ブロック数
        /// </summary>
        private byte wgBlockNum;
        /// <summary>
        /// モック使用時のデバイスクラス
        /// </summary>
        private MotorAutoSetupMockDevice motorAutoSetupMockDevice = new MotorAutoSetupMockDevice();
        /// <summary>
        /// 復帰時の操作タイミング競合を防止するためのロックオブジェクト
        /// 本来は不要だがサーボアンプ接続しながらテストコードを実行するとここに来ることがあるので対応
        /// </summary>
        private object connectResumeLock = new object();
        /// <summary>
        /// モーター簡単設定で扱うパラメータ一覧
        /// </summary>
        private static List<Tuple<int, int>> motorAutoSetupParameterList = new List<Tuple<int, int>>()
        {
            Tuple.Create<int, int>(0, 13),
            Tuple.Create<int, int>(3, 23),
            Tuple.Create<int, int>(3, 26),
            Tuple.Create<int, int>(6, 15),
            Tuple.Create<int, int>(9, 0),
            Tuple.Create<int, int>(9, 1),
            Tuple.Create<int, int>(9, 2),
            Tuple.Create<int, int>(9, 3),
            Tuple.Create<int, int>(9, 4),
            Tuple.Create<int, int>(9, 5),
            Tuple.Create<int, int>(9, 6),
            Tuple.Create<int, int>(9, 7),
            Tuple.Create<int, int>(9, 8),
            Tuple.Create<int, int>(9, 9),
            Tuple.Create<int, int>(9, 10),
            Tuple.Create<int, int>(9, 11),
            Tuple.Create<int, int>(9, 12),
            Tuple.Create<int, int>(9, 13),
            Tuple.Create<int, int>(9, 14),
            Tuple.Create<int, int>(9, 20),
            Tuple.Create<int, int>(9, 21),
            Tuple.Create<int, int>(9, 30),
            Tuple.Create<int, int>(9, 48),
            Tuple.Create<int, int>(9, 49),
            Tuple.Create<int, int>(16, 3),
            Tuple.Create<int, int>(18, 0),
            Tuple.Create<int, int>(18, 44)
        };
        /// <summary>
        /// モーターを制御するサーボアンプのクラス
        /// </summary>
        public ServoAmp TargetAmp { get; private set; }

        /// <summary>
        /// 画面が表示中かどうか
        /// </summary>
        public bool IsWindowVisible
        {
            get
            {
                // Visibility is not tracked here; it is read live from the manager each time.
                return MotorAutoSetupManager.Instance.IsWindowVisible;
            }
        }

        /// <summary>
        /// 再接続が必要かどうか
        /// </summary>
        public bool IsReConnect
        {
            get
            {
                // A hidden window never reports a reconnect, whatever the amplifier state is.
                if (!IsWindowVisible)
                {
                    return false;
                }

                // Only the Connected state counts, so an amplifier that is still in Connect (as
                // set by Start or ConnectResume) does not yet report a reconnect.
                return MotorAutoSetupManager.Instance.ServoAmp.GetAmpState() == AmpConnectionState.Connected;
            }
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public MotorAutoSetupControl() { }

        /// <summary>
        /// サーボアンプの初期化メソッド
        /// </summary>
        /// <returns>初期化結果</returns>
        public bool Init()
        {
            // Each assignment replaces whatever delegate the manager held before, so calling Init
            // again just rebinds the same methods to this instance rather than stacking them.
            MotorAutoSetupManager.Instance.ServoAmp.ReadParametersEvent = ReadParamters;
            MotorAutoSetupManager.Instance.ServoAmp.SendParametersEvent = SendParameters;
            MotorAutoSetupManager.Instance.ServoAmp.SendParameterEvent = SendParameter;
            MotorAutoSetupManager.Instance.ServoAmp.ReadParameterEvent = ReadParameter;
            MotorAutoSetupManager.Instance.ServoAmp.StartWaveGraphic = StartWaveGraphic;
            MotorAutoSetupManager.Instance.ServoAmp.GetWaveGraphicData = GetWaveGraphicData;
            MotorAutoSetupManager.Instance.ServoAmp.ExeLinearAutoSetup = ExeLinearAutoSetup;
            MotorAutoSetupManager.Instance.ServoAmp.GetPNVoltage = GetPNVoltage;
            MotorAutoSetupManager.Instance.ServoAmp.StartFFT = StartFFT;
            MotorAutoSetupManager.Instance.ServoAmp.GetFFTData = GetFFTData;
            MotorAutoSetupManager.Instance.ServoAmp.ExecFFT = ExecFFT;
            MotorAutoSetupManager.Instance.ServoAmp.WriteParametersEvent = WriteParameters;
            MotorAutoSetupManager.Instance.ServoAmp.GetDifferenceParameters = GetDifferenceParameters;
            MotorAutoSetupManager.Instance.ServoAmp.IsValidBlockOpeFunc = IsValidBlockOpeFunc;
            // The series check is registered on the manager itself, not on its ServoAmp, and
            // compares against the AmpData that SetAmpData stored.
            MotorAutoSetupManager.Instance.CheckDiffSeriesFunc = CheckDiffSeries;

            // Registration needs TargetAmp, so Init is only meaningful after Start has picked an
            // amplifier; its result becomes Init's result.
            return AddMotorAutoSetupParametersConfigs();
        }

        /// <summary>
        /// モーター簡単設定を開始する
        /// </summary>
        public bool Start()
        {
            // 起動中のアンプ情報を設定する
            foreach (ServoAmp amp in WelvarexManager.Instance.EditDevices)
            {
                // Every selected device is processed in turn, so when several are selected the
                // last one in EditDevices ends up as TargetAmp and its data is what the manager
                // keeps.
                if (amp.IsSelected)
                {
                    // モック使用時かどうか
                    this.isMock = amp.IsMock;

                    // 対象とするアンプ
                    this.TargetAmp = amp;

                    // サーベルの最小通信周期を設定
                    MotorAutoSetupManager.Instance.ServoAmp.MinimumSamplingCycle = TargetAmp.GetSamplingCycleMin();

                    // サーベルの情報を設定
                    this.SetAmpData();

                    // オンライン状態を通知
                    if (TargetAmp.IsOnline)
                    {
                        // Start reports Connect for an online amplifier, while UpdateAmpState
                        // reports Connected; the two states are kept distinct by the manager.
                        MotorAutoSetupManager.Instance.ServoAmp.SetAmpStatus(AmpConnectionState.Connect);
                    }
                    else
                    {
                        MotorAutoSetupManager.Instance.ServoAmp.SetAmpStatus(AmpConnectionState.DisConnect);
                    }
                }
            }

            // Callbacks and parameters are registered only after TargetAmp and AmpData are in
            // place, because parameter registration reads TargetAmp's parameter lists.
            if (!this.Init())
            {
                return false;
            }

            // 都度言語設定
            CultureInfo culture = new CultureInfo(AppSettings.Instance.Language);
            // The culture is rebuilt from the current application setting on every start, so a
            // language change takes effect the next time the function opens; an unknown culture
            // name makes the CultureInfo constructor throw.
            MotorAutoSetupManager.Instance.SetupCulture(culture);

            // The manager's own start result is what Start returns once setup succeeded.
            return MotorAutoSetupManager.Instance.Start(false);
        }

        /// <summary>
        /// 機器の状態を更新する
        /// 切断状態で機能を開始すると再起動後に再開する際に不整合が起こるので、アンプ状態が切断で開始したことを検知してサーベルの状態を更新する
        /// </summary>
        public void UpdateAmpState()
        {
            // Unlike Start, an online amplifier is reported as Connected here, which is what
            // IsReConnect tests for.
            if (TargetAmp.IsOnline)
            {
                MotorAutoSetupManager.Instance.ServoAmp.SetAmpStatus(AmpConnectionState.Connected);
            }
            else
            {
                MotorAutoSetupManager.Instance.ServoAmp.SetAmpStatus(AmpConnectionState.DisConnect);
            }
        }

        /// <summary>
        /// サーボアンプの情報を接続復帰する
        /// </summary>
        public void ConnectResume()
        {
            // Values are copied from the amplifier into the manager's parameter configs before the
            // manager resumes, so the resumed screen starts from the amplifier's current values.
            UpdateParametersConnectResume();

            // The lock serialises resume with any other ConnectResume on another thread, so the
            // manager resume, the status change and the flag reset happen as one step.
            lock (connectResumeLock)
            {
                MotorAutoSetupManager.Instance.ConnectResume();
                MotorAutoSetupManager.Instance.ServoAmp.SetAmpStatus(AmpConnectionState.Connect);
                // Clearing this flag marks the reconnect parameter load as handled for the
                // amplifier.
                TargetAmp.IsReConnectParameterLoad = false;
            }
        }

        #region サーベルのデータを設定する
        /// <summary>
        /// サーベルのデータを設定する
        /// </summary>
        private void SetAmpData()
        {
            // Builds the AmpData the manager uses to describe the amplifier, including the series
            // name that CheckDiffSeries compares against.
            ServoAmp targetAmpData = TargetAmp;

            // サーベル固有情報
            string seriesName = targetAmpData.SeriesName;
            string productCode = targetAmpData.ProductNo;
            string serialNumber = targetAmpData.SerialNo;

            List<AmpData.CpuVer> cpuVers = new List<AmpData.CpuVer>();
            List<AmpData.CpuVerExt> cpuVerExts = new List<AmpData.CpuVerExt>();

            if (TargetAmp.IsOnline)
            {
                // Versions are expected as "major.minor"; a string without a dot throws
                // IndexOutOfRangeException, and a non-numeric part throws FormatException, before
                // any AmpData is built.
                string[] cpu1Verison = targetAmpData.VersionInfo.CPU1Version.Split('.');
                short cpu1major = short.Parse(cpu1Verison[0]);
                short cpu1minor = short.Parse(cpu1Verison[1]);
                string[] cpu2Verison = targetAmpData.VersionInfo.CPU2Version.Split('.');
                short cpu2major = short.Parse(cpu2Verison[0]);
                short cpu2minor = short.Parse(cpu2Verison[1]);

                AmpData.CpuVer cpu;

                cpu = new AmpData.CpuVer();
                cpu.Active = true;
                cpu.Major = cpu1major;
                cpu.Minor = cpu1minor;
                cpuVers.Add(cpu);

                // The second entry reuses the cpu variable and is filled with the second CPU's
                // version before being added.
                cpu.Active = true;
                cpu.Major = cpu2major;
                cpu.Minor = cpu2minor;
                cpuVers.Add(cpu);

                // A third, inactive entry pads the list to three CPU version slots, the same count
                // the offline branch produces.
                cpu = new AmpData.CpuVer();
                cpu.Active = false;
                cpuVers.Add(cpu);

                SampleProject.Model.DeviceInformation.FirmwareVersionInfo.A6FirmwareVersionInfo versionInfo = TargetAmp.VersionInfo as SampleProject.Model.DeviceInformation.FirmwareVersionInfo.A6FirmwareVersionInfo;
                // Extended versions are filled only for this firmware info type; for any other
                // type cpuVerExts stays empty even though the amplifier is online.
                if (versionInfo != null)
                {
                    AmpData.CpuVerExt cpuExt;

                    // 有効な値を設定
                    cpuExt = new AmpData.CpuVerExt();
                    cpuExt.Active = true;
                    cpuExt.Version = versionInfo.A6CPU1MainVer;
                    cpuExt.Revision = versionInfo.A6CPU1MainRev;
                    cpuVerExts.Add(cpuExt);

                    cpuExt.Active = true;
                    cpuExt.Version = versionInfo.A6CPU1BootVer;
                    cpuExt.Revision = versionInfo.A6CPU1BootRev;
                    cpuVerExts.Add(cpuExt);

                    cpuExt.Active = true;
                    cpuExt.Version = versionInfo.A6CPU2MainVer;
                    cpuExt.Revision = versionInfo.A6CPU2MainRev;
                    cpuVerExts.Add(cpuExt);

                    cpuExt.Active = true;
                    cpuExt.Version = versionInfo.A6CPU2BootVer;
                    cpuExt.Revision = versionInfo.A6CPU2BootRev;
                    cpuVerExts.Add(cpuExt);

                    cpuExt.Active = true;
                    cpuExt.Version = versionInfo.A6FPGAVer;
                    cpuExt.Revision = versionInfo.A6FPGARev1;
                    cpuVerExts.Add(cpuExt);

                    cpuExt.Active = true;
                    cpuExt.Version = versionInfo.A6CPU1CommonVer;
                    cpuExt.Revision = versionInfo.A6CPU1CommonRev;
                    cpuVerExts.Add(cpuExt);

                    cpuExt.Active = true;
                    cpuExt.Version = versionInfo.A6DiagVer;
                    cpuExt.Revision = versionInfo.A6DiagRec;
                    cpuVerExts.Add(cpuExt);

                    // 残りは無効な値を設定
                    cpuExt = new AmpData.CpuVerExt();
                    // Seven active entries plus these four inactive ones give eleven extended
                    // slots, matching the eleven empty entries of the offline branch.
                    cpuExt.Active = false;
                    for (int i = 0; i < 4; i++)
                    {
                        cpuVerExts.Add(cpuExt);
                    }
                }
            }
            else
            {
                // サーボアンプがオフラインの場合は空情報が入った配列になる確認はPTNでは行っていない
                for (int i = 0; i < 3; i++)
                {
                    // Offline, the amplifier gets three default CPU entries and eleven default
                    // extended entries, so the list lengths match the online A6 case.
                    cpuVers.Add(new AmpData.CpuVer());
                }
                for (int i = 0; i < 11; i++)
                {
                    cpuVerExts.Add(new AmpData.CpuVerExt());
                }
            }

            // The new AmpData replaces any previous one on the manager's amplifier object.
            AmpData ampData = new AmpData(seriesName, productCode, serialNumber, cpuVers, cpuVerExts);
            MotorAutoSetupManager.Instance.ServoAmp.AmpData = ampData;
        }
        #endregion

        #region 内部生成用パラメータ情報を更新する
        /// <summary>
        /// 内部生成用パラメータ情報を更新する
        /// </summary>
        private void UpdateParametersConnectResume()
        {
            // Only configs that have a matching assortment and number in the amplifier's setting
            // list are updated; the rest keep their old SettingValue.
            List<ParametersConfig> parametersConfigs = MotorAutoSetupManager.Instance.ServoAmp.Parameters.GetAllParameter();
            List<Parameter> parameterList = TargetAmp.Childs[0].SettingParameters;
            foreach (ParametersConfig masParam in parametersConfigs)
            {
                // A parameter is identified by its assortment and number together; the same pair
                // is the key used in every lookup in this class.
                Parameter panaParam = parameterList.Find(delegate (Parameter p)
                {
                    if (p.Assrotment == masParam.Assort && p.No == masParam.No)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                });

                // Configs without a counterpart on the amplifier are skipped rather than treated
                // as an error.
                if (panaParam != null)
                {
                    masParam.SettingValue = panaParam.Value;
                }
            }
        }
        #endregion

        #region ドライブコールバック関数
        /// <summary>
        /// パラメータの読込処理
        /// </summary>
        /// <param name="parameters">読み込みパラメータ</param>
        /// <returns>読込結果</returns>
        private bool ReadParamters(Parameters parameters)
        {
            // In mock mode the whole request goes to the mock device and the amplifier is not
            // touched.
            if (isMock)
            {
                return motorAutoSetupMockDevice.ReadParameters(parameters);
            }

            List<ParametersConfig> paraList = parameters.GetAllParameter();

            // An empty request is reported as a failure, not as a successful no-op.
            if (paraList.Count <= 0)
            {
                return false;
            }

            // 対象パラメータがあるかはドライブ側で確認するようになったのでここからの呼び出しは対象パラメータのみのはず
            // ドライブ側でパラメータ存在チェックを行うようになったので
            if (!TargetAmp.ReadParameters(true, p => paraList.Any(x => x.Assort == p.Assrotment && x.No == p.No)))
            {
                return false;
            }

            // After the device read, the freshly read values are taken from the setting list, not
            // from the device reply itself.
            List<Parameter> parameterList = TargetAmp.Childs[0].SettingParameters;

            foreach (ParametersConfig parametersConfig in paraList)
            {
                if (parametersConfig == null)
                {
                    continue;
                }

                // Each requested pair is looked up in the setting list that the read just
                // refreshed.
                Parameter panaParam = parameterList.Find(delegate (Parameter p)
                {
                    if (p.Assrotment == parametersConfig.Assort && p.No == parametersConfig.No)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                });

                // The value is written back into the caller's Parameters object, which is how the
                // manager receives the read result.
                parameters.SetValue(parametersConfig.Assort, parametersConfig.No, panaParam.Value);
            }

            return true;
        }

        /// <summary>
        /// パラメータの書込処理
        /// </summary>
        /// <param name="parameters">書き込みパラメータ</param>
        /// <returns>書込結果</returns>
        private bool SendParameters(Parameters parameters)
        {
            // Writes go through the display parameter objects, whose Value is overwritten with
            // each config's DisplayValue before the RAM write.
            if (isMock)
            {
                return motorAutoSetupMockDevice.SendParameters(parameters);
            }

            List<Parameter> parameterList = new List<Parameter>();

            List<ParametersConfig> parametersConfigs = parameters.GetAllParameter();

            // An empty request fails before any display parameter is changed.
            if (parametersConfigs.Count <= 0)
            {
                return false;
            }

            foreach (ParametersConfig parametersConfig in parametersConfigs)
            {
                // The display parameter's Value is changed in place, so the amplifier's display
                // list already holds the new values even if the RAM write then fails.
                Parameter displayParam = TargetAmp.Childs[0].DisplayParameters.FirstOrDefault(p => p.Assrotment == parametersConfig.Assort && p.No == parametersConfig.No);
                displayParam.Value = parametersConfig.DisplayValue;
                parameterList.Add(displayParam);
            }

            ParameterType dummy;
            // Both sides are cast to byte, so success means the write result has the same
            // underlying byte as ParameterWriteResult.Ok.
            if ((byte)TargetAmp.WriteParametersToRAM(parameterList, out dummy) == (byte)ParameterWriteResult.Ok)
            {
                foreach (ParametersConfig parametersConfig in parametersConfigs)
                {
                    if (parametersConfig == null)
                    {
                        continue;
                    }

                    // On success each config is refreshed from the setting list, so the caller
                    // sees the value the amplifier holds after the write, not the value it asked
                    // for.
                    parameters.SetValue(parametersConfig.Assort, parametersConfig.No, TargetAmp.Childs[0].SettingParameters.FirstOrDefault(p => p.Assrotment == parametersConfig.Assort && p.No == parametersConfig.No).Value);
                }
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// パラメータの書込処理
        /// </summary>
        /// <param name="parametersConfig">書き込みパラメータ設定</param>
        /// <returns>書込結果</returns>
        private bool SendParameter(ParametersConfig parametersConfig)
        {
            if (isMock)
            {
                return motorAutoSetupMockDevice.SendParameter(parametersConfig);
            }

            // パラメータリストへ書込値を設定
            if (!TargetAmp.WriteParameterToRAM(parametersConfig.Assort, parametersConfig.No, parametersConfig.Value, true))
            {
                // Writes only the config's Value to RAM for one parameter; the config itself is
                // not changed on success.
                return false;
            }

            return true;
        }

        /// <summary>
        /// パラメータの読込処理
        /// </summary>
        /// <param name="parametersConfig">読み込みパラメータ設定</param>
        /// <returns>読込結果</returns>
        private bool ReadParameter(ParametersConfig parametersConfig)
        {
            if (isMock)
            {
                return motorAutoSetupMockDevice.ReadParameter(parametersConfig);
            }

            // The read value lands in a local first and is copied into the config only when the
            // read succeeds, so a failed read leaves the config's Value unchanged.
            long value;
            // パラメータリストから読込値を取得
            if (!TargetAmp.ReadParameter(parametersConfig.Assort, parametersConfig.No, out value))
            {
                return false;
            }

            parametersConfig.Value = value;
            return true;
        }

        /// <summary>
        /// 周波数出力情報を送信する
        /// </summary>
        /// <param name="waveGraphics">周波数出力情報</param>
        /// <returns>処理成功か判定結果</returns>
        private bool StartWaveGraphic(WaveGraphics waveGraphics)
        {
            // ブロック番号の初期化
            wgBlockNum = 0;

            // The block counter is reset before the mock check, so a new waveform run always
            // starts counting from block 0 even in mock mode.
            if (isMock)
            {
                return motorAutoSetupMockDevice.StartWaveGraphic(waveGraphics);
            }

            // 磁極位置推定の結果反映を無効にしておく
            if (!TargetAmp.WriteParameterToRAM(18, 0x00, 0x02, false))
            {
                // Only a failure of this first parameter write sets ErrorCode to 0xFF; failures in
                // the later two steps leave ErrorCode as the amplifier calls set it.
                waveGraphics.ErrorCode = 0xFF;
                return false;
            }

            // The wave data must be set before the waveform is started, and neither step runs if
            // the previous one failed.
            if (!TargetAmp.SetMASWaveData(waveGraphics))
            {
                return false;
            }

            if (!TargetAmp.StartMASWaveGraphic(waveGraphics))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 周波数出力情報の波形グラフとして計測データを取得する
        /// </summary>
        /// <param name="waveGraphics">周波数出力情報</param>
        /// <returns>処理成功か判定結果</returns>
        private bool GetWaveGraphicData(WaveGraphics waveGraphics)
        {
            if (isMock)
            {
                return motorAutoSetupMockDevice.GetWaveGraphicData(waveGraphics);
            }

            // The counter advances only on a successful block read; a failed read returns false
            // and the same block number is asked for again on the next call.
            if (TargetAmp.GetWaveGraphic(waveGraphics, wgBlockNum))
            {
                wgBlockNum++;
            }
            else
            {
                return false;
            }

            // 32 blocks make one full pass; the counter is checked only for equality with 32,
            // right after a successful read.
            if (wgBlockNum == 32)
            {
                // A pass in Waiting resets the counter and moves to Requesting, so a second
                // 32-block pass follows; e.g. 32 calls in Waiting, then 32 calls in Requesting,
                // end in Compleated.
                if (waveGraphics.NowStatus == WaveGraphics.Status.Waiting)
                {
                    wgBlockNum = 0;
                    waveGraphics.NowStatus = WaveGraphics.Status.Requesting;
                }
                else if (waveGraphics.NowStatus == WaveGraphics.Status.Requesting)
                {
                    // In Requesting the counter is not reset, so after completion it stays at 32
                    // until StartWaveGraphic resets it.
                    waveGraphics.NowStatus = WaveGraphics.Status.Compleated;
                }
            }

            return true;
        }

        /// <summary>
        /// リニアモータ簡単設定を実行する
        /// </summary>
        /// <param name="linearAutoSetupData">実行結果情報</param>
        /// <returns>処理成功か判定結果</returns>
        private bool ExeLinearAutoSetup(LinearAutoSetupData linearAutoSetupData)
        {
            if (isMock)
            {
                return motorAutoSetupMockDevice.ExeLinearAutoSetup(linearAutoSetupData);
            }

            byte errcode;
            // Linear auto-setup is bracketed by enabling and then disabling the function; if setup
            // fails, the disable step is not reached.
            if (!TargetAmp.SetFuncEnable(true, out errcode))
            {
                SetLinearAutoSetupErrCode(linearAutoSetupData, errcode);
                return false;
            }

            // The device call fills linearAutoSetupData and sets errcode; the same errcode
            // handling applies to all three steps.
            if (!TargetAmp.LinearAutoSetup(linearAutoSetupData, out errcode))
            {
                SetLinearAutoSetupErrCode(linearAutoSetupData, errcode);
                return false;
            }

            if (!TargetAmp.SetFuncEnable(false, out errcode))
            {
                SetLinearAutoSetupErrCode(linearAutoSetupData, errcode);
                return false;
            }

            return true;
        }

        /// <summary>
        /// リニアモータ簡単設定を実行した時に実行エラーが返却されたときに、リニアモータ簡単設定情報で発生したエラーコードを設定する
        /// </summary>
        /// <param name="linearAutoSetupData">リニアモータ簡単設定情報</param>
        /// <param name="errcode">リニアモータ簡単設定エラーコード</param>
        private void SetLinearAutoSetupErrCode(LinearAutoSetupData linearAutoSetupData, byte errcode)
        {
            // Only an error code of 0 is rewritten: a 17-byte reply is built with 0xFF in its last
            // byte, so the data object holds a failure code even though the device gave none;
            // non-zero codes are left as the device call reported them.
            if (errcode == 0)
            {
                byte[] result = new byte[17];
                result[16] = 0xFF;
                linearAutoSetupData.SetRecvData(result);
            }
        }

        /// <summary>
        /// P-N間電圧情報を取得する
        /// </summary>
        /// <param name="fftParameter">P-N間電圧取得する情報</param>
        /// <returns>処理成功か判定結果</returns>
        private bool GetPNVoltage(FFTParameter fftParameter)
        {
            // The null check comes before the mock check, so mock mode also fails on a null
            // parameter.
            if (fftParameter == null)
            {
                return false;
            }

            if (isMock)
            {
                return motorAutoSetupMockDevice.GetPNVoltage(fftParameter);
            }

            // The amplifier fills the voltage into fftParameter, which ExecFFT later reads as
            // PNvoltage.
            if (!TargetAmp.GetPNVoltage(fftParameter))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// FFT情報を送信する
        /// </summary>
        /// <param name="fftParameter">FFT情報</param>
        /// <returns>処理成功か判定結果</returns>
        private bool StartFFT(FFTParameter fftParameter)
        {
            // FFT番号の初期化
            blockNum = 0;

            // As with the waveform counter, blockNum is reset before the mock branch so each FFT
            // run starts at block 0.
            if (isMock)
            {
                return motorAutoSetupMockDevice.StartFFT(fftParameter);
            }

            // ホワイトノイズ印加を開始する
            return TargetAmp.ApplyingWhiteNoise(fftParameter);
        }

        /// <summary>
        /// 周波数特性測定
        /// </summary>
        /// <param name="fftParameter">FFT情報</param>
        /// <returns>処理成功か判定結果</returns>
        private bool GetFFTData(FFTParameter fftParameter)
        {
            if (isMock)
            {
                return motorAutoSetupMockDevice.GetFFTData(fftParameter);
            }

            // blockNum is passed by reference, so the amplifier call may change it as well as read
            // it.
            if (TargetAmp.ReadFFTData(fftParameter, ref blockNum))
            {
                // The counter advances only when the read left the status at DataGet; other
                // statuses keep the same block number for the next call.
                if (fftParameter.NowStatus == FFTParameter.Status.DataGet)
                {
                    blockNum++;
                }
            }
            else
            {
                return false;
            }

            // 64 samples per block are assumed; e.g. DataNum 4096 needs 64 blocks, after which the
            // status becomes Success; the comparison uses integer division, so DataNum 100 needs
            // just one block.
            if (blockNum >= fftParameter.DataNum / 64)
            {
                fftParameter.NowStatus = FFTParameter.Status.Success;
            }

            return true;
        }

        /// <summary>
        /// 周波数特性測定を行う
        /// </summary>
        /// <param name="fftParameter">FFT情報</param>
        /// <returns>処理成功か判定結果</returns>
        private bool ExecFFT(FFTParameter fftParameter)
        {
            if (isMock)
            {
                return motorAutoSetupMockDevice.ExecFFT(fftParameter);
            }

            // Every work array is sized to DataNum; the same count is also passed to each FFT2
            // call as a short, so DataNum must fit in a short.
            double[] magnitude = new double[fftParameter.DataNum];
            double[] phase = new double[fftParameter.DataNum];
            short[] TCMDData = new short[fftParameter.DataNum];
            double[] inputSin = new double[fftParameter.DataNum];
            double[] inputCos = new double[fftParameter.DataNum];
            double[] outputSin = new double[fftParameter.DataNum];
            double[] outputCos = new double[fftParameter.DataNum];

            // The amplifier's frequency span is used as the time step for DataInit.
            double dt = A6ServoAmp.FrequencySpan;

            // DataInit runs before the raw samples are read, so it sees dt before any processing.
            fftParameter.DataInit(dt);

            // Sample indexes are one-based: index 1 lands in slot 0; an index of 0 or above
            // DataNum throws IndexOutOfRangeException.
            foreach (var f in fftParameter.FFTdatas)    // 元データを配列に格納
            {
                TCMDData[f.Index - 1] = (short)f.Data;
            }

            // FFT処理
            FFT2.FFT_Methods.FFT_BunRi(
                magnitude,    //out 振幅配列
                phase,        //out 位相配列
                TCMDData,     //in 加算平均処理後のトルク指令配列
                fftParameter.Amplitude,  //in 正弦波印加振幅
                fftParameter.Offset,    //in 正弦波印加オフセット
                (short)fftParameter.DataNum   //in 次数
            );

            // PWM最大値を取得
            int pwmMax = fftParameter.GetPwmMax();

            // 電流部分のスケール合わせ (V)PWM最大値 [0.1V]---> (V) Vp値に変換 単位合わせ

            // VCMDのスケール合わせ (V)
            double valmag = MotorAutoSetupManager.Instance.ServoAmp.Parameters.GetParameter(9, 6).Value / 10.0;

            // A6/A6SEシリーズでの算出式の方法の違い
            ParametersConfig motorType = MotorAutoSetupManager.Instance.ServoAmp.Parameters.GetParameter(9, 0);

            // Each bin is scaled in place: magnitude by PNvoltage/pwmMax, e.g. 1000 × 280 / 560 =
            // 500, and phase by the velocity sensor gain, valmag from parameter (9,6) divided by
            // 10.
            for (int i = 0; i < fftParameter.DataNum; i++)
            {
                // The unscaled phase value is saved before the scaling below, so OriginalOutput
                // keeps the raw result of FFT_BunRi.
                fftParameter.OriginalOutput[i] = phase[i];
                // DC電圧指定
                magnitude[i] = magnitude[i] * fftParameter.PNvoltage / pwmMax;

                // 速度センサゲイン設定
                if (motorType.Value == 3)
                {
                    // A6
                    phase[i] = phase[i] * valmag / 2000.0;
                }
                else
                {
                    // A6SE
                    phase[i] = phase[i] * valmag * Math.Sqrt(2.0) / 2000.0;
                }
            }

            // 入出力の成分実部(Sin)虚部(Cos)を求める
            FFT2.FFT_Methods.FFT_EnZan(
                inputSin,    // 入力信号のsin
                inputCos,    // 入力信号のcos
                magnitude,   // 入力の振幅
                (short)fftParameter.DataNum // 次数
            );

            FFT2.FFT_Methods.FFT_EnZan(
                outputSin,   // 出力信号のsin
                outputCos,   // 出力信号のcos
                phase,	    // 出力の位相
                (short)fftParameter.DataNum // 次数
            );

            // The cosine parts of input and output are handed to fftParameter one bin at a time
            // after both FFT_EnZan calls.
            for (int i = 0; i < fftParameter.DataNum; i++)
            {
                // For motor type 3 the phase value is multiplied by valmag/2000, e.g. 10 × 300 /
                // 2000 = 1.5; otherwise an extra √2 factor gives about 2.12 for the same inputs.
                fftParameter.SetInputOutputData(i, inputCos[i], outputCos[i]);
            }

            // ボード線図の算出
            FFT2.FFT_Methods.FFT_ShinPuku(
                fftParameter.DiffAmplitude,               // 振幅ゲイン
                inputSin,                                 // 入力の位相のsin
                inputCos,                                 // 入力の位相のcos
                outputSin,                                // 出力の位相のsin
                outputCos,                                // 出力の位相のcos
                1,                                        // 周波数のインデックス
                (short)fftParameter.DataNum           // 次数
            );

            // The amplitude and phase results are written straight into fftParameter.DiffAmplitude
            // and DiffPhase, starting from frequency index 1.
            FFT2.FFT_Methods.FFT_ISou(
                fftParameter.DiffPhase,                   // 位相系
                inputSin,                                 // 入力の位相のsin
                inputCos,                                 // 入力の位相のcos
                outputSin,                                // 出力の位相のsin
                outputCos,                                // 出力の位相のcos
                1,                                        // 周波数のインデックス
                (short)fftParameter.DataNum           // 次数
            );

            // No step here reports failure, so a completed run always returns true.
            return true;
        }

        /// <summary>
        /// パラメータを書き込む
        /// </summary>
        /// <param name="checkParams">差分パラメータ</param>
        /// <returns>処理成功か判定結果</returns>
        private bool WriteParameters(DifferenceParameters checkParams)
        {
            if (isMock)
            {
                return motorAutoSetupMockDevice.WriteParameters(checkParams);
            }

            // All parameters are written to ROM in RomOnly mode; nothing in checkParams decides
            // which ones are written.
            if (TargetAmp.WriteParameterToROMAll(WriteMode.RomOnly) == true)
            {
                // Clearing the difference list after a successful ROM write leaves no pending
                // differences for the caller.
                checkParams.EepDifferenceParameterList.Clear();
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// 差分パラメータを取得する
        /// </summary>
        /// <param name="diffParams">差分パラメータ</param>
        /// <returns>処理成功か判定結果</returns>
        private bool GetDifferenceParameters(DifferenceParameters diffParams)
        {
            if (isMock)
            {
                return motorAutoSetupMockDevice.GetDifferenceParameters(diffParams);
            }

            // The list is rebuilt from scratch on each call, but RebootFlag is only ever set here,
            // never cleared.
            diffParams.EepDifferenceParameterList.Clear();
            List<Parameter> settingParameters = TargetAmp.Childs[0].SettingParameters;
            List<Parameter> roomParameters = TargetAmp.Childs[0].ROMParameters;
            // RAM values come from the setting list and stored values from ROMParameters; each RAM
            // entry is matched by assortment, number and bit length.
            foreach (Parameter ramPara in settingParameters)
            {
                // A RAM parameter without a ROM partner with the same key is skipped.
                Parameter roomPara = roomParameters.FirstOrDefault(p => p.Assrotment == ramPara.Assrotment && p.No == ramPara.No && p.BitLength == ramPara.BitLength);
                if (roomPara != null)
                {
                    // An entry counts as a difference only when the values differ, the ROM entry
                    // is writable and in use, and its BitLength is -1.
                    if (ramPara.Value != roomPara.Value && !roomPara.IsReadOnly && !roomPara.IsUnuse && roomPara.BitLength == -1)
                    {
                        // EEP書き込み対象パラメータを通知クラスに通知
                        ParametersConfig.InputTypes inputTypes = roomPara.InputType == InputTypes.ENUM ? ParametersConfig.InputTypes.Combo : ParametersConfig.InputTypes.None;
                        string[] enumItems = roomPara.InputType == InputTypes.ENUM ? roomPara.SelectItems : null;
                        string paramName = roomPara.Name;
                        string paramUnit = roomPara.Unit;
                        double paramIncreaseValue = roomPara.IncreaseValue;
                        int? paramDecimalPlaces = roomPara.DecimalPlaces;
                        int paramAssort = roomPara.Assrotment;
                        int paramNo = roomPara.No;
                        // The ROM value becomes the config's value and the RAM value its
                        // DisplayValue, so the caller sees both sides of the difference; a missing
                        // decimal place count becomes 0.
                        ParametersConfig paramInfo = new ParametersConfig(paramAssort, paramNo, paramName, inputTypes, paramUnit, roomPara.Value, roomPara.Max, roomPara.Min, enumItems, paramIncreaseValue, paramDecimalPlaces ?? 0, (long)roomPara.Attribute) { DisplayValue = ramPara.Value };
                        diffParams.SetParameters(paramInfo);
                        // One differing parameter with a Reset reboot attribute is enough to set
                        // RebootFlag for the whole set.
                        if (roomPara.RebootAttribute == RebootAttribute.Reset)
                        {
                            diffParams.RebootFlag = true;
                        }
                    }
                }
            }

            // True means at least one difference was found; a failure and an empty result are not
            // told apart.
            if (diffParams.EepDifferenceParameterList.Count > 0)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// サーボアンプに対して設定可能なリアルタイムゲイン調整機能のオプション機能が有効かを判定する
        /// </summary>
        /// <returns>判定結果</returns>
        private bool IsValidBlockOpeFunc()
        {
            if (isMock)
            {
                return motorAutoSetupMockDevice.IsValidBlockOpeFunc();
            }

            bool isEnable;
            long value;

            // Returns true only when the query succeeds, isEnable is false and value is non-zero;
            // every other combination returns false.
            if (TargetAmp.IsValidBlockOpeFunc(out isEnable, out value))
            {
                if (isEnable)
                {
                    return false;
                }

                if (value == 0)
                {
                    return false;
                }

                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// パラメータを追加する
        /// </summary>
        /// <returns>処理成功か判定結果</returns>
        private bool AddMotorAutoSetupParametersConfigs()
        {
            // The parameter DB and two motor-type DBs, for types 2 and 3, are loaded for the
            // amplifier's product number.
            List<Parameter> parameterDB = WelvarexManager.Instance.GetParameterDB(TargetAmp.ProductNo);
            List<MotorTypeParameter> fccMotorTypeParameterDB = WelvarexManager.Instance.GetMotorTypeParameterDB(TargetAmp.ProductNo, 2L);
            // A missing motor-type DB is allowed; the null-conditional Find calls below then yield
            // null.
            List<MotorTypeParameter> fsMotorTypeParameterDB = WelvarexManager.Instance.GetMotorTypeParameterDB(TargetAmp.ProductNo, 3L);

            // Only a missing parameter DB aborts registration.
            if (parameterDB == null)
            {
                return false;
            }

            // Each of the 27 fixed assortment/number pairs is registered at most once per call.
            foreach (var target in motorAutoSetupParameterList)
            {
                Parameter displayParam = TargetAmp.Childs[0].DisplayParameters.FirstOrDefault(p => p.Assrotment == target.Item1 && p.No == target.Item2);
                Parameter settingParam = TargetAmp.Childs[0].SettingParameters.FirstOrDefault(p => p.Assrotment == target.Item1 && p.No == target.Item2);

                // A pair missing from either the display list or the setting list is skipped
                // silently.
                if (displayParam == null || settingParam == null)
                {
                    continue;
                }

                // One pair with attribute bit 128 set makes the whole method return false, and
                // pairs registered before it stay registered.
                if ((displayParam.Attribute & 128) == 128)
                {
                    return false;
                }

                ParametersConfig.InputTypes inputType;
                string[] enumItems;
                // Enum parameters become combo inputs that carry their choice texts; all others
                // get no input type and no items.
                if (displayParam.InputType == InputTypes.ENUM)
                {
                    inputType = ParametersConfig.InputTypes.Combo;
                    enumItems = displayParam.SelectItems;
                }
                else
                {
                    inputType = ParametersConfig.InputTypes.None;
                    enumItems = null;
                }

                // 通常のパラメータの情報を生成する
                ParametersConfig param = new ParametersConfig(displayParam.Assrotment, displayParam.No, displayParam.Name, inputType, displayParam.Unit == "-" ? string.Empty : displayParam.Unit, settingParam.Value, displayParam.Max, displayParam.Min, enumItems, displayParam.IncreaseValue, displayParam.DecimalPlaces, (long)displayParam.Attribute) { DisplayValue = displayParam.Value };

                // 変換可能パラメータの情報を生成する
                // A6Familiy以前のパラメータDBのデータを使用して先に設定されたパラメータ(通常のパラメータ)の参照を使用する
                Parameter result = parameterDB.Find(x => x.Id == displayParam.Id);

                // 変換可能パラメータ情報から名称変更情報を探す
                // パラメータDB側にリニアモータ関連の名称は無いので要素が無い場合は通常のパラメータの名称を設定する
                MotorTypeParameter fccName = fccMotorTypeParameterDB?.Find(x => x.Id == displayParam.Id);
                // A unit of "-" is stored as an empty string here and in every part built below.
                MotorTypeParameter fsName = fsMotorTypeParameterDB?.Find(x => x.Id == displayParam.Id);

                // When neither motor-type DB has the parameter, the plain config is registered and
                // no convertible data is built.
                if (fccName == null && fsName == null)
                {
                    // 変更情報が無い場合はそのまま登録する
                    MotorAutoSetupManager.Instance.ServoAmp.Parameters.SetParameters(param);
                    continue;
                }

                // 変換可能パラメータの情報を生成する
                List<ConvertibleParameterParts> convertibleParameterParts = new List<ConvertibleParameterParts>();
                // Parts are always added in the same order, base, then FCC, then FS, and a missing
                // FCC or FS entry is filled with the base entry, so the list always has three
                // parts.
                ConvertibleParameter.ConvertibleType convertibleType = ConvertibleParameter.ConvertibleType.AllDifferent;
                // The base part comes from the parameter DB entry found by Id, not from the
                // display parameter.
                convertibleParameterParts.Add(new ConvertibleParameterParts() { Name = result.Name, Unit = result.Unit == "-" ? string.Empty : result.Unit, IncreaseValue = result.IncreaseValue });

                // FCC用パラメータ名称情報がある場合は設定する
                if (fccName != null)
                {
                    convertibleParameterParts.Add(new ConvertibleParameterParts() { Name = fccName.Name, Unit = fccName.Unit == "-" ? string.Empty : fccName.Unit, IncreaseValue = fccName.IncreaseValue });
                }
                else
                {   // FCC用パラメータ名称情報が無い場合は通常パラメータ名称を設定する
                    convertibleParameterParts.Add(new ConvertibleParameterParts() { Name = result.Name, Unit = result.Unit == "-" ? string.Empty : result.Unit, IncreaseValue = result.IncreaseValue });
                }
                // FS用のパラメータ名称情報がある場合は設定する
                if (fsName != null)
                {
                    convertibleParameterParts.Add(new ConvertibleParameterParts() { Name = fsName.Name, Unit = fsName.Unit == "-" ? string.Empty : fsName.Unit, IncreaseValue = fsName.IncreaseValue });
                }
                else
                {   // FS用のパラメータ名称情報が無い場合は通常パラメータ名称を設定する
                    convertibleParameterParts.Add(new ConvertibleParameterParts() { Name = result.Name, Unit = result.Unit == "-" ? string.Empty : result.Unit, IncreaseValue = result.IncreaseValue });
                }

                // 設定情報から切り替え情報を判定する
                if (fccName == null)
                {
                    // When only FS data exists, the FCC slot holds the base entry and the type
                    // becomes LinearEqualRotary.
                    convertibleType = ConvertibleParameter.ConvertibleType.LinearEqualRotary;
                }
                else if (fsName == null)
                {
                    // When only FCC data exists, the FS slot holds the base entry and the type
                    // becomes LinearEqualVCM.
                    convertibleType = ConvertibleParameter.ConvertibleType.LinearEqualVCM;
                }
                else if (fccName.Name == fsName.Name && fccName.Unit == fsName.Unit && fccName.IncreaseValue == fsName.IncreaseValue)
                {
                    // When both entries exist but differ in name, unit or step, the type stays
                    // AllDifferent.
                    convertibleType = ConvertibleParameter.ConvertibleType.RotaryEqualVCM;
                }

                // パラメータを登録する
                MotorAutoSetupManager.Instance.ServoAmp.Parameters.SetConvertibleParameter(param, convertibleParameterParts, convertibleType);
            }

            // True only when the loop reached its end without hitting attribute bit 128.
            return true;
        }

        /// <summary>
        /// 確認対象のシリーズ種別と一致しているか判定する
        /// </summary>
        /// <param name="productCode">比較対象の型式</param>
        /// <returns>判定結果</returns>
        private bool CheckDiffSeries(string productCode)
        {
            // The series name is derived from the given product code and compared with the one
            // SetAmpData stored, so this check needs Start to have run first.
            string diffSeriesName = SeriesInfo.Instance.GetSeriesName(productCode);
            // Plain string equality is used, so the match is case-sensitive.
            if (MotorAutoSetupManager.Instance.ServoAmp.AmpData.SeriesName == diffSeriesName)
            {
                return true;
            }

            return false;
        }
        #endregion
    }
}
