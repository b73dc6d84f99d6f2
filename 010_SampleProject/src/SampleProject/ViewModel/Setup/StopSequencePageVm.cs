/*
 * Binds the stop sequence setup page to parameters of the selected servo amp. Shown takes the
 * first selected device from EditDevices, and the SelectedAmp setter raises IsOnline and runs
 * UpdateParameterBindings. That method finds group 5 and group 6 parameters in the amp's first
 * child and publishes them through notifying properties. One flag, IsSlowStop, is not a parameter
 * itself but bit 15 of the group 6 No 10 parameter, read and written in place. The ISettingPage
 * members do no work: search is off and CheckSetting always passes.
 */
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.SettingCommon;
using System;
using System.Linq;
using System.Windows;
using System.Linq.Expressions;

namespace SampleProject.ViewModel.Setup
{
    internal class StopSequencePageVm : PageVmBase, ISettingPage
    {
        public StopSequencePageVm()
        {
            _ = UpdatePageDataContextChangedHandler;
            ActivationCommand = new DelegateCommand(() => { });
        }

        public event EventHandler UpdatePageDataContextChangedHandler;

        // ISettingPage
        public bool IsEnableSearch
        {
            get { return false; }
        }

        // ISettingPage
        public string SearchWord { get; set; }

        public bool IsHexInputMode { get; set; }

        // ISettingPage
        public DelegateCommand ActivationCommand { get; set; }

        private ServoAmp selectedAmp;

        public ServoAmp SelectedAmp
        {
            get { return selectedAmp; }
            set
            {
                selectedAmp = value;
                OnPropertyChanged(() => SelectedAmp);
                // IsOnline depends on the amp, so it is raised along with it; rebinding runs after
                // the field is stored.
                OnPropertyChanged(() => IsOnline);
                UpdateParameterBindings();
            }
        }

        // Pr505
        private Parameter pr505;
        public Parameter Pr505
        {
            get { return pr505; }
            private set
            {
                pr505 = value;
                OnPropertyChanged(() => Pr505);
            }
        }
        // Pr506
        private Parameter pr506;
        public Parameter Pr506
        {
            get { return pr506; }
            private set
            {
                pr506 = value;
                OnPropertyChanged(() => Pr506);
            }
        }
        // Pr507
        private Parameter pr507;
        public Parameter Pr507
        {
            get { return pr507; }
            private set
            {
                pr507 = value;
                OnPropertyChanged(() => Pr507);
            }
        }

        // Pr508
        private Parameter pr508;
        public Parameter Pr508
        {
            get { return pr508; }
            private set
            {
                pr508 = value;
                OnPropertyChanged(() => Pr508);
            }
        }
        // Pr509
        private Parameter pr509;
        public Parameter Pr509
        {
            get { return pr509; }
            private set
            {
                pr509 = value;
                OnPropertyChanged(() => Pr509);
            }
        }
        // Pr510
        private Parameter pr510;
        public Parameter Pr510
        {
            get { return pr510; }
            private set
            {
                pr510 = value;
                OnPropertyChanged(() => Pr510);
            }
        }

        // Pr556
        private Parameter pr556;
        public Parameter Pr556
        {
            get { return pr556; }
            private set
            {
                pr556 = value;
                OnPropertyChanged(() => Pr556);
            }
        }
        private Parameter pr557;
        public Parameter Pr557
        {
            get { return pr557; }
            private set
            {
                pr557 = value;
                OnPropertyChanged(() => Pr557);
            }
        }
        /// <summary>
        /// Held without a public property; only IsSlowStop exposes it, so its changes are announced
        /// through IsSlowStop.
        /// </summary>
        private Parameter pr610;
        public bool IsSlowStop
        {
            get
            {
                // With no bound parameter the flag reads false and writes are dropped.
                if (pr610 == null) return false;
                // BitValueUtility.IsBitStand tests bit 15 of the raw value, the same bit the
                // setter masks with 32768.
                return BitValueUtility.IsBitStand(pr610.Value, 15);
            }
            set
            {
                if (pr610 == null) return;
                // Math.Pow(2, 15) is 32768, the mask for bit 15: setting turns a value of 3 into
                // 32771, and clearing turns 32771 back into 3, leaving the other bits alone.
                if (value) pr610.Value |= (long)Math.Pow(2, 15);
                else pr610.Value &= ~(long)Math.Pow(2, 15);
                OnPropertyChanged(() => IsSlowStop);
            }
        }
        private Parameter pr614;
        public Parameter Pr614
        {
            get { return pr614; }
            private set
            {
                pr614 = value;
                OnPropertyChanged(() => Pr614);
            }
        }

        /// <summary>
        /// ISPC 設置可用判斷
        /// </summary>
        public bool IsOnline => SelectedAmp?.IsOnline == true && SelectedAmp?.IsUsbBP != true;

        /// <summary>
        /// Starts as Auto; the setter raises a change so the view can resize the left grid column.
        /// </summary>
        private GridLength gridColWidthLeft = GridLength.Auto;

        public GridLength GridColWidthLeft
        {
            get
            {
                return gridColWidthLeft;
            }
            set
            {
                gridColWidthLeft = value;
                OnPropertyChanged(() => GridColWidthLeft);
            }
        }

        /// <summary>
        /// 設定チェック
        /// </summary>
        public bool CheckSetting() => true;

        public void ContentRendered() { }

        public void UpdateSearchWord(string searchWord) { }

        public override void Shown()
        {
            // Takes the first device flagged IsSelected, or null if there is none; the SelectedAmp
            // setter then refreshes the bindings.
            SelectedAmp = WelvarexManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession) => false;

        /// <summary>
        /// 更新参数绑定
        /// </summary>
        private void UpdateParameterBindings()
        {
            // With no amp or no child amp, the earlier bindings stay in place.
            if (SelectedAmp == null || SelectedAmp.Childs.Count == 0) return;
            var childAmp = SelectedAmp.Childs[0];
            var parameters = childAmp.DisplayParameters;
            // Each lookup matches group (Assrotment) and number (No); the hex and decimal literals
            // name the same numbers, so these are group 5 Nos 5 to 10, 56 and 57, then group 6 Nos
            // 10 and 14.
            Pr505 = parameters.Find(p => p.Assrotment == 0x05 && p.No == 0x05);
            Pr506 = parameters.Find(p => p.Assrotment == 0x05 && p.No == 0x06);
            Pr507 = parameters.Find(p => p.Assrotment == 0x05 && p.No == 0x07);
            Pr510 = parameters.Find(p => p.Assrotment == 5 && p.No == 10);
            Pr508 = parameters.Find(p => p.Assrotment == 0x05 && p.No == 0x08);
            Pr509 = parameters.Find(p => p.Assrotment == 0x05 && p.No == 0x09);
            Pr556 = parameters.Find(p => p.Assrotment == 5 && p.No == 56);
            Pr557 = parameters.Find(p => p.Assrotment == 5 && p.No == 57);
            // pr610 is assigned to the field directly, so IsSlowStop is raised next to refresh its
            // binding.
            pr610 = parameters.Find(p => p.Assrotment == 6 && p.No == 10);
            OnPropertyChanged(() => IsSlowStop);
            Pr614 = parameters.Find(p => p.Assrotment == 6 && p.No == 14);
        }
    }
}
