/*
 * View model of the load-fluctuation-suppression page of post auto tuning. It exposes five
 * estimated quantities and a left-column width as bindable properties: inertia ratio, torque
 * command add value, positive and negative torque compensation, and viscous friction. Each setter
 * stores the value and raises a change notice every time, even when the value is unchanged. The
 * class holds no logic of its own; the parent reference and the command back to the standard page
 * are plain settable properties filled from outside.
 */
using System.Windows;
using SolveRex.ViewModel;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.A7PostAutoTuning
{
    /// <summary>
    /// ポストオートチューニング(負荷変動抑制)ページのViewModel
    /// ※推定値は上位ページがオートチューニングのモニタ値から設定する
    /// </summary>
    public class LoadFluctuationSuppressionPageVm : PageVmBase
    {
        /// <summary>
        /// Auto sizes the left column to its content until a width is set.
        /// </summary>
        private GridLength gridColWidthLeft = GridLength.Auto;
        /// <summary>
        /// All five estimates start at 0.0, so the view shows zeros until values are assigned.
        /// </summary>
        private double estimateInertiaRatio;
        private double estimateTorqueCommandAddValue;
        private double estimatePlusTorqueCompensation;
        private double estimateMinusTorqueCompensation;
        private double estimateViscousFriction;

        /// <summary>
        /// 上位ページのViewModelへの参照
        /// </summary>
        public PageVmBase ParentPageVm { get; set; }

        /// <summary>
        /// 標準ページへ戻るコマンド
        /// </summary>
        public DelegateCommand StandardCommand { get; set; }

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
        /// 推定慣性比
        /// </summary>
        public double EstimateInertiaRatio
        {
            get { return this.estimateInertiaRatio; }
            set
            {
                // There is no equality check, so assigning the same value still notifies bindings,
                // unlike the Frequency setter of DampingFilterPageVm.
                this.estimateInertiaRatio = value;
                this.OnPropertyChanged(() => this.EstimateInertiaRatio);
            }
        }

        /// <summary>
        /// 推定トルク指令加算値
        /// </summary>
        public double EstimateTorqueCommandAddValue
        {
            get { return this.estimateTorqueCommandAddValue; }
            set
            {
                // Estimates are plain doubles with no range check; any value, including a negative
                // one or NaN, is stored and shown as given.
                this.estimateTorqueCommandAddValue = value;
                this.OnPropertyChanged(() => this.EstimateTorqueCommandAddValue);
            }
        }

        /// <summary>
        /// 推定正方向トルク補償値
        /// </summary>
        public double EstimatePlusTorqueCompensation
        {
            get { return this.estimatePlusTorqueCompensation; }
            set
            {
                this.estimatePlusTorqueCompensation = value;
                this.OnPropertyChanged(() => this.EstimatePlusTorqueCompensation);
            }
        }

        /// <summary>
        /// 推定負方向トルク補償値
        /// </summary>
        public double EstimateMinusTorqueCompensation
        {
            get { return this.estimateMinusTorqueCompensation; }
            set
            {
                this.estimateMinusTorqueCompensation = value;
                this.OnPropertyChanged(() => this.EstimateMinusTorqueCompensation);
            }
        }

        /// <summary>
        /// 推定粘性摩擦
        /// </summary>
        public double EstimateViscousFriction
        {
            get { return this.estimateViscousFriction; }
            set
            {
                this.estimateViscousFriction = value;
                this.OnPropertyChanged(() => this.EstimateViscousFriction);
            }
        }
    }
}
