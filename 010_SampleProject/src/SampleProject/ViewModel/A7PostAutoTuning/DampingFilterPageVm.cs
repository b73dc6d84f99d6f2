/*
 * View model of the damping filter page, holding the vibration frequency and a right-column width
 * for binding. The frequency 5000 serves as the not-detected marker, so IsDetect is computed by
 * comparing against it and is notified together with Frequency.
 */
using System.Windows;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.A7PostAutoTuning
{
    /// <summary>
    /// 制振フィルタページのViewModel
    /// ※振動周波数は上位ページがオートチューニングのモニタ値から設定する
    /// </summary>
    public class DampingFilterPageVm : PageVmBase
    {
        // 振動を検出していない時の周波数
        private const int NotDetectedFrequency = 5000;

        private readonly PageVmBase parentPageVm;
        /// <summary>
        /// Starts at the marker, so IsDetect is false until a different frequency is set.
        /// </summary>
        private int frequency = NotDetectedFrequency;
        private GridLength gridColWidthRight = GridLength.Auto;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="parentPageVm">上位ページのViewModel</param>
        public DampingFilterPageVm(PageVmBase parentPageVm)
        {
            this.parentPageVm = parentPageVm;
        }

        /// <summary>
        /// 振動を検出しているか
        /// </summary>
        public bool IsDetect => this.Frequency != NotDetectedFrequency;

        /// <summary>
        /// 振動周波数[Hz]
        /// </summary>
        public int Frequency
        {
            get { return this.frequency; }
            set
            {
                // Equal values raise no notices. Example: setting 1200 and then 5000 notifies
                // Frequency and IsDetect twice, with IsDetect going true and then false.
                if (this.frequency != value)
                {
                    this.frequency = value;
                    this.OnPropertyChanged(() => this.Frequency);
                    this.OnPropertyChanged(() => this.IsDetect);
                }
            }
        }

        /// <summary>
        /// 右列の幅
        /// </summary>
        public GridLength GridColWidthRight
        {
            get { return this.gridColWidthRight; }
            set
            {
                this.gridColWidthRight = value;
                // Unlike Frequency, this setter notifies even when the width is unchanged.
                this.OnPropertyChanged(() => this.GridColWidthRight);
            }
        }
    }
}
