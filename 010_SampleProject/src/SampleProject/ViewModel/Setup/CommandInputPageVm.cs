/*
 * Backs a setup page that shows a fixed set of parameters for the currently selected device, along
 * with that device's pulse monitor items. Shown picks the first entry in EditDevices whose
 * IsSelected is true and assigns it to SelectedAmp. That setter raises change notifications for
 * the values derived from the amp, then calls UpdateParameterBindings, which looks up each Pr
 * property by Assrotment and No in the first child's DisplayParameters. Each Pr property raises
 * PropertyChanged from its private setter, so the view follows every reassignment. Shown also
 * creates and shows a MonitorPageVm, and Closing closes it.
 */
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Monitor;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.SettingCommon;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Windows;

namespace SampleProject.ViewModel.Setup
{
    /// <summary>
    /// 指令入力のビューモデル
    /// </summary>
    class CommandInputPageVm : PageVmBase, ISettingPage
    {
        /// <summary>
        /// モニター用ページ
        /// </summary>
        private MonitorPageVm monitorPageVm;

        public event EventHandler UpdatePageDataContextChangedHandler;
        /// <summary>
        /// コンストラクタです
        /// </summary>
        public CommandInputPageVm()
        {
            ActivationCommand = new DelegateCommand(() =>
            {
            });
        }

        /// <summary>
        /// サーチ可能か
        /// </summary>
        public bool IsEnableSearch => false;
        /// <summary>
        /// サーチワード
        /// </summary>
        public string SearchWord { get; set; }
        /// <summary>
        /// 入力値の入力形式
        /// </summary>
        public bool IsHexInputMode { get; set; } = false;

        /// <summary>
        /// Backing field for SelectedAmp. It stays null until Shown runs, and it is also null when
        /// no device is marked selected.
        /// </summary>
        private ServoAmp selectedAmp;
        /// <summary>
        /// ダイアル番号が選択されているアンプアイテムを取得/設定する
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get => selectedAmp;
            set
            {
                selectedAmp = value;
                // IsOnline and MonitorItemPulse have no setters of their own because they are
                // computed from the amp, so their changes are announced here.
                // UpdateParameterBindings runs after the notifications and leaves every Pr
                // property as it was when the new amp is null or has no children.
                OnPropertyChanged(() => SelectedAmp);
                OnPropertyChanged(() => IsOnline);
                OnPropertyChanged(() => MonitorItemPulse);
                UpdateParameterBindings();
            }
        }

        // ========== Pageごとのパラメーター ==========
        #region Class 0 - Basic
        private Parameter pr005;
        /// <summary>
        /// Pr0.05
        /// </summary>
        public Parameter Pr005 { get => pr005; private set { pr005 = value; OnPropertyChanged(() => Pr005); } }
        /// <summary>
        /// Each Pr field is written only through its property's private setter, and
        /// UpdateParameterBindings is the only code here that calls those setters.
        /// </summary>
        private Parameter pr006;
        /// <summary>
        /// Pr0.06
        /// </summary>
        public Parameter Pr006 { get => pr006; private set { pr006 = value; OnPropertyChanged(() => Pr006); } }
        private Parameter pr007;
        /// <summary>
        /// Pr0.07
        /// </summary>
        public Parameter Pr007 { get => pr007; private set { pr007 = value; OnPropertyChanged(() => Pr007); } }
        #endregion
        #region Class 3 - Position Control
        /// <summary>
        /// The position-control lookups cover Pr3.00 through Pr3.22, except that numbers 12, 13, 14
        /// and 16 are not bound on this page.
        /// </summary>
        private Parameter pr300;
        /// <summary>
        /// Pr3.00
        /// </summary>
        public Parameter Pr300 { get => pr300; private set { pr300 = value; OnPropertyChanged(() => Pr300); } }
        private Parameter pr301;
        /// <summary>
        /// Pr3.01
        /// </summary>
        public Parameter Pr301 { get => pr301; private set { pr301 = value; OnPropertyChanged(() => Pr301); } }
        private Parameter pr302;
        /// <summary>
        /// Pr3.02
        /// </summary>
        public Parameter Pr302 { get => pr302; private set { pr302 = value; OnPropertyChanged(() => Pr302); } }
        private Parameter pr303;
        /// <summary>
        /// Pr3.03
        /// </summary>
        public Parameter Pr303 { get => pr303; private set { pr303 = value; OnPropertyChanged(() => Pr303); } }
        private Parameter pr304;
        /// <summary>
        /// Pr3.04
        /// </summary>
        public Parameter Pr304 { get => pr304; private set { pr304 = value; OnPropertyChanged(() => Pr304); } }
        private Parameter pr305;
        /// <summary>
        /// Pr3.05
        /// </summary>
        public Parameter Pr305 { get => pr305; private set { pr305 = value; OnPropertyChanged(() => Pr305); } }
        private Parameter pr306;
        /// <summary>
        /// Pr3.06
        /// </summary>
        public Parameter Pr306 { get => pr306; private set { pr306 = value; OnPropertyChanged(() => Pr306); } }
        private Parameter pr307;
        /// <summary>
        /// Pr3.07
        /// </summary>
        public Parameter Pr307 { get => pr307; private set { pr307 = value; OnPropertyChanged(() => Pr307); } }
        private Parameter pr308;
        /// <summary>
        /// Pr3.08
        /// </summary>
        public Parameter Pr308 { get => pr308; private set { pr308 = value; OnPropertyChanged(() => Pr308); } }
        private Parameter pr309;
        /// <summary>
        /// Pr3.09
        /// </summary>
        public Parameter Pr309 { get => pr309; private set { pr309 = value; OnPropertyChanged(() => Pr309); } }
        private Parameter pr310;
        /// <summary>
        /// Pr3.10
        /// </summary>
        public Parameter Pr310 { get => pr310; private set { pr310 = value; OnPropertyChanged(() => Pr310); } }
        private Parameter pr311;
        /// <summary>
        /// Pr3.11
        /// </summary>
        public Parameter Pr311 { get => pr311; private set { pr311 = value; OnPropertyChanged(() => Pr311); } }
        private Parameter pr315;
        /// <summary>
        /// Pr3.15
        /// </summary>
        public Parameter Pr315 { get => pr315; private set { pr315 = value; OnPropertyChanged(() => Pr315); } }
        private Parameter pr317;
        /// <summary>
        /// Pr3.17
        /// </summary>
        public Parameter Pr317 { get => pr317; private set { pr317 = value; OnPropertyChanged(() => Pr317); } }
        private Parameter pr318;
        /// <summary>
        /// Pr3.18
        /// </summary>
        public Parameter Pr318 { get => pr318; private set { pr318 = value; OnPropertyChanged(() => Pr318); } }
        private Parameter pr319;
        /// <summary>
        /// Pr3.19
        /// </summary>
        public Parameter Pr319 { get => pr319; private set { pr319 = value; OnPropertyChanged(() => Pr319); } }
        private Parameter pr320;
        /// <summary>
        /// Pr3.20
        /// </summary>
        public Parameter Pr320 { get => pr320; private set { pr320 = value; OnPropertyChanged(() => Pr320); } }
        private Parameter pr321;
        /// <summary>
        /// Pr3.21
        /// </summary>
        public Parameter Pr321 { get => pr321; private set { pr321 = value; OnPropertyChanged(() => Pr321); } }
        private Parameter pr322;
        /// <summary>
        /// Pr3.22
        /// </summary>
        public Parameter Pr322 { get => pr322; private set { pr322 = value; OnPropertyChanged(() => Pr322); } }
        #endregion
        #region Class 2 - Gain
        private Parameter pr203;
        /// <summary>
        /// Pr2.03
        /// </summary>
        public Parameter Pr203 { get => pr203; private set { pr203 = value; OnPropertyChanged(() => Pr203); } }
        #endregion
        #region Class 4 - I/F
        private Parameter pr422;
        /// <summary>
        /// Pr4.22
        /// </summary>
        public Parameter Pr422 { get => pr422; private set { pr422 = value; OnPropertyChanged(() => Pr422); } }
        private Parameter pr423;
        /// <summary>
        /// Pr4.23
        /// </summary>
        public Parameter Pr423 { get => pr423; private set { pr423 = value; OnPropertyChanged(() => Pr423); } }
        private Parameter pr425;
        /// <summary>
        /// Pr4.25
        /// </summary>
        public Parameter Pr425 { get => pr425; private set { pr425 = value; OnPropertyChanged(() => Pr425); } }
        private Parameter pr426;
        /// <summary>
        /// Pr4.26
        /// </summary>
        public Parameter Pr426 { get => pr426; private set { pr426 = value; OnPropertyChanged(() => Pr426); } }
        #endregion
        #region 共通のパラメータ
        /// <summary>
        /// True only when an amp is selected, it is online, and it is not IsUsbBP. With no amp, the
        /// first operand falls back to false. An online amp with IsUsbBP set to true also yields
        /// false.
        /// </summary>
        public bool IsOnline =>
            (SelectedAmp?.IsOnline ?? false)
            && !(SelectedAmp?.IsUsbBP ?? false);
        #endregion



        /// <summary>
        /// 有効化されたときに実行するコマンド
        /// </summary>
        public DelegateCommand ActivationCommand { get; set; }

        /// <summary>
        /// The width starts at GridLength.Auto. The setter raises PropertyChanged on every
        /// assignment, including when the value is unchanged.
        /// </summary>
        private GridLength gridColWidthLeft = GridLength.Auto;
        public GridLength GridColWidthLeft
        {
            get => gridColWidthLeft;
            set
            {
                gridColWidthLeft = value;
                OnPropertyChanged(() => GridColWidthLeft);
            }
        }

        /// <summary>
        /// MonitorItemsに変更された時に、切り替え用
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemPulse
            => SelectedAmp != null ? SelectedAmp.MonitorItemPulse : new ObservableCollection<MonitorItem>();

        /// <summary>
        /// ページを開いたとき
        /// 各設定内容の確認を行う
        /// 変更がある場合、ダイアログなどで通知してください
        /// </summary>
        /// <returns>問題ないか</returns>
        public bool CheckSetting()
        {
            return true;
        }

        /// <summary>
        /// ウィンドウの描写完了イベント
        /// </summary>
        public void ContentRendered()
        {

        }

        /// <summary>
        /// 検索ワードの変更時
        /// </summary>
        /// <param name="searchWord"></param>
        public void UpdateSearchWord(string searchWord)
        {
        }

        /// <summary>
        /// Assigning SelectedAmp here is what triggers the parameter lookup, so the Pr properties
        /// are filled only after the page has been shown.
        /// </summary>
        public override void Shown()
        {
            // FirstOrDefault gives null when no device is marked selected. In that case IsOnline
            // reads false and MonitorItemPulse returns an empty collection. If several devices are
            // selected, only the first in EditDevices order is used.
            SelectedAmp = PanatermManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();
            // A new monitor view model is created on each Shown call. The one created by an
            // earlier call is not closed here.
            monitorPageVm = new MonitorPageVm();
            monitorPageVm?.Shown();
        }
        /// <summary>
        /// The monitor page is always closed with CloseReason.Succession, whatever reason is passed
        /// in. The method itself returns false.
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            monitorPageVm?.Closing(CloseReason.Succession);
            return false;
        }

        /// <summary>
        /// Reads every parameter from the first child of SelectedAmp. The guard below returns early
        /// when there is no amp or no child, so the previous lookups remain bound.
        /// </summary>
        private void UpdateParameterBindings()
        {
            if (SelectedAmp == null || SelectedAmp.Childs.Count == 0) return;

            // Index 0 is valid because the guard above rejects an empty Childs collection. Any
            // further children are ignored.
            var ctrl = SelectedAmp.Childs[0];
            var display = ctrl.DisplayParameters;

            // Each lookup matches Assrotment against the class number and No against the item
            // number. For example, Pr0.05 is Assrotment 0 with No 5, and Pr3.15 is Assrotment 3
            // with No 15.
            Pr005 = display.Find(p => p.Assrotment == 0 && p.No == 5);
            Pr006 = display.Find(p => p.Assrotment == 0 && p.No == 6);
            Pr007 = display.Find(p => p.Assrotment == 0 && p.No == 7);

            Pr300 = display.Find(p => p.Assrotment == 3 && p.No == 0);
            Pr301 = display.Find(p => p.Assrotment == 3 && p.No == 1);
            Pr302 = display.Find(p => p.Assrotment == 3 && p.No == 2);
            Pr303 = display.Find(p => p.Assrotment == 3 && p.No == 3);
            Pr304 = display.Find(p => p.Assrotment == 3 && p.No == 4);
            Pr305 = display.Find(p => p.Assrotment == 3 && p.No == 5);
            Pr306 = display.Find(p => p.Assrotment == 3 && p.No == 6);
            Pr307 = display.Find(p => p.Assrotment == 3 && p.No == 7);
            Pr308 = display.Find(p => p.Assrotment == 3 && p.No == 8);
            Pr309 = display.Find(p => p.Assrotment == 3 && p.No == 9);
            Pr310 = display.Find(p => p.Assrotment == 3 && p.No == 10);
            Pr311 = display.Find(p => p.Assrotment == 3 && p.No == 11);
            Pr315 = display.Find(p => p.Assrotment == 3 && p.No == 15);
            Pr317 = display.Find(p => p.Assrotment == 3 && p.No == 17);
            Pr318 = display.Find(p => p.Assrotment == 3 && p.No == 18);
            Pr319 = display.Find(p => p.Assrotment == 3 && p.No == 19);
            Pr320 = display.Find(p => p.Assrotment == 3 && p.No == 20);
            Pr321 = display.Find(p => p.Assrotment == 3 && p.No == 21);
            Pr322 = display.Find(p => p.Assrotment == 3 && p.No == 22);

            // The gain class contributes a single lookup, Pr2.03, which is Assrotment 2 with No 3.
            Pr203 = display.Find(p => p.Assrotment == 2 && p.No == 3);

            // The interface-class lookups are Pr4.22, Pr4.23, Pr4.25 and Pr4.26, so Assrotment 4
            // with No 24 is not bound.
            Pr422 = display.Find(p => p.Assrotment == 4 && p.No == 22);
            Pr423 = display.Find(p => p.Assrotment == 4 && p.No == 23);
            Pr425 = display.Find(p => p.Assrotment == 4 && p.No == 25);
            Pr426 = display.Find(p => p.Assrotment == 4 && p.No == 26);
        }
    }
}
