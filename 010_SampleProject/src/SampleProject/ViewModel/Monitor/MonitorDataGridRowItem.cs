using System.Collections.ObjectModel;
using SampleProject.Types.Enums;

namespace SampleProject.ViewModel.Monitor
{
    /// <summary>
    /// 表形式モニタの1行(1項目)。列はアンプごとの値。
    /// </summary>
    public class MonitorDataGridRowItem : ViewModelBase
    {
        private string itemDisplayName;

        /// <summary>
        /// Gets or sets 行の項目(見出し)
        /// </summary>
        public MonitorItem RowTypeData { get; set; }

        /// <summary>
        /// Gets アンプごとの値(TargetAmpsと同じ並び)
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItems { get; } = new ObservableCollection<MonitorItem>();

        /// <summary>
        /// Gets or sets 行の表示名
        /// </summary>
        public string ItemDisplayName
        {
            get
            {
                return this.itemDisplayName;
            }

            set
            {
                this.itemDisplayName = value;
                this.OnPropertyChanged(() => this.ItemDisplayName);
            }
        }

        /// <summary>
        /// 信号名の表示種類(名称/記号)を切り替える
        /// </summary>
        /// <param name="type">表示種類</param>
        public void ChangeSingalLabelMode(SignalLabelType type)
        {
            if (this.RowTypeData == null)
            {
                return;
            }

            this.RowTypeData.UseSignalNickName = type;

            // Analog inputs and physical signals always show their name, as when the row is made.
            switch (this.RowTypeData.Type)
            {
                case MonitorItemType.AnalogInput:
                case MonitorItemType.PhysicalInputSignalX4:
                case MonitorItemType.PhysicalOutputSignalX4:
                case MonitorItemType.PhysicalInputSignalX3:
                case MonitorItemType.PhysicalOutputSignalX3:
                    this.ItemDisplayName = this.RowTypeData.Name;
                    break;
                default:
                    this.ItemDisplayName = this.RowTypeData.DisplayName;
                    break;
            }
        }
    }
}
