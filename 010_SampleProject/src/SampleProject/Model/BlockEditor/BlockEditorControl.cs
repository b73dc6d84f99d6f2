/*
 * Connects the app to the BlockEditorManager singleton for the device selected in the edit list.
 * Start stores that amp as TargetAmp and registers private methods as the manager's callbacks for
 * parameter read/write, monitor reads and parameter-file open/save. It then fills the manager's
 * parameter, pin and watch-pin configs, block version and culture, and starts the editor online or
 * offline. Every callback and config builder works on TargetAmp and its first child, so Start must
 * succeed before the editor calls any of them. AmpStateChanged later forwards connection changes
 * of that amp on the UI thread.
 */
using BlockEditor2.Model;
using SampleProject.Model.Device;
using static SampleProject.Model.Device.Motor;
using SampleProject.Model.Entity.BlockEditor;
using SampleProject.Model.IOSetting;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Model.ParameterSettings;
using Parameter = SampleProject.Model.ParameterSettings.Parameter;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.ParameterSettings;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Threading;
using static BlockEditor2.Model.BlockEditorManager;
using static BlockEditor2.Model.Params;

namespace SampleProject.Model.BlockEditor
{
    /// <summary>
    /// PANATERM7⇆BlockEditor制御クラス
    /// </summary>
    public class BlockEditorControl
    {
        #region 変数宣言
        /// <summary>
        /// パラメータファイル拡張子
        /// </summary>
        const string ParameterFileExtension = ".prm7";
        /// <summary>
        /// デフォルトパス
        /// </summary>
        const string DefaultPath = "DefaultPath";
        /// <summary>
        /// 操作対象アンプ
        /// </summary>
        public ServoAmp TargetAmp { get; private set; } = null;
        #endregion

        #region パブリック関数

        /// <summary>
        /// ブロック機能バージョン番号を取得する
        /// </summary>
        /// <returns>
        /// ブロック機能バージョン番号
        /// 0:未対応
        /// </returns>
        public int GetBlockVersion()
        {
            // Before Start has set TargetAmp, this returns 0 (not supported), because the adapter
            // returns 0 for a null amp.
            return BlockVersionAdapter.GetBlockVersion(TargetAmp);
        }

        /// <summary>
        /// 開始
        /// </summary>
        /// <returns>成否</returns>
        public bool Start()
        {
            //操作対象アンプ取得
            var targetAmp =
                  PanatermManager.Instance.EditDevices
                    .FirstOrDefault(d => d.IsSelected);

            // When no device is selected, the previous TargetAmp and all earlier callback
            // registrations stay unchanged.
            if (targetAmp == null)
            {
                return false;
            }
            // TargetAmp must be set before the callbacks and config builders run, because they all
            // read it.
            TargetAmp = targetAmp;

            //メソッド追加
            //パラメータ
            BlockEditorManager.Instance.PANATERM6ReadParams = ReadBlockParams;
            // The editor's writes reach the amp only through WriteBlockParams.
            BlockEditorManager.Instance.PANATERM6WriteParams = WriteBlockParams;
            //通信モニタ
            BlockEditorManager.Instance.PANATERM6ReadMonitorData = ReadMonitorData;
            //ファイルIO
            BlockEditorManager.Instance.PANATERM6OpenParams = OpenParams;
            // Saving runs through SaveParams, which writes a parameter file through PrmObjFileIO.
            BlockEditorManager.Instance.PANATERM6SaveParams = SaveParams;
            // The comment-set callback is registered as one that always reports false.
            BlockEditorManager.Instance.PANATERM6CommentSet = () => { return false; };
            BlockEditorManager.Instance.IsCallPanaterm7 = true;

            // モータID取得
            BlockEditorManager.Instance.MotorType = TargetAmp.Childs[0].LinearAmpType ==
                MotorType.Basic ?
                MotorTypes.Rotary : MotorTypes.Linear;

            // パラメータ情報
            AddParametersConfigs();

            // 入力PIN情報(設定、表示の「ピン設定」使用)
            AddPinsConfigs();

            // 入力PIN情報(モニタの「入力モニタ」使用)
            AddWatchPinsConfigs();

            // ブロック機能バージョン
            BlockEditorManager.Instance.BlockVersion = GetBlockVersion();

            // 言語設定
            BlockEditorManager.Instance.SetupCulture(
                    new System.Globalization.CultureInfo(AppSettings.Instance.Language));

            //ブロックエディタ開始
            ConnectionState connectionState = TargetAmp?.IsOnline == true ?
                ConnectionState.Connect : ConnectionState.Disconnect;

            // Start type and connection state come from the same IsOnline flag. An online amp
            // starts as Online with Connect, and an offline amp starts as Offline with Disconnect.
            return BlockEditorManager.Instance.Start(
                GetStartType(), connectionState);
        }

        /// <summary>
        /// アンプ状態変更を通知
        /// </summary>
        public void AmpStateChanged(ServoAmp amp)
        {
            // A null amp is ignored.
            if (amp == null)
            {
                return;
            }

            //BlockEditorが立ち上がっていない場合は通知しない
            if (BlockEditorManager.Instance.IsWindowVisible == false)
            {
                // Nothing is forwarded while the editor window is hidden.
                return;
            }

            //BlockEditorの操作対象アンプではない場合は通知しない
            if (TargetAmp == null)
            {
                // Before any successful Start, there is no target amp, so no change is forwarded.
                return;
            }
            // Changes of other amps are ignored. Only the amp chosen at Start is reported.
            if (TargetAmp.Equals(amp) == false)
            {
                return;
            }

            //アンプ状態取得
            ConnectionState connectionState = TargetAmp.IsOnline == true ?
                   ConnectionState.Connect : ConnectionState.Disconnect;

            //UIスレッド経由で通知
            App.Current.Dispatcher.Invoke(() =>
            {
                // Dispatcher.Invoke is synchronous, so the calling thread waits until the UI
                // thread has delivered the state.
                BlockEditorManager.Instance.NotifyAmpState(connectionState);
                //他のイベント処理があるかもしれないので、即時実行
            });
        }
        #endregion

        #region プライベート関数
        #region パラメータ関連
        /// <summary>
        /// T60～65アサインのパラメータをアンプから読み出す
        /// </summary>
        /// <param name="p">ブロックパラメータ</param>
        /// <returns>成否</returns>
        /// <remarks>
        /// BlockEditor⇔アンプのインターフェースメソッド
        /// </remarks>
        private bool ReadBlockParams(Params p)
        {
            // Any exception is logged and reported to the editor as failure.
            try
            {
                //T60～65アサインのパラメータのみ対象
                List<Parameter> usedParams = GetUseParameters();

                //対象パラメータのみ
                Func<Parameter, bool> f = x =>
                {
                    // Parameters are matched by Id, so only block-assigned
                    // parameters are read.
                    return usedParams.Any(y => y.Id == x.Id);
                };

                //パラメータ読取
                if (!TargetAmp.ReadParameters(true, f))
                {
                    // If the read fails, p is left as it was.
                    return false;
                }

                //fieldを設定する
                BlockEditorParamsAdapter.UpdateBlockEditorParamFromPanaterm7Parameters(p, usedParams);
            }
            catch (Exception ex)
            {
                // The editor sees only false. The exception text goes to the log.
                P7Log.Print(P7LogTypes.Exception, ex.Message, 1);
                return false;
            }

            return true;
        }

        /// <summary>
        /// T60～T65アサインのパラメータだけアンプに書込む
        /// </summary>
        /// <param name="param">パラメータ</param>
        /// <param name="type">書き込みタイプ</param>
        /// <returns>成否</returns>
        private bool WriteBlockParams(Params param, WriteTypes type)
        {
            // As with reading, any exception becomes false after logging.
            try
            {
                //T60～65アサインのパラメータのみ対象
                List<Parameter> usedParams = GetUseParameters();

                //パラメータ更新
                BlockEditorParamsAdapter.UpdatePanaterm7ParametersFromBlockEditor(usedParams, param);

                //パラメータ書き込み
                WriteMode writeMode
                    = type == WriteTypes.RAM ? WriteMode.RamOnly : WriteMode.RamAndRom;
                // WriteTypes.RAM maps to RamOnly, and any other type maps to RamAndRom. Any result
                // other than Ok is reported as failure.
                if (TargetAmp.WriteParameters(usedParams, writeMode)
                    != ParameterWriteResult.Ok)
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                P7Log.Print(P7LogTypes.Exception, ex.Message, 1);
                // Values copied from the editor before the failure stay in the parameter list.
                return false;
            }
            return true;
        }

        /// <summary>
        /// 使用するパラメータを取得する
        /// </summary>
        /// <returns>使用するパラメータ</returns>
        private List<Parameter> GetUseParameters()
        {
            // Parameters come from the amp's first child. The block-parameter DB rows for the
            // product number decide which of them are kept.
            var panaterm7Parameters = TargetAmp.Childs[0].DisplayParameters;
            var entities = PanatermManager.Instance.GetBlockParamsDB(TargetAmp.ProductNo);

            return BlockEditorParamsAdapter.GetBlockEditorParameters(
                panaterm7Parameters, entities);
        }
        #endregion 
        #region ファイルIO関連
        /// <summary>
        /// パラメータファイルを開く
        /// </summary>
        /// <returns>0:成功 1:失敗</returns>
        private int OpenParams(Params blockEditorParams, string path)
        {
            List<Parameter> parameters = new List<Parameter>();

            // DEFAULT読込
            if (string.Equals(path, DefaultPath, StringComparison.Ordinal))
            {
                //T60～65アサインのパラメータのみ対象
                parameters = GetUseParameters();

                //fieldを設定する
                BlockEditorParamsAdapter.UpdateBlockEditorParamFromPanaterm7Parameters(
                    blockEditorParams, parameters);

                // Returns an int, where 0 means success and 1 means failure, unlike the bool of
                // the other callbacks.
                return 0;
            }

            //ファイル読込
            string modelName = string.Empty;
            string detailInfo = string.Empty;

            FileLoadResult result = FileLoadResult.Success;
            // prm7ファイルの場合
            if (System.IO.Path.GetExtension(path).ToLower() == ParameterFileExtension)
            {
                result = PrmObjFileIO.LoadParameterFile(
                    path, out parameters, out modelName, out detailInfo, false, false);
            }
            // OBJファイルの場合
            else
            {
                result = PrmObjFileIO.LoadObjectFile(
                    path, out parameters, out modelName, out detailInfo, TargetAmp.ProductNo);
            }

            //正常終了
            if (result == FileLoadResult.Success)
            {
                //fieldを設定する
                BlockEditorParamsAdapter.UpdateBlockEditorParamFromPanaterm7Parameters(
                    blockEditorParams, parameters);

                // Editor values change only on success. On failure, blockEditorParams is left
                // untouched.
                return 0;
            }

            //詳細情報通知
            if (string.IsNullOrEmpty(detailInfo) == false)
            {
                // The detail is logged and shown only when the loader supplied one. Otherwise the
                // failure is silent apart from returning 1.
                P7Log.Print(P7LogTypes.Abnormal, detailInfo, 1);

                BlockEditorManager.Instance.ShowMessageDialog(detailInfo);
            }

            // The code 1 tells the editor that loading failed.
            return 1;
        }

        /// <summary>
        /// パラメータファイルを保存する
        /// </summary>
        /// <param name="path">保存先</param>
        /// <returns>真偽</returns>
        private bool SaveParams(Params blockEditorParams, string path)
        {
            //T60～65アサインのパラメータのみ対象
            var tmp = GetUseParameters();

            //パラメータ更新
            BlockEditorParamsAdapter.UpdatePanaterm7ParametersFromBlockEditor(tmp, blockEditorParams);

            // The file name without its extension names the data, and the directory is passed
            // separately to the save call. For "dir\blk.prm7", the name is "blk" and the directory
            // is "dir".
            var paramItem = new SaveParameterDataDialogVm.SaveParameterData(
                              TargetAmp, Path.GetFileNameWithoutExtension(path))
            { IsSaveTarget = true };

            //ファイル保存
            ObservableCollection<SaveParameterDataDialogVm.SaveParameterData>
                targetParamsList = new ObservableCollection<SaveParameterDataDialogVm.SaveParameterData>()
                {
                    paramItem
                };

            // The current time is passed to the save call. The exception returned through the out
            // parameter is not used here.
            var ret = PrmObjFileIO.SaveParameterDataFile(
                targetParamsList, Path.GetDirectoryName(path), false, DateTime.Now, out Exception exception, out _);

            if (!ret)
            {
                // On failure, the user sees a message built from the file name only.
                var msg = string.Format(Resources.MsgErrorSaveFailureWithDetails, Path.GetFileName(path));
                BlockEditorManager.Instance.ShowMessageDialog(msg);
            }

            // The save result is passed back to the editor unchanged.
            return ret;
        }
        #endregion
        #region リアルタイムモニタ関連
        /// <summary>
        /// リアルタイムモニタの値をアンプから読み込む
        /// </summary>
        /// <param name="monitorData">リアルタイムモニタのデータ</param>
        /// <returns>真偽</returns>
        /// <remarks>
        /// BlockEditor⇔アンプのインターフェースメソッド
        /// </remarks>
        private bool ReadMonitorData(MonitorData monitorData)
        {
            // Any exception is logged and returned as false.
            try
            {
                //論理信号(32bit)を取得
                ExtendLogicalSignals logicalSignals
                    = TargetAmp.GetLogicalSignals(0);
                // Without logical signals, monitorData is not updated.
                if (logicalSignals == null)
                {
                    return false;
                }

                // アクティブブロック番号を取得
                int activeBlockNo = 0;
                // The active block number is read from the first child. If that read fails,
                // monitorData is left unchanged.
                if (TargetAmp.GetActiveBlockNo(TargetAmp.Childs[0], out activeBlockNo) == false)
                {
                    return false;
                }

                //MonitorDataに値を設定
                BlockEditorMonitorDataAdapter.Convert(monitorData, logicalSignals, activeBlockNo);
            }
            catch (Exception ex)
            {
                P7Log.Print(P7LogTypes.Exception, ex.Message, 1);
                return false;
            }

            // Reaching this line means both reads succeeded and monitorData has been filled.
            return true;
        }
        #endregion
        #region 開始関連
        /// <summary>
        /// ブロックエディタ立ち上げ情報を取得
        /// </summary>
        /// <returns>立ち上げ種別</returns>
        private StartTypes GetStartType()
        {
            // Null is treated as offline, so the start type is always defined.
            if (TargetAmp == null || TargetAmp.IsOnline == false)
            {
                return StartTypes.Offline;
            }
            else
            {
                return StartTypes.Online;
            }
        }

        /// <summary>
        /// T60-65のパラメータ情報を追加する
        /// </summary>
        private void AddParametersConfigs()
        {
            /* データベースからT60-65のブロックパラメータを取得 */
            var tbl = PanatermManager.Instance.GetBlockParamsDB(TargetAmp.ProductNo) ??
                 new List<BlockParamEntity>();

            /* T60-65のブロックパラメータをフィルター */
            var blockParams = TargetAmp.Childs[0].DisplayParameters.Where(p =>
                p.Assrotment == 60 &&
                p.No >= 0 && p.No <= 64).ToList();

            /* BlockEditor用のパラメータ情報をセット */
            BlockEditorManager.Instance.ParametersConfigs.Clear();
            // Only parameters with Assrotment 60 and No from 0 to 64 inclusive are taken, so 60.05
            // is included and 61.00 is not. A parameter with no DB row passes a null entry to
            // Convert. Any null result is skipped.
            foreach (var p in blockParams)
            {
                var param = tbl.FirstOrDefault(bp => bp.ParameterId == p.Id);
                var convParam = BlockEditor.BlockEditorParametersConfigAdapter.Convert(p, param);
                if (convParam == null)
                {
                    continue;
                }

                // The config list was cleared first, so a second Start does not duplicate entries.
                BlockEditorManager.Instance.ParametersConfigs.Add(convParam);
            }
        }

        /// <summary>
        /// 入力PIN情報を追加する
        /// </summary>
        private void AddPinsConfigs()
        {
            /* BlockEditor用のPIN情報をクリア */
            BlockEditorManager.Instance.PinsConfigs.Clear();

            /* アンプの機種名からモニタPIN情報を取得 */
            var monitorPins = PanatermManager.Instance.GetMonitorPinInfoDB(TargetAmp.ProductNo);

            /* 製品マスタの機種情報名からPINパラメータ情報を取得 */
            var pinParams = PanatermManager.Instance.GetSignalFromDbByProductNo(TargetAmp.ProductNo, MotorType.Basic);

            /* モニタPIN情報からPinsConfig出力用のパラメータ情報を作成 */
            foreach (var monitorPin in monitorPins.Where(x => x.IsEnable && x.Command33LogicalSignalBit != -1))
            {
                /* モニタPINのシグナルの名前とPINパラメータのシグナルの名前が一致するものを抽出 */
                var comparesignal = pinParams.FirstOrDefault(x => x.SignalCode == monitorPin.SignalNickName);
                // Only enabled monitor pins with a logical-signal bit other than -1 reach this
                // point. Any pin whose signal name has no matching PIN parameter is skipped.
                if (comparesignal == null)
                {
                    continue;
                }

                /* モニタPINのシグナルの名前とPINパラメータのシグナルが一致し、BlockEditor用のPINパラメータ情報を作成 */
                var covpinparam = BlockEditor.BlockEditorPinsConfigAdapter.Convert(monitorPin, comparesignal);
                // Convert may return null, and such pins are left out.
                if (covpinparam != null)
                {
                    BlockEditorManager.Instance.PinsConfigs.Add(covpinparam);
                }
            }
        }

        /// <summary>
        /// 入力PIN情報(モニタの入力モニタ使用)を追加する
        /// </summary>
        private void AddWatchPinsConfigs()
        {
            /* パラメータ情報取得 */
            string productNo = TargetAmp.ProductNo;
            // The watch pins use the first child's motor type. AddPinsConfigs instead always
            // queries with MotorType.Basic.
            MotorType motorType = TargetAmp.Childs[0].Type;

            /* パラメータ情報のgroup化 */
            var pinsFromDb = PanatermManager.Instance.GetPinsFromDbByProductNo(productNo)
                ?.GroupBy(p => p.ParamName)
                ?.Select(g => g.FirstOrDefault())
                ?.ToList() ?? new List<PinParamInfo>();

            /* シグナル情報取得 */
            var signalsFromDb = PanatermManager.Instance.GetSignalFromDbByProductNo(productNo, motorType)
                ?? new List<PinSignalInfo>();

            /* 設定パラメータ取得 */
            var displayParameters = TargetAmp.Childs[0].SettingParameters;

            // pinsFromDb keeps only the first entry for each ParamName, so two rows with the same
            // name give one config. If either DB lookup returns null, an empty list is used, and
            // the configs end up empty after this Clear.
            BlockEditorManager.Instance.WatchPinsConfigs.Clear();

            /* パラメータ情報からPinsConfig出力用のパラメータ情報を作成 */
            foreach (var pinParam in pinsFromDb)
            {
                var config = BlockEditor.BlockEditorPinsConfigAdapter.Convert(
                                    pinParam, signalsFromDb, displayParameters);
                // If Convert returns null, no config is added for that pin.
                if (config == null)
                {
                    continue;
                }

                // Each config added here is one of the editor's input-monitor pins.
                BlockEditorManager.Instance.WatchPinsConfigs.Add(config);
            }
        }
        #endregion
        #endregion
    }
}
