/*
 * Represents one line a graph tab can show: one measurement item of one measurement data set, with
 * its visibility, thickness and color. The view binds to these values. Changes to visibility and
 * thickness also raise events for subscribers, while a color change only notifies bindings.
 */
using System;
using System.Windows.Media;
using SampleProject.Model.Device;
using SampleProject.Model.WaveGraphic;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// グラフの表示対象1つ分(測定データの1項目: 表示するか、太線か、線の色)
    /// </summary>
    public class GraphTargetMeasureData : ViewModelBase
    {
        private bool isVisible;
        private bool isBold;
        private Color lineColor;

        public GraphTargetMeasureData(WaveGraphicData waveGraphicData, ushort code, string itemName, Color lineColor, bool isDigital)
        {
            WaveGraphicData = waveGraphicData;
            Code = code;
            ItemName = itemName;
            // DataName is copied once from the data's display name; call UpdateDataName after that
            // name changes.
            DataName = waveGraphicData?.DisplayName;
            this.lineColor = lineColor;
            IsDigital = isDigital;
        }

        /// <summary>表示/非表示を切り替えた時に発生するイベント</summary>
        public event EventHandler<ParameterArgs> ReceiveLineVisibleEventHander;

        /// <summary>太線/細線を切り替えた時に発生するイベント</summary>
        public event EventHandler<ParameterArgs> ReceiveLineBoldEventHander;

        /// <summary>測定データ</summary>
        public WaveGraphicData WaveGraphicData { get; set; }

        /// <summary>測定項目コード</summary>
        public ushort Code { get; set; }

        /// <summary>測定項目名</summary>
        public string ItemName { get; set; }

        /// <summary>データ名</summary>
        public string DataName { get; set; }

        /// <summary>デジタル項目か</summary>
        public bool IsDigital { get; }

        /// <summary>アンプから取得した最新のデータか</summary>
        public bool IsLatestAmpData { get; set; }

        /// <summary>線を消した時のY軸の表示範囲</summary>
        public WaveGraphicMeasurementGraphItem.AxisRangeInfo YValueBackUp { get; set; }

        /// <summary>表示するか(変わるとReceiveLineVisibleEventHander)</summary>
        public bool IsVisible
        {
            get => isVisible;
            set
            {
                // Setting the same value returns early, so neither the notification nor the event
                // fires for a repeated value.
                if (isVisible == value)
                {
                    return;
                }

                isVisible = value;
                OnPropertyChanged(() => IsVisible);
                // The event is raised after the field and the binding are updated, so handlers
                // read the new IsVisible. ParameterArgs is created empty here, so a handler
                // identifies the item through the sender.
                ReceiveLineVisibleEventHander?.Invoke(this, new ParameterArgs());
            }
        }

        /// <summary>太線で表示するか(変わるとReceiveLineBoldEventHander)</summary>
        public bool IsBold
        {
            get => isBold;
            set
            {
                if (isBold == value)
                {
                    return;
                }

                isBold = value;
                OnPropertyChanged(() => IsBold);
                ReceiveLineBoldEventHander?.Invoke(this, new ParameterArgs());
            }
        }

        /// <summary>線の色</summary>
        public Color LineColor
        {
            get => lineColor;
            set
            {
                // Unlike IsVisible and IsBold, this setter has no equality check and raises no
                // event, so a color change reaches only bindings.
                lineColor = value;
                OnPropertyChanged(() => LineColor);
            }
        }

        /// <summary>データ名を測定データの表示名に合わせる</summary>
        public virtual void UpdateDataName()
        {
            // This method is virtual, so derived types can override it; a null data set gives a
            // null name.
            DataName = WaveGraphicData?.DisplayName;
        }
    }
}
