/*
 * Shows a text summary of the selected servo amp. Shown picks the first device in EditDevices that
 * is marked IsSelected. Assigning SelectedAmp looks up four parameters in the first child's
 * DisplayParameters, sets isBType through SeriesInfo, and raises change notification for
 * ControlMode, RotationDirection and ExternalScaleType, whose getters turn the cached values into
 * labels. Closing never stops the page from closing.
 */
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using System;
using System.Linq;

namespace SampleProject.ViewModel.Setup
{
    internal class TopPageVm : PageVmBase
    {
        // --- Fields ---
        private ServoAmp selectedAmp;

        /// <summary>
        /// These references stay null until an amp with at least one child is selected, and the
        /// getters return empty text for a null parameter or a null value.
        /// </summary>
        private Parameter pr001;    // ControlMode
        private Parameter pr000;    // RotationDirection
        private Parameter pr3443;   // ExtrenalScale_3 RotationDirection (B-Type)
        private Parameter pr323;    // ExtrenalScale_3 Type

        /// <summary>
        /// Chooses whether RotationDirection reads pr3443 or pr000.
        /// </summary>
        private bool isBType;

        // --- Properties ---
        public ServoAmp SelectedAmp
        {
            get { return selectedAmp; }
            set
            {
                selectedAmp = value;
                OnPropertyChanged(() => SelectedAmp);
                UpdateParameterBindings();
            }
        }

        public string ControlMode
        {
            get
            {
                if (pr001 == null || pr001.Value == null) return string.Empty;

                // The value is narrowed to byte and cast to ControlModeTypes; any value outside
                // the five listed members yields empty text.
                switch ((Types.Enums.ControlModeTypes)(byte)pr001.Value)
                {
                    case ControlModeTypes.Position:
                        return "位置制御";

                    case ControlModeTypes.Speed:
                        return "速度制御";

                    case ControlModeTypes.Torque:
                        return "トルク制御";

                    case ControlModeTypes.FullClose:
                        return "フルクローズ制御";

                    case ControlModeTypes.FullClosePressure:
                        return "フルクローズ制御(圧力)";

                    default:
                        return string.Empty;
                }
            }
        }

        public string RotationDirection
        {
            get
            {
                if (isBType)
                {
                    if (pr3443 == null || pr3443.Value == null) return string.Empty;

                    // Any nonzero value reads as CCW and zero reads as CW; the same rule applies
                    // to pr000 below.
                    return pr3443.Value != 0 ? "CCW" : "CW";
                }
                else
                {
                    if (pr000 == null || pr000.Value == null) return string.Empty;

                    return pr000.Value != 0 ? "CCW" : "CW";
                }
            }
        }

        public string ExternalScaleType
        {
            get
            {
                if (pr323 == null || pr323.Value == null) return string.Empty;

                switch (pr323.Value)
                {
                    case 0:
                        return "なし";

                    case 1:
                        return "インクリメンタル";

                    case 2:
                        return "アブソリュート";

                    default:
                        // Values other than 0, 1 and 2 are shown as their number, so a value of 5
                        // shows "5".
                        return pr323.Value.ToString();
                }
            }
        }

        // Activationコマンド定義
        public DelegateCommand ActivationCommand { get; set; }

        /// <summary>コンストラクタ</summary>
        public TopPageVm()
        {
            ActivationCommand = new DelegateCommand(() =>
            {
            });
        }

        // --- Methods ---
        public override void Shown()
        {
            // FirstOrDefault gives null when no device is selected, and the setter still runs
            // UpdateParameterBindings.
            SelectedAmp = PanatermManager.Instance.EditDevices
                .Where(x => x.IsSelected == true)
                .FirstOrDefault();
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            return false;
        }

        private void UpdateParameterBindings()
        {
            // With no amp or no children, the method returns before touching the fields, so the
            // cached parameters, isBType and the labels keep their previous values.
            if (SelectedAmp == null || SelectedAmp.Childs.Count == 0) return;

            var Params = SelectedAmp.Childs[0].DisplayParameters;

            // Each parameter is found by its Assrotment and No pair, and the lookups use only the
            // first child of the amp.
            pr001 = Params.Find(p => p.Assrotment == 0x00 && p.No == 0x01);
            pr323 = Params.Find(p => p.Assrotment == 3 && p.No == 23);

            pr000 = Params.Find(p => p.Assrotment == 0x00 && p.No == 0x00);
            pr3443 = Params.Find(p => p.Assrotment == 34 && p.No == 43);

            isBType = SeriesInfo.Instance.IsEtherCATTypeServoAmp(SelectedAmp.ProductNo);

            // Raised last, so the getters see all four references and isBType already updated.
            OnPropertyChanged(() => ControlMode);
            OnPropertyChanged(() => RotationDirection);
            OnPropertyChanged(() => ExternalScaleType);
        }
    }
}
