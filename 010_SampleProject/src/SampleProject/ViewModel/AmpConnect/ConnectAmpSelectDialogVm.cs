/*
 * Lists the found amps whose product number matches the offline amp to connect, and lets the user
 * pick one. The selection starts at the first match, or at an item with a null device when nothing
 * matches. OK and Cancel both close the dialog. DialogResult is set before closing and tells the
 * caller which of the two was used.
 */
using System.Collections.ObjectModel;
using System.Linq;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.AmpConnect
{
    /// <summary>
    /// 接続アンプ選択ダイアログのViewModel
    /// ※見つかったアンプのうち、接続するアンプと品番が一致するものから選ぶ
    /// </summary>
    public class ConnectAmpSelectDialogVm : DialogVmBase
    {
        private DeviceSelectorItem selectedAmp;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="connectAmp">接続するアンプ(オフラインで編集中のもの)</param>
        public ConnectAmpSelectDialogVm(ServoAmp connectAmp)
        {
            this.ConnectAmp = connectAmp;
            // connectAmp is dereferenced for every found device, so it must not be null; found
            // devices with another product number never appear.
            foreach (var device in PanatermManager.Instance.FoundDevices.Where(x => x.ProductNo == connectAmp.ProductNo))
            {
                this.Items.Add(new DeviceSelectorItem(device, StyleType.Device));
            }

            // 一致するアンプがなければ、選択はアンプなしとなる
            this.selectedAmp = this.Items.FirstOrDefault() ?? new DeviceSelectorItem(null, StyleType.Device);
            this.OkCommand = new DelegateCommand(this.ExecuteOkCommand);
            this.CancelCommand = new DelegateCommand(this.ExecuteCancelCommand);
        }

        /// <summary>
        /// 接続するアンプ
        /// </summary>
        public ServoAmp ConnectAmp { get; }

        /// <summary>
        /// 選択肢
        /// </summary>
        public ObservableCollection<DeviceSelectorItem> Items { get; } = new ObservableCollection<DeviceSelectorItem>();

        /// <summary>
        /// 選択中のアンプ
        /// </summary>
        public DeviceSelectorItem SelectedAmp
        {
            get { return this.selectedAmp; }
            set
            {
                // Only this property changes; the IsSelected flags of the items are not touched
                // here.
                this.selectedAmp = value;
                this.OnPropertyChanged(() => this.SelectedAmp);
            }
        }

        /// <summary>
        /// OKで閉じたか
        /// </summary>
        public bool DialogResult { get; private set; }

        public DelegateCommand OkCommand { get; private set; }

        public DelegateCommand CancelCommand { get; private set; }

        private void ExecuteOkCommand()
        {
            // Set before closing so the caller can read it once the window is gone; Cancel stores
            // false the same way.
            this.DialogResult = true;
            this.CloseDialogWindow(this);
        }

        private void ExecuteCancelCommand()
        {
            this.DialogResult = false;
            this.CloseDialogWindow(this);
        }
    }
}
