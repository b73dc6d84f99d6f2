/*
 * Represents one waveform record (from a servo amplifier, from a file, or from another source) as
 * a map from channel number to sample lists. It also keeps a snapshot of parameters and a
 * WaveGraphicParameter built from the product ID. The constructor decides which name field is
 * filled and which history index is kept. The derived properties build status-bar text, a line tag
 * for plotting, and a measurement time corrected by the trigger offset. SettingStabilizationTime
 * reads DataList and the digital package parameter from an instance of this class.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using SolveRex.ViewModel;
using SampleProject.Model.Logs;
using SampleProject.Utility;
using SampleProject.ViewModel.Alarm;
using SampleProject.ViewModel.WaveGraphic;
using _E = SampleProject.Properties.Resources;
using SampleProject.Types.Enums;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// 波形グラフ測定データ
    /// </summary>
    public class WaveGraphicData : ViewModelBase
    {
        /// <summary>
        /// データ種別
        /// </summary>
        public enum DataType : byte
        {
            /// <summary>
            /// 測定データ
            /// </summary>
            Measurement = 0,

            /// <summary>
            /// ファイルからのデータ
            /// </summary>
            File,

            /// <summary>
            /// その他
            /// </summary>
            Other,

            /// <summary>
            /// 解析シミュレーションを行った結果データ
            /// </summary>
            Simulation,

            FrequencyChara,

            FREQUENCY_CHARACTERISTICS_AXIS,

            GainSynthesisByA7Tuning,

            MonitorSignal,
        }

        /// <summary>
        /// 測定パラメータ
        /// </summary>
        public class LightParameter
        {
            /// <summary>
            /// コンストラクタ
            /// </summary>
            /// <param name="parameter"></param>
            public LightParameter(ParameterSettings.Parameter parameter)
            {
                // Copies the parameter's values, including Value, InputType and DisplayValue.
                // IsDummyData is always false for data built from a ParameterSettings.Parameter.
                this.Id = parameter.Id;
                this.Assrotment = parameter.Assrotment;
                this.No = parameter.No;
                this.Unit = parameter.Unit;
                this.Name = parameter.Name;
                this.Value = parameter.Value;
                this.InputType = parameter.InputType;
                this.DisplayValue = parameter.DisplayValue;
                this.IsDummyData = false;
                this.IsEnableSave = parameter.IsEnableSave;
            }

            /// <summary>
            /// コンストラクタ
            /// </summary>
            /// <param name="id">ID</param>
            /// <param name="assortment">クラス</param>
            /// <param name="no">番号</param>
            /// <param name="unit">単位</param>
            /// <param name="name">パラメータ名</param>
            /// <param name="isDummyData">読み込まれたデータがダミーデータか判定する</param>
            /// <param name="isEnableSave">ファイルへの保存を有効にするか</param>
            public LightParameter(int id, int assortment, int no, string unit, string name, bool isDummyData, bool isEnableSave = true)
            {
                // This overload leaves Value at 0, DisplayValue null and InputType at its default,
                // because only identification fields, name and unit are passed in.
                this.Id = id;
                this.Assrotment = assortment;
                this.No = no;
                this.Unit = unit;
                this.Name = name;
                this.IsDummyData = isDummyData;
                this.IsEnableSave = isEnableSave;
            }

            /// <summary>
            /// コピーコンストラクタ
            /// </summary>
            /// <param name="parameter">ライトパラメータ</param>
            public LightParameter(LightParameter parameter)
            {
                // A field-by-field copy. IsDummyData has no setter, so it can only be carried over
                // through a constructor such as this one.
                this.Id = parameter.Id;
                this.Assrotment = parameter.Assrotment;
                this.No = parameter.No;
                this.Unit = parameter.Unit;
                this.Name = parameter.Name;
                this.Value = parameter.Value;
                this.InputType = parameter.InputType;
                this.DisplayValue = parameter.DisplayValue;
                this.IsDummyData = parameter.IsDummyData;
                this.IsEnableSave = parameter.IsEnableSave;
            }
            /// <summary>ID</summary>
            public int Id { get; set; }
            /// <summary>クラス</summary>
            public int Assrotment { get; set; }
            /// <summary>番号</summary>
            public int No { get; set; }
            /// <summary>名称</summary>
            public string Name { get; set; }
            /// <summary>単位</summary>
            public string Unit { get; set; }
            /// <summary>パラメータ設定値（生パラメータ値）</summary>
            public long Value { get; set; }
            /// <summary>パラメータの入力形式</summary>
            public Types.Enums.InputTypes InputType { get; set; }
            /// <summary>表示値</summary>
            public string DisplayValue { get; set; }
            /// <summary>読み込まれたデータがダミーデータか判定する</summary>
            public bool IsDummyData { get; }
            /// <summary>ファイルへの保存を有効にするか</summary>
            public bool IsEnableSave { get; set; }
        }


        /// <summary>
        /// 波形グラフの測定データリスト　Key:ChNo Value:データリスト
        /// </summary>
        public Dictionary<ushort, List<WaveGraphicMeasurementGraphItem.MeasurementData>> DataList { get; set; } = new Dictionary<ushort, List<WaveGraphicMeasurementGraphItem.MeasurementData>>();

        /// <summary>
        /// 波形グラフのパラメータリスト
        /// </summary>
        public List<LightParameter> Parameters { get; set; } = new List<LightParameter>();

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="type">データ種別</param>
        /// <param name="index">インデックス番号（サーボアンプからの取得時のみ，他1）</param>
        /// <param name="ampOrFileName">サーボアンプ名/ファイル名</param>
        /// <param name="time">測定日時</param>
        /// <param name="timeStamp">測定時刻</param>
        /// <param name="productId">製品ID</param>
        /// <param name="sequenceNo">製品製造No.</param>
        public WaveGraphicData(DataType type, int index, string ampOrFileName, DateTime time, ulong timeStamp, string productId, int sequenceNo = 0)
        {
            // The history index is kept only for Measurement data and every other type gets 1. As
            // a result, only measurement data can have Index 0 and count as IsLastest.
            this.Index = type == DataType.Measurement ? index : 1;

            this.Type = type;
            // File data stores the name as FileName and leaves AmpName null, and every other type
            // does the reverse. DisplayName and LineTag rely on this split.
            if (this.Type == DataType.File)
            {
                this.FileName = ampOrFileName;
            }
            else
            {
                this.AmpName = ampOrFileName;
            }

            this.AmpProductId = productId;
            this.AmpSequenceNo = sequenceNo;
            // Sets both MeasurementTime and the text stamp that LineTag uses.
            this.SetMeasurementTime(time);
            this.IsSaved = false;

            this.TimeStamp = timeStamp;

            this.WaveGraphicParameter = new WaveGraphicParameter(productId);
        }

        /// <summary>データ種別</summary>
        public DataType Type { get; set; }

        /// <summary>製品ID</summary>
        public string AmpProductId { get; set; }

        /// <summary>製品製造No.</summary>
        public int AmpSequenceNo { get; set; }

        /// <summary>サーボアンプ名称</summary>
        public string AmpName { get; set; }

        /// <summary>保存ファイル名</summary>
        public string FileName { get; set; }

        /// <summary>同一ファイル名の回数</summary>
        public int SameFileCount { get; set; }

        /// <summary>測定日時</summary>
        public DateTime MeasurementTime { get; set; }

        /// <summary>パラメータ測定日時 ファイル読込時,測定時用</summary>
        public string MeasurementTimeStr { get; set; }

        /// <summary>回転防止が有効状態であるか</summary>
        public bool IsProtected { get; set; }

        /// <summary>結果保存が保存状態であるか</summary>
        public bool IsSaved { get; set; }

        /// <summary>インデックス番号 0:最新の履歴</summary>
        public int Index { get; set; }

        /// <summary>波形グラフパラメータ</summary>
        public WaveGraphicParameter WaveGraphicParameter { get; set; }

        /// <summary>
        /// ステータスバーに表示する文言
        /// </summary>
        public string DisplayName
        {
            get
            {
                // File data shows its file name. Index 0 uses the RegParam format with the
                // amplifier name, and any other index uses the MeasurementHistory format with the
                // name, the index and the measurement time formatted with TimeUnitFormats.MS.
                if (this.Type == DataType.File)
                {
                    return this.FileName;
                }
                else if (this.Index == 0)
                {
                    return string.Format(_E.RegParam, this.AmpName);
                }
                else
                {
                    return string.Format(_E.MeasurementHistory, this.AmpName, this.Index, DateTimeHelper.GetDateTimeFormat(this.MeasurementTime, TimeUnitFormats.MS));
                }
            }
        }

        /// <summary>
        /// グラフ線識別文字
        /// </summary>
        public string LineTag
        {
            get
            {
                // File data combines the time stamp, file name and SameFileCount, so two loads of
                // the same file with the same stamp differ only by that count. Other data combine
                // the sequence number and the time stamp.
                if (this.Type == DataType.File)
                {
                    return $"{this.MeasurementTimeStr}_{this.FileName}_{this.SameFileCount}";
                }
                else
                {
                    return $"{this.AmpSequenceNo}_{this.MeasurementTimeStr}";
                }
            }
        }

        /// <summary>
        /// サーボアンプからの最新取得データ
        /// </summary>
        public bool IsLastest => this.Index == 0;

        /// <summary>
        /// 測定時刻
        /// </summary>
        public ulong TimeStamp { get; set; }

        /// <summary>
        /// 測定時刻
        /// </summary>
        public virtual ulong AmpMeasurementTime
        {
            // A TimeStamp of 0 returns 0. Otherwise the offset is rounded up before subtracting,
            // so TimeStamp 100000 with an offset of 31250.5 gives 68749.
            get
            {
                // トリガ測定の場合はトリガオフセット分を差し引く
                return TimeStamp != 0 ? TimeStamp - (ulong)Math.Ceiling(this.TriggerOffset) : 0;
            }
        }

        /// <summary>
        /// グラフ表示用の調整する必要のあるトリガオフセット
        /// </summary>
        public virtual double TriggerOffset
        {
            get
            {
                // The offset applies only when a trigger combination is set. It is SamplingCycle ×
                // (samples in the first DataList channel − 1) × the numeric value of TrgPosition ÷
                // 8, so SamplingCycle 125, 1001 samples and a value of 2 give 125 × 1000 × 2 / 8 =
                // 31250. At least one channel must be present in DataList when this runs.
                if (this.WaveGraphicParameter.BootParameter.TrgCombination != TriggerCombination.No)
                {
                    return (double)this.WaveGraphicParameter.BootParameter.SamplingCycle * (DataList.Values.FirstOrDefault().Count - 1) * (byte)this.WaveGraphicParameter.BootParameter.TrgPosition / 8d;
                }
                return 0;
            }
        }

        /// <summary>
        /// ファイルの書き込み処理でのポリモーフィズム用プロパティ
        /// </summary>
        public virtual WaveGraphicParameter WaveGraphicParameterForPolymorphism => WaveGraphicParameter;

        /// <summary>
        /// デジタルの項目線識別文字
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public string GetDigitalDataLineTag(int id)
        {
            // Appends the item id to LineTag, giving each digital signal line its own tag within
            // the same record.
            return this.LineTag + "_" + id.ToString();
        }

        /// <summary>
        /// 測定時間を設定する
        /// </summary>
        /// <param name="measurementTime">測定時間</param>
        public void SetMeasurementTime(DateTime measurementTime)
        {
            // Rebuilding the DateTime from Ticks keeps the same tick value but gives
            // DateTimeKind.Unspecified. The string is the 17-digit stamp, from year to
            // millisecond, that LineTag uses.
            this.MeasurementTime = new DateTime(measurementTime.Ticks);
            this.MeasurementTimeStr = this.MeasurementTime.ToString("yyyyMMddHHmmssfff");
        }

        /// <summary>
        /// 削除対象アンプの削除が選択されたため、対象データを更新する
        /// </summary>
        /// <param name="ampName">アンプ名</param>
        public void UpdateForDeleteAmp(string ampName)
        {
            // Only the amplifier name changes; FileName, Index and the sample data are left as
            // they are.
            this.AmpName = ampName;
        }
    }
}
