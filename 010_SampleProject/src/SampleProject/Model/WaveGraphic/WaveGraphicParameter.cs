/*
 * Holds the settings for one waveform capture and turns them into list-view text. A boot parameter
 * carries the sampling cycle, trigger position, trigger combination and two trigger slots; a
 * measurement parameter holds the channel slots; a digital-signal package holds per-bit data
 * types. MeasurementParameter is assigned only by the product-number constructors, the copy
 * constructor or JSON deserialization, so the parameterless constructor leaves it null until one
 * of those has run. The derived sample count feeds the sampling-time text.
 * GetSelectedPresetMeasurementList resolves channel slots into numbered item names, which the two
 * GetMeasurementParameterStr overloads wrap into rows. WaveGraphItem describes one waveform kind
 * read from a database entity, and builds and splits "---" tags.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Text;

using Newtonsoft.Json;

using SampleProject.Model.Managers;
using SampleProject.Model.Entity;
using SampleProject.Model.Device;
using SampleProject.Model.ParameterSettings;
using SampleProject.Utility;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// 波形グラフィックパラメータクラス
    /// </summary>
    [Serializable]
    public class WaveGraphicParameter
    {
        #region Constants

        /// <summary>
        /// Channel count given to the measurement parameter when SeriesInfo reports an A6 product
        /// number. SamplingDataNum also gives any board with at most this many channels a fixed
        /// 1024 samples, whatever the used-channel count.
        /// </summary>
        private const int ChNumA6 = 4;
        /// <summary>
        /// Channel count for every product number that is not A6. On such boards the sample length
        /// depends on how many channels are in use.
        /// </summary>
        private const int ChNumA7 = 8;

        #endregion

        #region Private Members
        /// <summary>
        /// Labels for the trigger position, indexed by the byte value of BootParameter.TrgPosition
        /// in eighths of the capture window. For example, position 2 shows "1/4", and the valid
        /// positions are 0 to 7.
        /// </summary>
        private List<string> displayTriggerRatios = new List<string> { "0", "1/8", "1/4", "3/8", "1/2", "5/8", "3/4", "7/8" };

        #endregion

        #region Newtonsoft.Jsonを介してシリアライズ/デシリアライズされるプロパティ（バージョンアップで変わる可能性がある値）

        /// <summary>取得ボードパラメータ</summary>
        [JsonProperty("<BootParameter>k__BackingField")]
        public WaveGraphicBootParameter BootParameter { get; set; } = new WaveGraphicBootParameter();

        /// <summary>デジタル信号パッケージパラメータ</summary>
        [JsonProperty("<DigitalSignalPackageParameter>k__BackingField")]
        public WaveGraphicDigitalSignalPackageParameter DigitalSignalPackageParameter { get; set; } = new WaveGraphicDigitalSignalPackageParameter();

        /// <summary>対象シリーズ名</summary>
        [JsonProperty("<SeriesName>k__BackingField")]
        public string SeriesName { get; set; } = string.Empty;

        /// <summary>トリガー平均化の有効無効</summary>
        [JsonProperty("<TriggerAveraging>k__BackingField")]
        public bool TriggerAveraging { get; set; } = true;
        #endregion
        #region Newtonsoft.Jsonを介してシリアライズ/デシリアライズされるプロパティ（バージョンアップで変わらない値）

        /// <summary>サーボモーターの種類</summary>
        /// <remarks>パネルを分割したときはエリアごとに別のインスタンスになるので、UIコントロールとのデータ同期をしたコンソール側のインスタンスからコピーする必要がある</remarks>
        [JsonProperty("<MotorType>k__BackingField")]
        public Motor.MotorType MotorType { get; set; }

        /// <summary>波形グラフィック機能対象製品固有ID</summary>
        /// <remarks>パネルを分割したときはエリアごとに別のインスタンスになるので、UIコントロールとのデータ同期をしたコンソール側のインスタンスからコピーする必要がある</remarks>
        [JsonProperty("<ProductId>k__BackingField")]
        public string ProductId { get; set; }

        /// <summary>波形グラフィックパラメータ名</summary>
        /// <remarks>パネルを分割したときはエリアごとに別のインスタンスになるので、UIコントロールとのデータ同期をしたコンソール側のインスタンスからコピーする必要がある</remarks>
        [JsonProperty("<WaveGraphicParameterName>k__BackingField")]
        public string WaveGraphicParameterName { get; set; }

        /// <summary>サンプリング最小周期（　データサンプリング周期の選択肢の最小値（nsec）　　　）</summary>
        /// <remarks>パネルを分割したときはエリアごとに別のインスタンスになるので、UIコントロールとのデータ同期をしたコンソール側のインスタンスからコピーする必要がある</remarks>
        [JsonProperty("<SamplingCycleMin>k__BackingField")]
        public long SamplingCycleMin { get; set; }

        /// <summary>最大ch数（取得ボードch数と同じ）</summary>
        public int AnalogMaxNum
        {
            // Reads straight through to MeasurementParameter, so it is 4 or 8 depending on which
            // channel count InitMeasurementParameter chose.
            get { return MeasurementParameter.ChNum; }
        }

        /// <summary>取得するデータ長</summary>
        public virtual long SamplingDataNum
        {
            // The result follows the board size first and the used channels second. An 8-channel
            // board with 2 used channels gives 4096, while a 4-channel board gives 1024 even with
            // one channel in use.
            get
            {
                // ChNum is the board's channel capacity, not the number of channels in use, so
                // every board of 4 or fewer channels skips the switch.
                if (MeasurementParameter.ChNum <= ChNumA6)
                {
                    // チャンネル数が4以下の場合は1024固定値
                    return 1024;
                }
                else
                {
                    // 使用チャンネル数に応じたデータ長
                    switch (MeasurementParameter.GetUsedChNum())
                    {
                        // 使用チャンネル数が1の場合
                        case 1:
                            // One used channel gets the longest capture; the length halves as the
                            // used-channel count doubles.
                            return 8192;
                        // 使用チャンネル数が2の場合
                        case 2:
                            // Two used channels give half of the single-channel length: 2 × 4096 =
                            // 8192.
                            return 4096;
                        // 使用チャンネル数が3か4の場合
                        case 3:
                        case 4:
                            // Three and four used channels share the same length, so three
                            // channels capture 3 × 2048 = 6144 samples in total rather than 8192.
                            return 2048;
                        // Reached when no channel is used or more than four are used, for example
                        // 5 to 8 on an 8-channel board.
                        default:
                            //規定外はFW側独自の仕様を使用するため1024を返す
                            return 1024;
                    }
                }
            }
        }

        /// <summary>取得するデータ長（グラフ用）</summary>
        public long GraphSamplingDataNum
        {
            // The graph spans intervals between samples rather than samples, so 1024 samples give
            // 1023. The sampling-time line multiplies the cycle by this value.
            get {return this.SamplingDataNum - 1;}
        }

        /// <summary>プリセットページの波形グラフィックパラメータ</summary>
        [JsonProperty("<MeasurementParameter>k__BackingField")]
        public WaveGraphicMeasurementParameter MeasurementParameter { get; set; }

        #region [YSC1-10-30-147]多態的なプロパティ
        /// <summary>
        /// [YSC1-10-30-147]パラメータ取得ボードパラメータを返却するプロパティ。
        /// WaveGraphicBootParameterを継承したクラスのプロパティを返却したいとき、
        /// WaveGraphicParameterを継承し、本プロパティをoverrideすることによって
        /// 多態的な動作を振る。
        /// </summary>
        public virtual WaveGraphicBootParameter BootParameterForPolymorphism
        {
            // The base class returns BootParameter itself; a subclass overrides this to expose its
            // own boot parameter type. Both GetMeasurementParameterStr overloads read the trigger
            // combination and trigger slots through this property, but read the trigger position
            // from BootParameter directly.
            get { return BootParameter; }
        }
        #endregion

        #endregion
        #region コンストラクタ
        /// <summary>コンストラクタ</summary>
        public WaveGraphicParameter()
        {
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="productNo">アンプ製品No</param>
        public WaveGraphicParameter(string productNo)
        {
            // Only the measurement parameter is sized here; the boot and digital-package
            // parameters keep their field-initializer defaults.
            this.InitMeasurementParameter(productNo);
        }

        /// <summary>
        /// コピーコンストラクタ
        /// </summary>
        /// <param name="src">コピー元</param>
        public WaveGraphicParameter(WaveGraphicParameter src)
        {
            // The boot, measurement and digital-package parameters are rebuilt through their own
            // copy constructors, so edits to those objects on the copy do not reach the source.
            // The remaining members are strings, a bool, a long and an enum, which are assigned
            // directly.
            this.SamplingCycleMin = src.SamplingCycleMin;
            this.BootParameter = new WaveGraphicBootParameter(src.BootParameter);
            this.MeasurementParameter = new WaveGraphicMeasurementParameter(src.MeasurementParameter);
            this.DigitalSignalPackageParameter = new WaveGraphicDigitalSignalPackageParameter(src.DigitalSignalPackageParameter);
            this.TriggerAveraging = src.TriggerAveraging;
            this.WaveGraphicParameterName = src.WaveGraphicParameterName;
            this.SeriesName = src.SeriesName;
            this.MotorType = src.MotorType;
            this.ProductId = src.ProductId;
        }

        /// <summary>
        /// 波形取得ダイアログ初期化用コンストラクタ。
        /// </summary>
        public WaveGraphicParameter(string productNo, PresetDataInfo info)
        {
            // MeasurementParameter must exist before SetPresetData is called on it, so the
            // channel-count setup has to come first.
            this.InitMeasurementParameter(productNo);
            this.MeasurementParameter.SetPresetData(info);

            // サンプリング周期
            this.BootParameter.SamplingCycle = info.SamplingCycle;
            // トリガー位置
            this.BootParameter.TrgPosition = info.TrgPosition;
            // トリガー組み合わせ
            this.BootParameter.TrgCombination = info.TrgCombination;
            // トリガー①
            this.BootParameter.TriggerParameters[0].TrgTarget = info.TriggerParameterTrgTarget0;
            // Trigger slots 0 and 1 are written by index, so this relies on the default boot
            // parameter already holding at least two TriggerParameters entries.
            this.BootParameter.TriggerParameters[0].Filter = info.TriggerParameterFilter0;
            this.BootParameter.TriggerParameters[0].TrgLevels = info.TriggerParameterTrgLevels0;
            this.BootParameter.TriggerParameters[0].TrgSlope = info.TriggerParameterTrgTrgSlope0;
            // トリガー②
            this.BootParameter.TriggerParameters[1].TrgTarget = info.TriggerParameterTrgTarget1;
            // The second trigger slot is filled from the preset's "1" fields in the same way as
            // the first.
            this.BootParameter.TriggerParameters[1].Filter = info.TriggerParameterFilter1;
            this.BootParameter.TriggerParameters[1].TrgLevels = info.TriggerParameterTrgLevels1;
            this.BootParameter.TriggerParameters[1].TrgSlope = info.TriggerParameterTrgTrgSlope1;

            // デジタル信号
            this.DigitalSignalPackageParameter.DataType[ 0] = info.DataType[ 0];
            // Slots 0 through 15 are copied one by one, so both the preset's DataType and the
            // package's DataType need at least 16 entries.
            this.DigitalSignalPackageParameter.DataType[ 1] = info.DataType[ 1];
            this.DigitalSignalPackageParameter.DataType[ 2] = info.DataType[ 2];
            this.DigitalSignalPackageParameter.DataType[ 3] = info.DataType[ 3];
            this.DigitalSignalPackageParameter.DataType[ 4] = info.DataType[ 4];
            this.DigitalSignalPackageParameter.DataType[ 5] = info.DataType[ 5];
            this.DigitalSignalPackageParameter.DataType[ 6] = info.DataType[ 6];
            this.DigitalSignalPackageParameter.DataType[ 7] = info.DataType[ 7];
            this.DigitalSignalPackageParameter.DataType[ 8] = info.DataType[ 8];
            this.DigitalSignalPackageParameter.DataType[ 9] = info.DataType[ 9];
            this.DigitalSignalPackageParameter.DataType[10] = info.DataType[10];
            this.DigitalSignalPackageParameter.DataType[11] = info.DataType[11];
            this.DigitalSignalPackageParameter.DataType[12] = info.DataType[12];
            this.DigitalSignalPackageParameter.DataType[13] = info.DataType[13];
            this.DigitalSignalPackageParameter.DataType[14] = info.DataType[14];
            this.DigitalSignalPackageParameter.DataType[15] = info.DataType[15];

            // 波形グラフィックパラメータ名
            this.WaveGraphicParameterName = info.Label;
        }
        #endregion

        #region メソッド
        /// <summary>
        /// トリガースロープの表示用選択肢リストを取得する。
        /// </summary>
        /// <returns>トリガースロープの表示用選択肢リスト</returns>
        public static List<string> GetDisplayTriggerSlopes()
        {
            // The order of this list is the lookup order: trigger text indexes it by the byte
            // value of TrgSlope, so entry n must match slope value n.
            return new List<string> {
                                    Properties.Resources.MsgSlopeLeading,
                                    Properties.Resources.MsgSlopeTrailing,
                                    Properties.Resources.MsgSlopeMatch,
                                    Properties.Resources.MsgSlopeUnmatch,
                                    Properties.Resources.MoreThan,
                                    Properties.Resources.LessThan};
        }

        /// <summary>
        /// Compares by content rather than by reference. AnalogMaxNum and SamplingDataNum are
        /// derived from MeasurementParameter, so they are compared as computed values; MotorType
        /// and ProductId are left out of the comparison.
        /// </summary>
        public override bool Equals(object obj)
        {
            WaveGraphicParameter target = obj as WaveGraphicParameter;

            // A null argument, or an object that is not a WaveGraphicParameter, is never equal.
            if (target == null)
            {
                return false;
            }

            //同値比較

            //AnalogMaxNum
            //WaveGraphicParameterName
            //SamplingCycleMin
            //SamplingDataNum
            //SeriesName
            //TriggerAveraging
            //BootParameter
            //MeasurementParameter
            //DigitalSignalPackageParameter
            if (this.AnalogMaxNum != target.AnalogMaxNum
                || this.WaveGraphicParameterName != target.WaveGraphicParameterName
                || this.SamplingCycleMin != target.SamplingCycleMin
                || this.SamplingDataNum != target.SamplingDataNum
                || this.SeriesName != target.SeriesName
                || this.TriggerAveraging != target.TriggerAveraging
                || !this.BootParameter.Equals(target.BootParameter)
                || !this.MeasurementParameter.Equals(target.MeasurementParameter)
                || !this.DigitalSignalPackageParameter.Equals(target.DigitalSignalPackageParameter)
                )
            {
                // Any single differing field or nested parameter makes the instances unequal. The
                // nested comparisons call Equals on this instance's parameters, so those must be
                // non-null here.
                return false;
            }

            //Motorはサーボアンプの仕様依存なので必要ない

            return true;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// 計測パラメータ情報リストビュー表示用文字列取得
        /// </summary>
        /// <param name="data">波形グラフィックデータ</param>
        /// /// <returns>リストビュー表示用文字列のListObservableCollection<string></returns>
        public ObservableCollection<string> GetMeasurementParameterStr(WaveGraphicData data)
        {
            // Rows are added in a fixed order: the sampling line, the measured-items heading, the
            // wrapped item rows, the trigger lines, then the averaging heading and its value. The
            // order of rows is the order shown in the list view.
            ObservableCollection<string> measurementParameter = new ObservableCollection<string>();

            // 表示用トリガー組み合わせ名リスト取得
            List<string> displayTriggerCombinationNames = PanatermManager.Instance.TriggerCombinationList;
            // 表示用フィルタ名リスト取得
            List<string> displayTriggerFilterNames = PanatermManager.Instance.TriggerFilterList;


            // サンプリング（単位[ミリ秒(mass)]）
            double samplingCycleMillimassInInteger = NumericUnitConvertHelper.ConvertToMilliFromNano(this.BootParameter.SamplingCycle);
            // Total window time is the cycle in milliseconds times GraphSamplingDataNum. For
            // example, a 0.1 ms cycle with 1024 samples gives 0.1 × 1023 = 102.3, shown as
            // "102.30". Because of the "#.00" format, a total below 1 loses its leading zero, so
            // 0.5 shows as ".50".
            double samplingTimeMilisecondInInteger = samplingCycleMillimassInInteger * this.GraphSamplingDataNum;

            measurementParameter.Add(string.Format(SampleProject.Properties.Resources.Sampling, samplingCycleMillimassInInteger, samplingTimeMilisecondInInteger.ToString("#.00")));


            // 計測項目
            measurementParameter.Add(SampleProject.Properties.Resources.MeasureItem);

            // フレームデータ計測対象項目
            List<StringBuilder> listFrameDatas = new List<StringBuilder>();
            // Each row begins with one space, and each item is appended with a leading space. A
            // new row starts when the current length plus the item's length exceeds 70, and the
            // appended space is not counted. For example, a row of 65 characters plus "3:Speed" (7
            // characters) gives 72, so that item goes to a new row. An item so long that it cannot
            // fit even the first row leaves that first row as a single space.
            listFrameDatas.Add(new StringBuilder(" "));
            int listFrameDataIndex = 0;

            // Item names are resolved with the product id, light parameters and motor type stored
            // in the passed data, not with this instance's own ProductId and MotorType.
            IEnumerable<string> selectedPresetMeasurementList =
                GetSelectedPresetMeasurementList(
                    data.AmpProductId,
                    data.Parameters, data.WaveGraphicParameter.MotorType);
            foreach (string displayName in selectedPresetMeasurementList)
            {
                if (listFrameDatas[listFrameDataIndex].Length + displayName.Length > 70)
                {
                    ++listFrameDataIndex;
                    listFrameDatas.Add(new StringBuilder(" "));
                }

                listFrameDatas[listFrameDataIndex].Append(" " + displayName);
            }

            foreach (StringBuilder listFrameData in listFrameDatas)
            {
                measurementParameter.Add(listFrameData.ToString());
            }


            // トリガ

            // 表示用トリガー組み合わせ名リストから対象のものを取得
            string displayTriggerCombinationName = displayTriggerCombinationNames[(byte)BootParameterForPolymorphism.TrgCombination];

            // Combination value 0 means no trigger, so only the combination name is shown and the
            // position and trigger-slot lines are omitted.
            if ((byte)BootParameterForPolymorphism.TrgCombination == 0)
            {
                // トリガー組み合わせ[なし]
                measurementParameter.Add(SampleProject.Properties.Resources.Trigger + displayTriggerCombinationName);
            }
            else
            {
                // Slope labels are built only when trigger details are shown, and they are indexed
                // by each slot's TrgSlope value.
                List<string> displayTriggerSlopeNames = GetDisplayTriggerSlopes();

                // 上記以外
                measurementParameter.Add(
                    SampleProject.Properties.Resources.Trigger + displayTriggerCombinationName
                    + "   "
                    +   SampleProject.Properties.Resources.TriggerPosition + this.displayTriggerRatios[(byte)this.BootParameter.TrgPosition]
                    );

                // Both trigger slots are read through the overridable property, so a subclass's
                // boot parameter supplies them.
                TriggerParameter triggerParam1 = BootParameterForPolymorphism.TriggerParameters[0];
                TriggerParameter triggerParam2 = BootParameterForPolymorphism.TriggerParameters[1];

                // Items come from the manager's database for the data's product and motor type.
                // FirstOrDefault gives null when no item has the trigger's target id. In that case
                // the name and level are null, and string.Format renders both as empty text.
                List<WaveGraphItem> allGraphItemList = PanatermManager.Instance.GetWaveGraphItemDB(data.AmpProductId, data.WaveGraphicParameter.MotorType);
                WaveGraphItem useGraphItem1 = allGraphItemList.Where(x => x.Id == triggerParam1.TrgTarget).FirstOrDefault();
                WaveGraphItem useGraphItem2 = allGraphItemList.Where(x => x.Id == triggerParam2.TrgTarget).FirstOrDefault();

                // The TriggerFive resource receives five values in order: slot number, item name,
                // level text, slope label and filter label. The filter label is looked up by the
                // numeric value of Filter.
                measurementParameter.Add(
                    string.Format(
                        SampleProject.Properties.Resources.TriggerFive,
                        1,
                        useGraphItem1?.DisplayName,
                        GetTriggerLevelString(triggerParam1.TrgLevels, useGraphItem1),
                        displayTriggerSlopeNames[(byte)triggerParam1.TrgSlope],
                        displayTriggerFilterNames[(int)triggerParam1.Filter]
                    )
                );
                measurementParameter.Add(
                    string.Format(
                        SampleProject.Properties.Resources.TriggerFive,
                        2,
                        useGraphItem2?.DisplayName,
                        GetTriggerLevelString(triggerParam2.TrgLevels, useGraphItem2),
                        displayTriggerSlopeNames[(byte)triggerParam2.TrgSlope],
                        displayTriggerFilterNames[(int)triggerParam2.Filter]
                    )
                );
            }

            // The averaging row is added whether or not triggers are shown, and TriggerAveraging
            // picks between the valid and invalid labels.
            measurementParameter.Add(SampleProject.Properties.Resources.DataAverage);
            measurementParameter.Add("  " + (this.TriggerAveraging ? SampleProject.Properties.Resources.Valid : SampleProject.Properties.Resources.MsgInvalid));
            return measurementParameter;
        }


        /// <summary>
        /// [YSC1-10-30-147]計測パラメータ情報リストビュー表示用文字列取得。
        /// [YSC1-10-30-147]静的関数であったものを2軸対応のため仮想関数に変更。
        /// </summary>
        /// <param name="pin">アンプのPIN<param>
        /// <param name="parameters">パラメータリスト<param>
        /// /// <returns>リストビュー表示用文字列のListObservableCollection<string></returns>
        public virtual ObservableCollection<string> GetMeasurementParameterStr(string pin, List<Parameter> parameters)
        {
            // Produces the same rows as the overload above, but takes the servo amp, its first
            // child's parameters and its own graph items from the edited devices rather than from
            // saved data. When no amp can be found, the result is an empty collection.
            ObservableCollection<string> measurementParameter = new ObservableCollection<string>();

            // 表示用製品Noを取得

            // PINがnullなら選択されているか、本来選択されているべきアンプを探す
            ServoAmp dispServoAmp = PanatermManager.Instance.EditDevices.Where(d => d.PIN == pin).FirstOrDefault();
            // The fallback applies when no device matches the PIN, including a null PIN. In that
            // case the first amp in device order that is selected itself, or that has a selected
            // child motor, is used.
            if (dispServoAmp == null)
            {
                List<ServoAmp> selectedServoAmps = new List<ServoAmp>();
                foreach (ServoAmp servoAmp in PanatermManager.Instance.EditDevices)
                {
                    // An amp is collected either when it is selected or, failing that, when any of
                    // its motors is selected. The Contains checks keep it from being added twice
                    // when several motors are selected.
                    if (servoAmp.IsSelected && (!selectedServoAmps.Contains(servoAmp)))
                    {
                        selectedServoAmps.Add(servoAmp);
                    }
                    else
                    {
                        foreach (Motor motor in servoAmp.Childs)
                        {
                            if (motor.IsSelected && (!selectedServoAmps.Contains(servoAmp)))
                            {
                                selectedServoAmps.Add(servoAmp);
                            }
                        }
                    }
                }

                // Device order decides which amp wins when more than one is selected.
                if (selectedServoAmps.Count > 0)
                {
                    dispServoAmp = selectedServoAmps[0];
                }
                else
                {
                    dispServoAmp = null;
                }
            }

            // Every row depends on the found amp, so nothing is added when none was found.
            if (dispServoAmp != null)
            {
                // 表示用トリガー組み合わせ名リスト取得
                List<string> displayTriggerCombinationNames = PanatermManager.Instance.TriggerCombinationList;
                // 表示用フィルタ名リスト取得
                List<string> displayTriggerFilterNames = PanatermManager.Instance.TriggerFilterList;


                // サンプリング（単位[ミリ秒(mass)]）
                double samplingCycleMillimassInInteger = NumericUnitConvertHelper.ConvertToMilliFromNano(this.BootParameter.SamplingCycle);
                double samplingTimeMilisecondInInteger = samplingCycleMillimassInInteger * this.GraphSamplingDataNum;

                measurementParameter.Add(string.Format(SampleProject.Properties.Resources.Sampling, samplingCycleMillimassInInteger, samplingTimeMilisecondInInteger.ToString("#.00")));


                // 計測項目
                measurementParameter.Add(SampleProject.Properties.Resources.MeasureItem);

                // フレームデータ計測対象項目
                List<StringBuilder> listFrameDatas = new List<StringBuilder>();
                listFrameDatas.Add(new StringBuilder(" "));
                int listFrameDataIndex = 0;

                List<WaveGraphicData.LightParameter> lightParameters = new List<WaveGraphicData.LightParameter>();
                // Only the first child motor's setting parameters are used, which needs the amp to
                // have at least one child.
                foreach (Parameter dp in dispServoAmp.Childs[0].SettingParameters)
                {
                    lightParameters.Add(new WaveGraphicData.LightParameter(dp));
                }

                // The product number, wrapped parameters and LinearAmpType all come from the found
                // amp and its first child.
                IEnumerable<string> selectedPresetMeasurementList =
                    GetSelectedPresetMeasurementList(
                        dispServoAmp.ProductNo,
                        lightParameters, dispServoAmp.Childs[0].LinearAmpType);
                foreach (string displayName in selectedPresetMeasurementList)
                {
                    if (listFrameDatas[listFrameDataIndex].Length + displayName.Length > 70)
                    {
                        ++listFrameDataIndex;
                        listFrameDatas.Add(new StringBuilder(" "));
                    }

                    listFrameDatas[listFrameDataIndex].Append(" " + displayName);
                }

                foreach (StringBuilder listFrameData in listFrameDatas)
                {
                    measurementParameter.Add(listFrameData.ToString());
                }


                // トリガ

                // 表示用トリガー組み合わせ名リストから対象のものを取得
                string displayTriggerCombinationName = displayTriggerCombinationNames[(byte)BootParameterForPolymorphism.TrgCombination];

                if ((byte)BootParameterForPolymorphism.TrgCombination == 0)
                {
                    // トリガー組み合わせ[なし]
                    measurementParameter.Add(SampleProject.Properties.Resources.Trigger + displayTriggerCombinationName);
                }
                else
                {
                    List<string> displayTriggerSlopeNames = GetDisplayTriggerSlopes();

                    // 上記以外
                    measurementParameter.Add(
                        SampleProject.Properties.Resources.Trigger + displayTriggerCombinationName
                        + "   "
                        + SampleProject.Properties.Resources.TriggerPosition + this.displayTriggerRatios[(byte)this.BootParameter.TrgPosition]
                        );

                    TriggerParameter triggerParam1 = BootParameterForPolymorphism.TriggerParameters[0];
                    TriggerParameter triggerParam2 = BootParameterForPolymorphism.TriggerParameters[1];

                    // Trigger items come from the amp's own WaveGraphItems list, not from the
                    // manager's database as in the data-based overload.
                    List<WaveGraphItem> allGraphItemList = dispServoAmp.WaveGraphItems;
                    WaveGraphItem useGraphItem1 = allGraphItemList.Where(x => x.Id == triggerParam1.TrgTarget).FirstOrDefault();
                    WaveGraphItem useGraphItem2 = allGraphItemList.Where(x => x.Id == triggerParam2.TrgTarget).FirstOrDefault();

                    measurementParameter.Add(
                        string.Format(
                            SampleProject.Properties.Resources.TriggerFive,
                            1,
                            useGraphItem1?.DisplayName,
                            this.GetTriggerLevelString(triggerParam1.TrgLevels, useGraphItem1),
                            displayTriggerSlopeNames[(byte)triggerParam1.TrgSlope],
                            displayTriggerFilterNames[(int)triggerParam1.Filter]
                        )
                    );
                    measurementParameter.Add(
                        string.Format(
                            SampleProject.Properties.Resources.TriggerFive,
                            2,
                            useGraphItem2?.DisplayName,
                            this.GetTriggerLevelString(triggerParam2.TrgLevels, useGraphItem2),
                            displayTriggerSlopeNames[(byte)triggerParam2.TrgSlope],
                            displayTriggerFilterNames[(int)triggerParam2.Filter]
                        )
                    );
                }
                // The averaging rows are appended only inside the found-amp branch, matching the
                // rest of this overload.
                measurementParameter.Add(SampleProject.Properties.Resources.DataAverage);
                measurementParameter.Add("  " + (this.TriggerAveraging ? SampleProject.Properties.Resources.Valid : SampleProject.Properties.Resources.MsgInvalid));
            }
            return measurementParameter;
        }

        /// <summary>ファイル読み書き用に計測チャネルを設定する</summary>
        public void SetMeasurementChannels(List<WaveGraphItem> channels)
        {
            // Every channel is reset to unused first, so slots this call does not fill keep no ids
            // from an earlier setting.
            this.MeasurementParameter.SetUnUsedToAllCh();

            //リストの構成上アナログを全て格納後にデジタルを格納していく
            List<WaveGraphItem> analog = channels.Where(x => !(x.Size == 1)).ToList();
            // Items whose Size is not 1 are analog. They fill Channels from slot 0 in list order,
            // so the caller must keep the analog count within the channel count.
            int index = 0;
            foreach (var ana in analog)
            {
                // The byte cast keeps only the low eight bits of the id, so ids stored here need
                // to be in 0 to 255.
                this.MeasurementParameter.Channels[index++] = (byte)ana.Id;
            }

            List<WaveGraphItem> digital = channels.Where(x => x.Size == 1).ToList();
            // When any digital items exist, one channel slot is given over to the digital package
            // before the bit types are written.
            if (digital.Count > 0)
            {
                this.MeasurementParameter.SetDigitalSignalUseToLastUnUsedCh();
                for (int j = 0; j < digital.Count; j++)
                {
                    // Digital ids fill DataType from index 0 in list order, so the list may hold
                    // at most DataType.Length digital items.
                    this.DigitalSignalPackageParameter.DataType[j] = (byte)digital[j].Id;
                }
            }

            //残りのデジタル信号は未使用にする
            for (int i = digital.Count; i < this.DigitalSignalPackageParameter.DataType.Length; i++)
            {
                // Slots past the digital items get the 0xFF initial value, so slots left over from
                // an earlier, longer list do not survive.
                this.DigitalSignalPackageParameter.DataType[i] = 0xFF; //初期値0xFF
            }
        }

        #endregion

        #region プライベートメソッド
        /// <summary>計測パラメータ初期化</summary>
        protected void InitMeasurementParameter(string productNo)
        {
            //ドライブA6である場合は４、A7以降である場合は８
            if (SeriesInfo.Instance.IsA6(productNo))
            {
                // The A6 check alone picks between 4 and 8 channels; any other product number gets
                // 8.
                this.MeasurementParameter = new WaveGraphicMeasurementParameter(ChNumA6);
            }
            else
            {
                this.MeasurementParameter = new WaveGraphicMeasurementParameter(ChNumA7);
            }
        }

        /// <summary>
        /// ブート用パラメータのトリガーレベルの数値を表示用文字列に変換する処理
        /// </summary>
        /// <param name="level">トリガーレベルの数値</param>
        /// <param name="graphItem">対象となるグラフアイテム</param>
        /// <returns>トリガーレベルの表示用文字列</returns>
        public string GetTriggerLevelString(int level, WaveGraphItem graphItem)
        {
            //ポインタが無ければそのままリターン
            if (graphItem == null)
            {
                // A missing item, for example when no item matched the trigger target id, gives
                // null rather than a number.
                return null;
            }

            string str = null;
            //トリガーレベルの入力種類が 0（数値）の場合
            if (graphItem.TriggerLevelInputType == 0)
            {
                // For numeric input, the raw level is multiplied by the item's Scaling, and the
                // number of decimals follows the precision reported for Scaling. For example,
                // level 150 with Scaling 0.1 reported at precision 1 gives "15.0".
                int value = DoubleValueUtility.GetPrecision(graphItem.Scaling);
                if (value > 0)
                {
                    str = ((level) * graphItem.Scaling).ToString("F" + value.ToString());
                }
                else
                {
                    // With no decimal precision, the scaled value is cast to int, which truncates
                    // toward zero. For example, level 7 with Scaling 2 gives "14".
                    str = ((int)((level) * graphItem.Scaling)).ToString();
                }
            }
            //トリガーレベルの入力種類が 1（ON/OFF）の場合
            else if (graphItem?.TriggerLevelInputType == 1)
            {
                // Any nonzero level reads as ON, not only 1.
                str = level == 0 ? "OFF" : "ON";
            }
            //トリガーレベルの入力種類が 2（Low/High）の場合
            else if (graphItem?.TriggerLevelInputType == 2)
            {
                // Any nonzero level reads as High in the same way.
                str = level == 0 ? "Low" : "High";
            }

            // An input type other than 0, 1 or 2 falls through and returns null.
            return str;
        }

        /// <summary>
        /// リストビュー計測項目表示用文字列リスト取得
        /// </summary>
        /// <param name="ampProductNo">アンププロダクト番号（ファイル名）</param>
        /// <param name="settingParameters">ライトパラメータリスト</param>
        /// <param name="motorType">モータータイプ</param>
        /// <returns>リストビュー計測項目表示用文字列リスト</returns>
        public ObservableCollection<string> GetSelectedPresetMeasurementList(string ampProductNo, List<WaveGraphicData.LightParameter> settingParameters, Motor.MotorType motorType)
        {
            // One numbered entry is produced per used analog channel and per used digital bit, in
            // channel order. A digital channel expands in place into its bits.
            ObservableCollection<string> selectedPresetMeasurementList = new ObservableCollection<string>();

            // アナログデータがリストの先頭から利用されるので、計測チャンネル数にアナログデータを計測するチャンネル以外を表示しないためカウントは分岐外で行う
            int analogIndex = 1;
            // データ計測対象選択状況に基づくアナログの表示用文字列取得処理
            string waveGraphItemName = string.Empty;
            // The loop covers every slot of the board's capacity, skipping unused ones. The
            // counter is not tied to the slot index, so the numbering stays continuous across
            // gaps.
            for (int channel = 0; channel < this.MeasurementParameter.ChNum; channel++)
            {
                // CH n
                if (this.MeasurementParameter.IsUsed(channel))
                {
                    // A digital channel does not map to one item; instead, every used slot of the
                    // digital package becomes its own entry.
                    if (this.MeasurementParameter.IsDigitalCh(channel))
                    {
                        for (int i = 0; i < this.DigitalSignalPackageParameter.DataType.Length; i++)
                        {
                            if (this.DigitalSignalPackageParameter.IsUsed(i))
                            {
                                waveGraphItemName = PanatermManager.Instance.GetWaveGraphicMeasurementItemName(
                                    ampProductNo, this.DigitalSignalPackageParameter.DataType[i], settingParameters, motorType);

                                // Numbering continues across analog and digital items. For
                                // example, analog channels 0 and 1 followed by a digital channel
                                // with two used bits give "1:…", "2:…", "3:…" and "4:…".
                                selectedPresetMeasurementList.Add(string.Format("{0}:{1}", analogIndex, waveGraphItemName));
                                analogIndex++;
                            }
                        }
                    }
                    else
                    {
                        // An analog channel resolves its stored item id through the manager into a
                        // display name.
                        waveGraphItemName = PanatermManager.Instance.GetWaveGraphicMeasurementItemName(
                            ampProductNo, this.MeasurementParameter.Channels[channel], settingParameters, motorType);

                        selectedPresetMeasurementList.Add(string.Format("{0}:{1}", analogIndex, waveGraphItemName));
                        analogIndex++;
                    }
                }
            }

            return selectedPresetMeasurementList;
        }
    }
    #endregion

    /// <summary>
    /// 波形種類情報
    /// 100番台はアナログ入力、200番台はDB管理、300番台はフィードバック・観測・推定外乱等、400番台はサーボ制御ブロック出力、500番台はフィルタ後波形という意味を含む
    /// 1000番帯はローカル管理、2000番帯は固定値
    /// </summary>
    public class WaveGraphItem
    {
        /// <summary>アナログ入力番号</summary>
        public const int AnalogInput = 254;

        /// <summary>フィルタ後値番号</summary>
        public const int FilterWave = 256;

        /// <summary>
        /// Joins the id and the name in Tag and in y-axis tags; GetYAxisId splits on it.
        /// </summary>
        private const string SeparatingString = "---";

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="entity">波形グラフデータベースエンティティ</param>
        public WaveGraphItem(WaveGraphItemEntity entity)
        {
            // The entity stores its flags as numbers, and only the value 1 becomes true; any other
            // value is false.
            this.Id = entity.Id;
            this.Name = entity.Name;
            this.Unit = entity.Unit;
            this.Size = entity.Size;
            this.TriggerLevelInputType = entity.TriggerLevelInputType;
            this.Scaling = entity.Scaling;
            this.CanSmoothing = entity.CanSmoothing == 1;
            this.CanFiltering = entity.CanFiltering == 1;
            this.ParameterId = entity.ParameterId;
            this.IsInput = entity.IsInput == 1;
            this.IsMaker = entity.IsMaker == 1;
            this.IsInternalUse = entity.IsInternalUse == 1;
            this.Detail = entity.Detail;
        }

        /// <summary>
        /// コピーコンストラクタ
        /// </summary>
        /// <param name="src">コピー元</param>
        public WaveGraphItem(WaveGraphItem src)
        {
            // Every field is copied from the source, including the getter-only IsMaker.
            this.Id = src.Id;
            this.Name = src.Name;
            this.Unit = src.Unit;
            this.Size = src.Size;
            this.TriggerLevelInputType = src.TriggerLevelInputType;
            this.Scaling = src.Scaling;
            this.CanSmoothing = src.CanSmoothing;
            this.CanFiltering = src.CanFiltering;
            this.ParameterId = src.ParameterId;
            this.IsInput = src.IsInput;
            this.IsMaker = src.IsMaker;
            this.IsInternalUse = src.IsInternalUse;
            this.Detail = src.Detail;
        }
        #region プロパティ
        /// <summary>波形種類情報.id</summary>
        public int Id { get; set; }

        /// <summary>波形種類情報.表示名</summary>
        public string DisplayName
        {
            get
            {
                // A ParameterId of -1 appends the unit in brackets. For example, Name "Speed" with
                // Unit "r/min" shows "Speed[r/min]"; otherwise the bare name is shown.
                if (this.ParameterId == -1)
                {
                    return this.Name + "[" + this.Unit + "]";
                }
                else
                {
                    return this.Name;
                }
            }
        }

        /// <summary>Tagプロパティ 値は Id---DisplayName</summary>
        public string Tag
        {
            get
            {
                // Id 12 with display name "Speed[r/min]" gives "12---Speed[r/min]".
                return this.Id + SeparatingString + this.DisplayName;
            }
        }

        /// <summary>波形種類情報.名称</summary>
        public string Name { get; set; }

        /// <summary>波形種類情報.単位</summary>
        public string Unit { get; set; }

        /// <summary>波形種類情報.サイズ</summary>
        public int Size { get; set; }

        /// <summary>波形種類情報.トリガレベル入力種類 0:アナログ値 1:0 or 1 2:Low or High</summary>
        public int TriggerLevelInputType { get; set; }

        /// <summary>波形種類情報.スケーリング</summary>
        public double Scaling { get; set; }

        /// <summary>波形種類情報.平滑化可否</summary>
        public bool CanSmoothing { get; set; }

        /// <summary>波形種類情報.フィルタ可否</summary>
        public bool CanFiltering { get; set; }

        /// <summary>波形種類情報.パラメータID フィードバック情報のときは-1</summary>
        public int ParameterId { get; set; }

        /// <summary>波形種類情報.外部指令入力可否//true 入力</summary>
        public bool IsInput { get; set; }

        /// <summary>デジタル信号かどうか</summary>
        public bool IsDigital
        {
            get
            {
                // Size 1 marks a digital signal, which is the same test SetMeasurementChannels
                // uses to split analog items from digital ones.
                return this.Size == 1;
            }
        }

        /// <summary>波形種類情報.メーカー用項目かどうか</summary>
        public bool IsMaker { get; }

        /// <summary>波形種類情報.内部使用  使用しない場合:false</summary>
        public bool IsInternalUse { get; set; }

        /// <summary>波形種類情報.詳細</summary>
        public string Detail { get; set; }

        #endregion

        #region メソッド
        /// <summary>YAxisTag 値は GraphId---displayName</summary>
        public static string GetYAxisTag(int graphId, string displayName)
        {
            // Builds the same id, separator and name shape as Tag, but takes a graph id and a
            // caller-supplied name.
            return graphId + SeparatingString + displayName;
        }

        /// <summary>YAxisTagからIdを取り出す GraphId---displayNameとなっているのを分割する</summary>
        public static string GetYAxisId(string yAxisTag)
        {
            // Empty pieces are dropped, and only an exact two-piece result yields the id.
            // "3---Speed" returns "3". A name that itself contains "---" gives three pieces, and a
            // tag with no separator gives one piece; both return the whole tag unchanged.
            var ret = yAxisTag.Split(new string[] { SeparatingString }, StringSplitOptions.RemoveEmptyEntries);
            if (ret.Length == 2)
            {
                return ret[0];
            }
            else
            {
                return yAxisTag;
            }
        }
        #endregion
    }
}
