/*
 * Binds the control mode setup page to parameters of the selected servo amp. Shown takes the first
 * selected device from WelvarexManager's EditDevices. The SelectedAmp setter then runs
 * UpdateParameterBindings, which finds parameters by group (Assrotment) and number (No) in the
 * amp's first child and publishes them through notifying properties. The polarity properties read
 * either pr000 or pr3443, as chosen by isBType, so both fields and isBType are set before the
 * polarity notifications are raised. The ISettingPage members here do no work: search is off and
 * CheckSetting always passes.
 */
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.SettingCommon;
using System;
using System.Linq;
using System.Windows;
using System.Linq.Expressions;

namespace SampleProject.ViewModel.Setup
{
    internal class ControlModePageVm : PageVmBase, ISettingPage
    {
        public ControlModePageVm()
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
        /// <summary>
        /// Set from SeriesInfo.IsEtherCATTypeServoAmp for the amp's product number, and stays false
        /// until an amp with a child has been bound.
        /// </summary>
        private bool isBType;
        /// <summary>
        /// Polarity source: pr000 is group 0 No 0 and pr3443 is group 34 No 43; isBType chooses
        /// which one the polarity properties use.
        /// </summary>
        private Parameter pr000;
        private Parameter pr3443;

        public ServoAmp SelectedAmp
        {
            get { return selectedAmp; }
            set
            {
                selectedAmp = value;
                OnPropertyChanged(() => SelectedAmp);
                // IsOnline depends on the amp, so it is raised along with it; rebinding runs last,
                // after the new amp is stored.
                OnPropertyChanged(() => IsOnline);
                UpdateParameterBindings();
            }
        }
        private Parameter pr001;
        public Parameter Pr001
        {
            get { return pr001; }
            private set
            {
                pr001 = value;
                OnPropertyChanged(() => Pr001);
            }
        }
        // Pr00 显示名称（A/B型切换）
        public string PolarityDisplayName
        {
            get
            {
                // The B-type name joins pr3443's object code, name and bracketed unit; a null
                // pr3443 leaves each part empty.
                if (isBType) return $"{pr3443 ?.ObjectCode} {pr3443 ?.ObjectName}[{pr3443 ?.Unit}]";
                else return pr000?.DisplayNameWithoutObjectCode;
            }
        }

        // Pr00 选项项（A/B型切换）
        public object PolaritySelectItems
        {
            get
            {
                // Index 0 is CW and index 1 is CCW in both lists; the B-type label shows 224, the
                // raw value the setter writes for CCW.
                if (isBType) return new string[] { "0: CW", "224: CCW" };
                else return new string[] { "0: CW", "1 :CCW" };
            }
        }

        // Pr00 当前选中索引（B型需转换224⇄1）
        public int PolaritySelectedIndex
        {
            get
            {
                // Any non-zero raw value maps to index 1, so 224 or 1 both select CCW; a null
                // parameter also gives 1 because the comparison with 0 is false.
                if (isBType) return pr3443?.Value == 0 ? 0 : 1;
                else return pr000?.Value == 0 ? 0 : 1;
            }
            set
            {
                // Writes the raw value: index 1 becomes 224 in B type or 1 in A type, and any
                // other index becomes 0; the chosen parameter must already be bound.
                if (isBType) pr3443.Value = value == 1 ? 224 : 0;
                else pr000.Value = value == 1 ? 1 : 0;
                OnPropertyChanged(() => PolaritySelectedIndex);
            }
        }
        // Pr323
        private Parameter pr323;
        public Parameter Pr323
        {
            get { return pr323; }
            private set
            {
                pr323 = value;
                OnPropertyChanged(() => Pr323);
            }
        }
        // Pr324
        private Parameter pr324;
        public Parameter Pr324
        {
            get { return pr324; }
            private set
            {
                pr324 = value;
                OnPropertyChanged(() => Pr324);
            }
        }
        // Pr325
        private Parameter pr325;
        public Parameter Pr325
        {
            get { return pr325; }
            private set
            {
                pr325 = value;
                OnPropertyChanged(() => Pr325);
            }
        }
        // Pr326
        private Parameter pr326;
        public Parameter Pr326
        {
            get { return pr326; }
            private set
            {
                pr326 = value;
                OnPropertyChanged(() => Pr326);
            }
        }
        // Pr327
        private Parameter pr327;
        public Parameter Pr327
        {
            get { return pr327; }
            private set
            {
                pr327 = value;
                OnPropertyChanged(() => Pr327);
            }
        }
        // Pr328
        private Parameter pr328;
        public Parameter Pr328
        {
            get { return pr328; }
            private set
            {
                pr328 = value;
                OnPropertyChanged(() => Pr328);
            }
        }
        // Pr329
        private Parameter pr329;
        public Parameter Pr329
        {
            get { return pr329; }
            private set
            {
                pr329 = value;
                OnPropertyChanged(() => Pr329);
            }
        }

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

        // ISPC 設置可用判斷
        public bool IsOnline => SelectedAmp?.IsOnline == true && SelectedAmp?.IsUsbBP != true;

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

        /// <summary>刷新参数绑定</summary>
        private void UpdateParameterBindings()
        {
            // With no amp or no child, the earlier bindings and isBType are kept; only the first
            // child's DisplayParameters are searched.
            if (SelectedAmp == null || SelectedAmp.Childs.Count == 0) return;
            var childAmp = SelectedAmp.Childs[0];
            var parameters = childAmp.DisplayParameters;
            // Lookups match group (Assrotment) and number (No): Pr001 is group 0 No 1, and Pr323
            // to Pr329 are group 3 Nos 23 to 29.
            Pr001 = parameters.Find(p => p.Assrotment == 0x00 && p.No == 0x01);
            Pr323 = parameters.Find(p => p.Assrotment == 3 && p.No == 23);
            Pr324 = parameters.Find(p => p.Assrotment == 3 && p.No == 24);
            Pr325 = parameters.Find(p => p.Assrotment == 3 && p.No == 25);
            Pr326 = parameters.Find(p => p.Assrotment == 3 && p.No == 26);
            Pr327 = parameters.Find(p => p.Assrotment == 3 && p.No == 27);
            Pr328 = parameters.Find(p => p.Assrotment == 3 && p.No == 28);
            Pr329 = parameters.Find(p => p.Assrotment == 3 && p.No == 29);

            // These two are plain fields with no notification, so the polarity properties are
            // raised explicitly below.
            pr000 = parameters.FirstOrDefault(p => p.Assrotment == 0x00 && p.No == 0x00);
            pr3443 = parameters.FirstOrDefault(p => p.Assrotment == 34 && p.No == 43);
            bool isBType = SeriesInfo.Instance.IsEtherCATTypeServoAmp(SelectedAmp.ProductNo);
            this.isBType = isBType;
            // Raised only after isBType is stored, so all three polarity properties read the same
            // mode.
            OnPropertyChanged(() => PolarityDisplayName);
            OnPropertyChanged(() => PolaritySelectItems);
            OnPropertyChanged(() => PolaritySelectedIndex);
        }
    }
}
