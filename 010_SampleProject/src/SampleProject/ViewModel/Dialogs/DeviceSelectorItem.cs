/*
 * One row in a list of found amps. It exposes the amp's display name and in-use flag, and treats a
 * null device as the no-amp entry with an empty name and false. It also carries selection and
 * enabled flags that notify bindings when set.
 */
namespace SampleProject.ViewModel.Dialogs
{
    using SampleProject.Model.Device;
    using SampleProject.ViewModel.AmpConnect;

    /// <summary>見つかったアンプを選ぶ一覧の1項目</summary>
    public class DeviceSelectorItem : ViewModelBase
    {
        private bool isSelected;
        /// <summary>
        /// Rows start enabled and unselected until a caller changes them.
        /// </summary>
        private bool isEnabled = true;

        /// <param name="device">アンプ（「アンプなし」の項目は null）</param>
        /// <param name="type">項目の種類</param>
        public DeviceSelectorItem(ServoAmp device, StyleType type)
        {
            this.Device = device;
            this.Type = type;
        }

        /// <summary>アンプ</summary>
        public ServoAmp Device { get; }

        /// <summary>項目の種類</summary>
        public StyleType Type { get; }

        /// <summary>表示名</summary>
        public string DisplayName => this.Device?.DisplayName ?? string.Empty;

        /// <summary>他で使われていて選べないアンプか</summary>
        public bool IsCompetition => this.Device?.IsCompetition ?? false;

        /// <summary>選ばれているか</summary>
        public bool IsSelected
        {
            get { return this.isSelected; }
            set { this.isSelected = value; this.OnPropertyChanged(() => this.IsSelected); }
        }

        /// <summary>選べるか</summary>
        public bool IsEnabled
        {
            get { return this.isEnabled; }
            set { this.isEnabled = value; this.OnPropertyChanged(() => this.IsEnabled); }
        }
    }
}
