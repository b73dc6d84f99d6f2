/*
 * Base class for pages that show the selected amp: each Shown looks up the first edit device
 * flagged IsSelected and exposes it with change notification, along with a bindable left column
 * width.
 */
using System.Linq;
using System.Windows;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;

namespace SampleProject.ViewModel.Pages
{
    /// <summary>
    /// 選択中のアンプを表示するページのViewModelの基底 (アナログ入力・ブロックエディタ・通信設定・アラーム設定)
    /// </summary>
    public abstract class SelectedAmpPageVmBase : PageVmBase
    {
        /// <summary>
        /// Auto lets the left column size to its content until a width is assigned.
        /// </summary>
        private GridLength gridColWidthLeft = GridLength.Auto;
        private ServoAmp selectedAmp;

        /// <summary>
        /// 左列の幅
        /// </summary>
        public GridLength GridColWidthLeft
        {
            get { return this.gridColWidthLeft; }
            set
            {
                this.gridColWidthLeft = value;
                this.OnPropertyChanged(() => this.GridColWidthLeft);
            }
        }

        /// <summary>
        /// 選択中のアンプ
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get { return this.selectedAmp; }
            private set
            {
                this.selectedAmp = value;
                this.OnPropertyChanged(() => this.SelectedAmp);
            }
        }

        /// <summary>
        /// 表示時に選択中のアンプを読み直す
        /// </summary>
        public override void Shown()
        {
            // The selection is read again on every show, so a choice made elsewhere appears when
            // the page returns; it is null when no device is selected.
            this.SelectedAmp = PanatermManager.Instance.EditDevices.FirstOrDefault(x => x.IsSelected);
        }
    }
}
