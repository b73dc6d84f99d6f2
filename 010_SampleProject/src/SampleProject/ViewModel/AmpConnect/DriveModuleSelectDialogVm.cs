/*
 * Backs a dialog in which the user picks drive modules from a product catalogue. Catalogue
 * products are grouped into series entries, shown in one filtered and sorted list, and choosing a
 * series fills a second filtered list with that series' products. Each list is a
 * CollectionViewSource whose filter combines per-column checkbox lists with a free-text search;
 * each column's checkbox entries are rebuilt from distinct values and start checked, and toggling
 * one re-runs the filter through a subscribed refresh handler. Double-clicking a product appends a
 * copy to the selection, capped at 32 connections, and OK or Cancel sets DialogResult before
 * closing through the base class.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Windows;
using System.Windows.Data;
using System.Windows.Threading;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.ViewModel.Common;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.AmpConnect
{
    /// <summary>
    /// ドライブモジュール選択ダイアログのVM
    /// </summary>
    public class DriveModuleSelectDialogVm : DialogVmBase
    {
        #region フィールド
        /// <summary>
        /// Source for the series list. Its view filters through SeriesFilterMethod and is what
        /// AmpSeriesCollectionView exposes. It is created in the constructor only after
        /// LoadSeriesFromDb has run, so nothing that runs earlier in the constructor may touch it.
        /// </summary>
        private readonly CollectionViewSource viewSeriesSource;
        /// <summary>
        /// Source for the product list of the chosen series. Its view filters through FilterMethod
        /// and backs AmpProductCollectionView.
        /// </summary>
        private readonly CollectionViewSource viewSource;

        /// <summary>
        /// Free-text searches for the series list and the product list. A null, empty or
        /// whitespace-only value switches off the text part of the matching filter.
        /// </summary>
        private string searchSeriesText;
        private string searchText;

        /// <summary>
        /// Open flags for each column's normal filter popup. Their setters refresh a view and then
        /// notify. The filter methods never read these flags, so the refresh re-evaluates unchanged
        /// checkbox and search state.
        /// </summary>
        private bool isSeriesPopupOpen;
        private bool isModelPopupOpen;
        private bool isProductCodePopupOpen;
        private bool isAcVoltPopupOpen;
        private bool isRegResistancePopupOpen;
        private bool isMotorAmMaxPopupOpen;
        /// <summary>
        /// Open flags for the no-data variant of each column's popup, driven by the
        /// FilterNoDataPopup commands.
        /// </summary>
        private bool isSeriesPopupOpenNoData;
        private bool isModelPopupOpenNoData;
        private bool isProductPopupOpenNoData;
        private bool isAcVoltPopupOpenNoData;
        private bool isRegResistancePopupOpenNoData;
        private bool isMotorAmMaxPopupOpenNoData;

        /// <summary>
        /// The series currently chosen. It is null until the user picks one, and while it is null
        /// the product list stays empty.
        /// </summary>
        private AmpSeriesInfo selectedAmpSeries;
        /// <summary>
        /// All series entries, built once by LoadSeriesFromDb. This same instance is handed to
        /// viewSeriesSource and is never replaced.
        /// </summary>
        private ObservableCollection<AmpSeriesInfo> ampSeriesInfoList = new ObservableCollection<AmpSeriesInfo>();
        /// <summary>
        /// Products of the chosen series. This instance is handed once to viewSource and is
        /// afterwards cleared and refilled in place by UpdateProductListAndFilter, so the view
        /// follows it without Source being reset.
        /// </summary>
        private ObservableCollection<AmpProductInfo> ampProductInfoList = new ObservableCollection<AmpProductInfo>();
        #endregion

        #region プロパティ
        /// <summary>
        /// アンプシリーズ選択結果
        /// </summary>
        public AmpSeriesInfo SelectedAmpSeries
        {
            get
            {
                return this.selectedAmpSeries;
            }

            set
            {
                // The old and new values are compared before assigning, so the product list and
                // its filters are rebuilt only on a real change. PropertyChanged is still raised
                // on every set, including when the same entry is set again.
                bool isChanged = (this.selectedAmpSeries != value);

                this.selectedAmpSeries = value;
                this.OnPropertyChanged(() => this.SelectedAmpSeries);

                if (isChanged)
                {
                    // Rebuilding resets all four product column filters to fully checked.
                    // RefreshView then re-applies the filter and re-announces the product-column
                    // Is...Filtered flags, so column indicators show no active filter.
                    this.UpdateProductListAndFilter(this.selectedAmpSeries);

                    this.RefreshView(null, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// データグリッドから選択されたアンプ製品情報
        /// </summary>
        public AmpProductInfo SelectedAmpProduct { get; set; }

        /// <summary>
        /// アンプ選択結果
        /// </summary>
        public ObservableCollection<AmpProductInfo> SelectedAmpProductList { get; private set; } =
            new ObservableCollection<AmpProductInfo>();

        /// <summary>
        /// 削除対象アンプ
        /// </summary>
        public ObservableCollection<AmpProductInfo> DeleteTargetAmpList { get; set; } =
            new ObservableCollection<AmpProductInfo>();

        /// <summary>
        /// フィルタリスト　シリーズ
        /// </summary>
        public ObservableCollection<BooleanStringPair> SeriesFilterList { get; set; } =
            new ObservableCollection<BooleanStringPair>();

        /// <summary>
        /// フィルタリスト　型式
        /// </summary>
        public ObservableCollection<BooleanStringPair> ModelFilterList { get; set; } =
            new ObservableCollection<BooleanStringPair>();

        /// <summary>
        /// フィルタリスト　製品型名
        /// </summary>
        public ObservableCollection<BooleanStringPair> ProductCodeFilterList { get; set; } =
            new ObservableCollection<BooleanStringPair>();

        /// <summary>
        /// フィルタリスト　主回路電源
        /// </summary>
        public ObservableCollection<BooleanStringPair> AcVoltFilterList { get; set; } =
            new ObservableCollection<BooleanStringPair>();

        /// <summary>
        /// フィルタリスト　回生抵抗
        /// </summary>
        public ObservableCollection<BooleanStringPair> RegResistanceFilterList { get; set; } =
            new ObservableCollection<BooleanStringPair>();

        /// <summary>
        /// フィルタリスト　適用モータ最大電流
        /// </summary>
        public ObservableCollection<BooleanStringPair> MotorAmMaxFilterList { get; set; } =
            new ObservableCollection<BooleanStringPair>();
        #endregion

        #region コマンド
        /// <summary>
        /// アンプ情報のダブルクリックコマンド
        /// </summary>
        public DelegateCommand AmpProductGridDoubleClickCommand { get; set; }

        /// <summary>
        /// アンプ削除コマンド
        /// </summary>
        public DelegateCommand SelectedAmpDeleteCommand { get; set; }

        /// <summary>
        /// Okボタンのコマンド
        /// </summary>
        public DelegateCommand OkCommand { get; set; }

        /// <summary>
        /// Cancelボタンのコマンド
        /// </summary>
        public DelegateCommand CancelCommand { get; set; }

        /// <summary>
        /// フィルタ　ポップアップ開閉コマンド
        /// </summary>
        public DelegateCommand FilterPopupOpenCloseCommand { get; set; }

        /// <summary>
        /// フィルタ　ポップアップクローズコマンド
        /// </summary>
        public DelegateCommand FilterPopupCloseCommand { get; set; }

        /// <summary>
        /// フィルタ　データ無しポップアップ開閉コマンド
        /// </summary>
        public DelegateCommand FilterNoDataPopupOpenCloseCommand { get; set; }

        /// <summary>
        /// フィルタ　データ無しポップアップクローズコマンド
        /// </summary>
        public DelegateCommand FilterNoDataPopupCloseCommand { get; set; }

        /// <summary>
        /// フィルタ　全クリアコマンド
        /// </summary>
        public DelegateCommand FilterAllClearCommand { get; set; }

        /// <summary>
        /// フィルタ　全チェックコマンド
        /// </summary>
        public DelegateCommand FilterAllCheckCommand { get; set; }
        #endregion

        #region 外部プロパティ
        /// <summary>
        /// ダイアログ結果
        /// </summary>
        public bool DialogResult { get; private set; } = false;

        /// <summary>
        /// 追加モード
        /// </summary>
        public bool IsAddMode { get; set; }
        #endregion

        #region 画面タイトル
        /// <summary>
        /// ダイアログタイトル
        /// </summary>
        public string Title
        {
            get
            {
                // IsAddMode is a plain auto-property with no change notification, so a binding to
                // Title only picks up the value that is current at the moment it reads.
                return this.IsAddMode is false ? Resources.CreateProjectFile : Resources.AmpAddOffLine;
            }
        }
        #endregion

        #region フィルタ 検索
        /// <summary>
        /// 検索文字列
        /// </summary>
        public string SearchSeriesText
        {
            get
            {
                return this.searchSeriesText;
            }

            set
            {
                // Each set re-runs the series filter at once, so every keystroke pushed into this
                // property re-evaluates all series entries through SearchSeriesTextEnabled.
                this.searchSeriesText = value;
                this.OnPropertyChanged(() => this.SearchSeriesText);
                this.viewSeriesSource.View.Refresh();
            }
        }

        /// <summary>
        /// 検索文字列
        /// </summary>
        public string SearchText
        {
            get
            {
                return this.searchText;
            }

            set
            {
                // Each set re-runs the product filter, re-evaluating every product of the chosen
                // series through SearchTextEnabled.
                this.searchText = value;
                this.OnPropertyChanged(() => this.SearchText);
                this.viewSource.View.Refresh();
            }
        }

        /// <summary>
        /// フィルタ　シリーズポップアップ開閉フラグ
        /// </summary>
        public bool IsSeriesPopupOpen
        {
            get
            {
                return this.isSeriesPopupOpen;
            }

            set
            {
                // Going through the setter refreshes the series view before the binding is told
                // the popup state changed.
                this.isSeriesPopupOpen = value;
                this.viewSeriesSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsSeriesPopupOpen);
            }
        }

        /// <summary>
        /// フィルタ　型式ポップアップ開閉フラグ
        /// </summary>
        public bool IsModelPopupOpen
        {
            get
            {
                return this.isModelPopupOpen;
            }

            set
            {
                this.isModelPopupOpen = value;
                this.viewSeriesSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsModelPopupOpen);
            }
        }

        /// <summary>
        /// フィルタ　製品型名ポップアップ開閉フラグ
        /// </summary>
        public bool IsProductCodePopupOpen
        {
            get
            {
                return this.isProductCodePopupOpen;
            }

            set
            {
                this.isProductCodePopupOpen = value;
                // The four product-column popups refresh the product view instead of the series
                // view.
                this.viewSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsProductCodePopupOpen);
            }
        }

        /// <summary>
        /// フィルタ　主回路電源ポップアップ開閉フラグ
        /// </summary>
        public bool IsAcVoltPopupOpen
        {
            get
            {
                return this.isAcVoltPopupOpen;
            }

            set
            {
                this.isAcVoltPopupOpen = value;
                this.viewSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsAcVoltPopupOpen);
            }
        }

        /// <summary>
        /// フィルタ　回生抵抗ポップアップ開閉フラグ
        /// </summary>
        public bool IsRegResistancePopupOpen
        {
            get
            {
                return this.isRegResistancePopupOpen;
            }

            set
            {
                this.isRegResistancePopupOpen = value;
                this.viewSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsRegResistancePopupOpen);
            }
        }

        /// <summary>
        /// フィルタ　適用モータ最大電流ポップアップ開閉フラグ
        /// </summary>
        public bool IsMotorAmMaxPopupOpen
        {
            get
            {
                return this.isMotorAmMaxPopupOpen;
            }

            set
            {
                this.isMotorAmMaxPopupOpen = value;
                this.viewSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsMotorAmMaxPopupOpen);
            }
        }

        /// <summary>
        /// フィルタ　シリーズデータ無しポップアップ開閉フラグ
        /// </summary>
        public bool IsSeriesPopupOpenNoData
        {
            get
            {
                return this.isSeriesPopupOpenNoData;
            }

            set
            {
                this.isSeriesPopupOpenNoData = value;
                this.viewSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsSeriesPopupOpenNoData);
            }
        }

        /// <summary>
        /// フィルタ　型式データ無しポップアップ開閉フラグ
        /// </summary>
        public bool IsModelPopupOpenNoData
        {
            get
            {
                return this.isModelPopupOpenNoData;
            }

            set
            {
                this.isModelPopupOpenNoData = value;
                this.viewSeriesSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsModelPopupOpenNoData);
            }
        }

        /// <summary>
        /// フィルタ　製品型名データ無しポップアップ開閉フラグ
        /// </summary>
        public bool IsProductPopupOpenNoData
        {
            get
            {
                return this.isProductPopupOpenNoData;
            }

            set
            {
                this.isProductPopupOpenNoData = value;
                this.viewSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsProductPopupOpenNoData);
            }
        }

        /// <summary>
        /// フィルタ　主回路電源データ無しポップアップ開閉フラグ
        /// </summary>
        public bool IsAcVoltPopupOpenNoData
        {
            get
            {
                return this.isAcVoltPopupOpenNoData;
            }

            set
            {
                this.isAcVoltPopupOpenNoData = value;
                this.viewSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsAcVoltPopupOpenNoData);
            }
        }

        /// <summary>
        /// フィルタ　回生抵抗データ無しポップアップ開閉フラグ
        /// </summary>
        public bool IsRegResistancePopupOpenNoData
        {
            get
            {
                return this.isRegResistancePopupOpenNoData;
            }

            set
            {
                this.isRegResistancePopupOpenNoData = value;
                this.viewSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsRegResistancePopupOpenNoData);
            }
        }

        /// <summary>
        /// フィルタ　適用モータ最大電流データ無しポップアップ開閉フラグ
        /// </summary>
        public bool IsMotorAmMaxPopupOpenNoData
        {
            get
            {
                return this.isMotorAmMaxPopupOpenNoData;
            }

            set
            {
                this.isMotorAmMaxPopupOpenNoData = value;
                this.viewSource.View.Refresh();
                this.OnPropertyChanged(() => this.IsMotorAmMaxPopupOpenNoData);
            }
        }

        /// <summary>
        /// フィルタ　シリーズ
        /// </summary>
        public bool IsSeriesFiltered
        {
            get
            {
                // Counts unchecked entries, so the column counts as filtered as soon as one value
                // is unchecked. For example, three values with one cleared give a count of 1 and
                // therefore true. An empty list, or one with every entry checked, gives false.
                if (this.SeriesFilterList.Where((bps) => bps.Bool is false).Count() <= 0)
                {
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// フィルタ　型式
        /// </summary>
        public bool IsModelFiltered
        {
            get
            {
                // Same rule as IsSeriesFiltered, applied to the model (alias) entries.
                if (this.ModelFilterList.Where((bps) => bps.Bool is false).Count() <= 0)
                {
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// フィルタ　製品型名
        /// </summary>
        public bool IsProductCodeFiltered
        {
            get
            {
                // Same rule applied to the product code entries. The four product-column flags are
                // re-announced by RefreshView.
                if (this.ProductCodeFilterList.Where((bps) => bps.Bool is false).Count() <= 0)
                {
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// フィルタ　主回路電源
        /// </summary>
        public bool IsAcVoltFiltered
        {
            get
            {
                if (this.AcVoltFilterList.Where((bps) => bps.Bool is false).Count() <= 0)
                {
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// フィルタ　回生抵抗
        /// </summary>
        public bool IsRegResistanceFiltered
        {
            get
            {
                if (this.RegResistanceFilterList.Where((bps) => bps.Bool is false).Count() <= 0)
                {
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// フィルタ　適用モータ最大電流
        /// </summary>
        public bool IsMotorAmMaxFiltered
        {
            get
            {
                if (this.MotorAmMaxFilterList.Where((bps) => bps.Bool is false).Count() <= 0)
                {
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// フィルタ　アンプシリーズ
        /// </summary>
        public ICollectionView AmpSeriesCollectionView => this.viewSeriesSource.View;

        /// <summary>
        /// フィルタ　アンプシリーズ
        /// </summary>
        public ObservableCollection<AmpSeriesInfo> FilteringCustomersForSeries
        {
            set
            {
                // Assigning Source gives the CollectionViewSource a new view, so PropertyChanged
                // for AmpSeriesCollectionView is raised to make bindings fetch it again. This
                // write-only property is set in this class only from the constructor's queued
                // action.
                this.viewSeriesSource.Source = value;
                this.viewSeriesSource.View.Refresh();
                this.OnPropertyChanged(() => this.AmpSeriesCollectionView);
            }
        }

        /// <summary>
        /// フィルタ　アンプ製品
        /// </summary>
        public ICollectionView AmpProductCollectionView => this.viewSource.View;

        /// <summary>
        /// フィルタ　アンプ製品
        /// </summary>
        public ObservableCollection<AmpProductInfo> FilteringCustomers
        {
            set
            {
                // Product counterpart of FilteringCustomersForSeries. It is set here once, with
                // ampProductInfoList, whose later in-place changes the view then follows.
                this.viewSource.Source = value;
                this.viewSource.View.Refresh();
                this.OnPropertyChanged(() => this.AmpProductCollectionView);
            }
        }
        #endregion

        #region フィルタ情報
        /// <summary>
        /// フィルタリストの列No.
        /// </summary>
        public enum ColumnNo : byte
        {
            /// <summary>シリーズ</summary>
            Series,

            /// <summary>型式</summary>
            Model,

            /// <summary>製品型名</summary>
            ProductCode,

            /// <summary>主回路電源</summary>
            AcVolt,

            /// <summary>回生抵抗/抵抗器ユニット</summary>
            RegResistance,

            /// <summary>適用モータ最大電流</summary>
            MotorAmMax
        }
        #endregion

        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public DriveModuleSelectDialogVm()
        {
            // Title is read here, before any object initializer on the caller's side can set
            // IsAddMode, so this entry log uses the title for IsAddMode false.
            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択)開始", 1);
            this.AmpProductGridDoubleClickCommand = new DelegateCommand(this.ExecuteAmpProductGridDoubleClickCommand);
            this.SelectedAmpDeleteCommand = new DelegateCommand(this.ExecuteSelectedAmpDeleteCommand);
            // OK is guarded by CanExecuteOkCommand. Code here that adds to or removes from
            // SelectedAmpProductList is followed by RaiseCanExecuteChanged, so the button
            // re-queries its state.
            this.OkCommand = new DelegateCommand(this.ExecuteOkCommand, this.CanExecuteOkCommand);
            this.CancelCommand = new DelegateCommand(this.ExecuteCancelCommand);

            // Fills ampSeriesInfoList and the series and model filter entries. It works only on
            // collections, not on the views, which do not exist yet at this point.
            this.LoadSeriesFromDb();

            // Queued rather than run inline. The action uses viewSeriesSource, which is created
            // further down this constructor, so it depends on the dispatcher running it after the
            // constructor has returned.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Normal, new Action(() =>
            {
                // シリーズのリスト更新
                this.FilteringCustomersForSeries = this.ampSeriesInfoList;
            }));

            // Same ordering dependency, here on viewSource. ampProductInfoList is still empty at
            // this point because no series has been selected yet.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Normal, new Action(() =>
            {
                // アンプ製品の集合を更新（初回）
                this.FilteringCustomers = this.ampProductInfoList;
            }));

            this.viewSeriesSource = new CollectionViewSource();
            // Removing the handler before adding it guarantees the filter handler is subscribed
            // only once.
            this.viewSeriesSource.Filter -= this.SeriesFilterMethod;
            this.viewSeriesSource.Filter += this.SeriesFilterMethod;
            // Series are sorted by display name, and then by alias within the same name.
            this.viewSeriesSource.SortDescriptions.Add(new SortDescription(nameof(AmpSeriesInfo.AmpSeriesViewName), ListSortDirection.Ascending));
            this.viewSeriesSource.SortDescriptions.Add(new SortDescription(nameof(AmpSeriesInfo.Alias), ListSortDirection.Ascending));

            this.viewSource = new CollectionViewSource();
            this.viewSource.Filter -= this.FilterMethod;
            this.viewSource.Filter += this.FilterMethod;
            // Products are sorted by code, then supply voltage, then regenerative resistance, then
            // MotorAmMaxForSort. The last key is a separate property from MotorAmMaxView, the
            // string that the filter and the search use.
            this.viewSource.SortDescriptions.Add(new SortDescription(nameof(AmpProductInfo.ProductCode), ListSortDirection.Ascending));
            this.viewSource.SortDescriptions.Add(new SortDescription(nameof(AmpProductInfo.AcVolt), ListSortDirection.Ascending));
            this.viewSource.SortDescriptions.Add(new SortDescription(nameof(AmpProductInfo.RegResistance), ListSortDirection.Ascending));
            this.viewSource.SortDescriptions.Add(new SortDescription(nameof(AmpProductInfo.MotorAmMaxForSort), ListSortDirection.Ascending));

            // The popup and check-all commands take the target column in their parameter, as a
            // ColumnNo name or number; see FilterPopupOpenCloseCommandExecute for how it is
            // parsed.
            this.FilterPopupOpenCloseCommand = new DelegateCommand(this.FilterPopupOpenCloseCommandExecute);
            this.FilterPopupCloseCommand = new DelegateCommand(this.FilterPopupCloseCommandExecute);
            this.FilterNoDataPopupOpenCloseCommand = new DelegateCommand(this.FilterNoDataPopupOpenCloseCommandExecute);
            this.FilterNoDataPopupCloseCommand = new DelegateCommand(this.FilterNoDataPopupCloseCommandExecute);
            this.FilterAllCheckCommand = new DelegateCommand(this.FilterAllCheckCommandExecute);
            this.FilterAllClearCommand = new DelegateCommand(this.FilterAllClearCommandExecute);
        }
        #endregion

        #region メソッド
        /// <summary>
        /// 閉じる前のパネルを開く内容
        /// </summary>
        /// <param name="closeReason">閉じる要因</param>
        /// <returns>閉じる：false</returns>
        public override bool Closing([SuppressMessage("Style", "IDE0060:未使用のパラメーターを削除します", Justification = "引数が未使用のため")] Types.Enums.CloseReason closeReason = Types.Enums.CloseReason.Succession)
        {
            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択)終了", 1);
            // Logs the end of the dialog and returns false whatever closeReason is passed; the
            // parameter is not read.
            return false;
        }

        /// <summary>
        /// データグリッドのアンプ情報のダブルクリック
        /// </summary>
        private void ExecuteAmpProductGridDoubleClickCommand()
        {
            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択):アンプダブルクリック開始", 1);

            // With no grid selection there is nothing to copy, so the event is logged as abnormal
            // and nothing is added.
            if (this.SelectedAmpProduct == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, this.Title + "ダイアログ(アンプ選択):アンプダブルクリック終了(対象取得不可)", 1);
                return;
            }

            if (this.IsAddMode)
            {
                // In add mode the 32-connection cap counts the devices already being edited (the
                // non-null EditDevices slots) plus the picks made in this dialog. For example, 30
                // devices and 1 pick give 31, so one more pick is accepted; the next click sees 32
                // and shows the error.
                int deviceAmpNum = WelvarexManager.Instance.EditDevices.Count(x => x != null);
                if (this.SelectedAmpProductList.Count + deviceAmpNum >= 32)
                {
                    // SingleOrDefault yields null when no window is active, and null is then
                    // passed as the message dialog's owner.
                    Window activeWindow = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
                    _ = MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgExceedsDevice, activeWindow);
                    return;
                }
            }
            else
            {
                // Outside add mode, only the picks made in this dialog count toward the same limit
                // of 32. The message's format placeholder is filled with an empty string.
                int targetVal = 32;
                if (this.SelectedAmpProductList.Count >= targetVal)
                {
                    Window activeWindow = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
                    _ = MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, string.Format(Resources.MsgErrorNumberOfConnectionsExceeded, string.Empty), activeWindow);
                    return;
                }
            }

            // A new instance holding only the series name and the product code is added. The same
            // catalogue product can therefore be picked several times, and each pick becomes a
            // separate list entry.
            var selectedAmpProduct = new AmpProductInfo
            {
                AmpSeriesName = this.SelectedAmpProduct.AmpSeriesName,
                ProductCode = this.SelectedAmpProduct.ProductCode
            };

            this.SelectedAmpProductList.Add(selectedAmpProduct);

            // OK ボタンのコマンドを発行
            this.OkCommand.RaiseCanExecuteChanged();

            // 削除ボタンのコマンドを発行
            this.SelectedAmpDeleteCommand.RaiseCanExecuteChanged();

            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択):アンプダブルクリック終了", 1);
        }

        /// <summary>
        /// アンプ削除コマンド
        /// </summary>
        /// <param name="obj">オブジェクト</param>
        private void ExecuteSelectedAmpDeleteCommand(object obj)
        {
            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択):削除(ゴミ箱)開始", 1);

            // An empty delete list only logs and returns, leaving the OK state as it was.
            if (this.DeleteTargetAmpList.Count == 0)
            {
                P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択):削除(ゴミ箱)終了(対象なし)", 1);
                return;
            }

            // 要素削除による添え字ずれを回避するため末尾から削除
            for (int i = this.DeleteTargetAmpList.Count - 1; i >= 0; i--)
            {
                // Remove matches by AmpProductInfo's equality, and its bool result is discarded,
                // so a target that is not in the selection is skipped without error.
                _ = this.SelectedAmpProductList.Remove(this.DeleteTargetAmpList[i]);
            }

            // Clearing the targets prevents a later delete from acting again on entries that were
            // already removed.
            this.DeleteTargetAmpList.Clear();

            // OK ボタンのコマンドを発行
            this.OkCommand.RaiseCanExecuteChanged();

            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択):削除(ゴミ箱)終了", 1);
        }

        /// <summary>
        /// Okボタンの処理
        /// </summary>
        /// <param name="obj">オブジェクト</param>
        private void ExecuteOkCommand(object obj)
        {
            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択):登録開始", 1);
            // DialogResult is set before the window closes, so the caller reads true once the
            // dialog is gone.
            this.DialogResult = true;
            this.CloseDialogWindow(this);
            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択):登録終了", 1);
        }

        private bool CanExecuteOkCommand(object arg)
        {
            // OK is enabled only while at least one module has been picked.
            return this.SelectedAmpProductList.Count > 0;
        }

        /// <summary>
        /// Cancelボタンの処理
        /// </summary>
        private void ExecuteCancelCommand()
        {
            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択):キャンセル開始", 1);
            // Setting false makes the caller treat the dialog as cancelled.
            this.DialogResult = false;
            this.CloseDialogWindow(this);
            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ(アンプ選択):キャンセル終了", 1);
        }

        /// <summary>
        /// Dbからセレクタリストの作成
        /// </summary>
        private void LoadSeriesFromDb()
        {
            var welvarexManager = WelvarexManager.Instance;

            // The catalogue is walked with ForEach, and only products whose ProductCode passes
            // IsSeriesExisit are kept for display.
            var drive = welvarexManager.GetProductInfoDB();

            var viewAmpProductInfoList = new List<AmpProductInfo>();

            drive.ForEach(x =>
            {
                if (SeriesInfo.Instance.IsSeriesExisit(x.ProductCode))
                {
                    viewAmpProductInfoList.Add(x);
                }
            });

            // Groups by the (AmpSeriesViewName, Alias) pair using value-tuple equality, so each
            // distinct pair becomes one series entry. For example, products P1 (X, m1), P2 (X, m1)
            // and P3 (X, m2) yield two entries: (X, m1) holding P1 and P2, and (X, m2) holding P3.
            List<IGrouping<(string aliasSeriesName, string type), AmpProductInfo>> group =
                viewAmpProductInfoList.GroupBy(x => (aliasSeriesName: x.AmpSeriesViewName, type: x.Alias)).ToList();

            foreach (var itemGroup in group)
            {
                // ampSeriesInfoList is not cleared first, so entries accumulate if this method
                // runs more than once. In this class it is called only from the constructor.
                this.ampSeriesInfoList.Add(new AmpSeriesInfo()
                {
                    AmpSeriesViewName = itemGroup.Key.aliasSeriesName,// シリーズグループのキー
                    Alias = itemGroup.Key.type,
                    AmpProductInfoList = new ObservableCollection<AmpProductInfo>(itemGroup.ToList())
                });
            }

            // Filter用のシリーズ作成
            var query = this.ampSeriesInfoList.GroupBy(x => x.AmpSeriesViewName);
            // The series filter gets one checked entry per distinct display name, and the model
            // filter gets one per distinct alias. With the example above, that is X for series and
            // m1 and m2 for model.
            this.CreateFilterSeriesList(this.SeriesFilterList, query);

            // Filter用の型式作成
            query = this.ampSeriesInfoList.GroupBy(x => x.Alias);
            // selectedAmpSeries is still null here, so the following UpdateProductListAndFilter
            // call leaves the product list empty and clears the four product filter lists.
            this.CreateFilterSeriesList(this.ModelFilterList, query);

            // Filter用の製品型名・主回路電源・回生抵抗・適用モータ最大電流
            this.UpdateProductListAndFilter(this.selectedAmpSeries);
        }

        /// <summary>
        /// フィルタ　ポップアップ開閉コマンド
        /// </summary>
        /// <param name="columnNo">ポップアップ対象列</param>
        [SuppressMessage("Style", "IDE0066:switch 式に変換します", Justification = "<保留中>")]
        private void FilterPopupOpenCloseCommandExecute(object columnNo)
        {
            // columnNo must be non-null because ToString is called on it. Enum.TryParse is
            // case-sensitive and accepts a member name such as "AcVolt" or a number such as "3".
            // An undefined number such as "9" still parses but falls to the default branch and
            // changes nothing.
            if (!Enum.TryParse(columnNo.ToString(), out ColumnNo fileterColumnNo))
            {
                return;
            }

            switch (fileterColumnNo)
            {
                case ColumnNo.Series:
                    // Toggling goes through the property, so its setter refreshes the view and
                    // notifies the popup binding.
                    this.IsSeriesPopupOpen = !this.IsSeriesPopupOpen;
                    break;

                case ColumnNo.Model:
                    this.IsModelPopupOpen = !this.IsModelPopupOpen;
                    break;

                case ColumnNo.ProductCode:
                    this.IsProductCodePopupOpen = !this.IsProductCodePopupOpen;
                    break;

                case ColumnNo.AcVolt:
                    this.IsAcVoltPopupOpen = !this.IsAcVoltPopupOpen;
                    break;

                case ColumnNo.RegResistance:
                    this.IsRegResistancePopupOpen = !this.IsRegResistancePopupOpen;
                    break;

                case ColumnNo.MotorAmMax:
                    this.IsMotorAmMaxPopupOpen = !this.IsMotorAmMaxPopupOpen;
                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// フィルタ　ポップアップ（通常）クローズコマンド
        /// </summary>
        /// <param name="columnNo">ポップアップ対象列</param>
        [SuppressMessage("Style", "IDE0066:switch 式に変換します", Justification = "<保留中>")]
        private void FilterPopupCloseCommandExecute(object columnNo)
        {
            if (!Enum.TryParse(columnNo.ToString(), out ColumnNo fileterColumnNo))
            {
                return;
            }

            switch (fileterColumnNo)
            {
                case ColumnNo.Series:
                    // Close sets false rather than toggling, so repeating it leaves the popup
                    // closed.
                    this.IsSeriesPopupOpen = false;
                    break;

                case ColumnNo.Model:
                    this.IsModelPopupOpen = false;
                    break;

                case ColumnNo.ProductCode:
                    this.IsProductCodePopupOpen = false;
                    break;

                case ColumnNo.AcVolt:
                    this.IsAcVoltPopupOpen = false;
                    break;

                case ColumnNo.RegResistance:
                    this.IsRegResistancePopupOpen = false;
                    break;

                case ColumnNo.MotorAmMax:
                    this.IsMotorAmMaxPopupOpen = false;
                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// フィルタ　ポップアップ検索無し開閉コマンド
        /// </summary>
        /// <param name="columnNo">ポップアップ対象列</param>
        [SuppressMessage("Style", "IDE0066:switch 式に変換します", Justification = "<保留中>")]
        private void FilterNoDataPopupOpenCloseCommandExecute(object columnNo)
        {
            // Uses the same parsing rule as FilterPopupOpenCloseCommandExecute, but toggles the
            // no-data variant of each popup flag.
            if (!Enum.TryParse(columnNo.ToString(), out ColumnNo fileterColumnNo))
            {
                return;
            }

            switch (fileterColumnNo)
            {
                case ColumnNo.Series:
                    this.IsSeriesPopupOpenNoData = !this.IsSeriesPopupOpenNoData;
                    break;

                case ColumnNo.Model:
                    this.IsModelPopupOpenNoData = !this.IsModelPopupOpenNoData;
                    break;

                case ColumnNo.ProductCode:
                    // The product code column's no-data flag is named IsProductPopupOpenNoData,
                    // unlike its normal flag, IsProductCodePopupOpen.
                    this.IsProductPopupOpenNoData = !this.IsProductPopupOpenNoData;
                    break;

                case ColumnNo.AcVolt:
                    this.IsAcVoltPopupOpenNoData = !this.IsAcVoltPopupOpenNoData;
                    break;

                case ColumnNo.RegResistance:
                    this.IsRegResistancePopupOpenNoData = !this.IsRegResistancePopupOpenNoData;
                    break;

                case ColumnNo.MotorAmMax:
                    this.IsMotorAmMaxPopupOpenNoData = !this.IsMotorAmMaxPopupOpenNoData;
                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// フィルタ　ポップアップ検索無し検索結果クローズコマンド
        /// </summary>
        /// <param name="columnNo">ポップアップ対象列</param>
        [SuppressMessage("Style", "IDE0066:switch 式に変換します", Justification = "<保留中>")]
        private void FilterNoDataPopupCloseCommandExecute(object columnNo)
        {
            // Same parsing rule again; here the no-data flag is forced to false rather than
            // toggled.
            if (!Enum.TryParse(columnNo.ToString(), out ColumnNo fileterColumnNo))
            {
                return;
            }

            switch (fileterColumnNo)
            {
                case ColumnNo.Series:
                    this.IsSeriesPopupOpenNoData = false;
                    break;

                case ColumnNo.Model:
                    this.IsModelPopupOpenNoData = false;
                    break;

                case ColumnNo.ProductCode:
                    this.IsProductPopupOpenNoData = false;
                    break;

                case ColumnNo.AcVolt:
                    this.IsAcVoltPopupOpenNoData = false;
                    break;

                case ColumnNo.RegResistance:
                    this.IsRegResistancePopupOpenNoData = false;
                    break;

                case ColumnNo.MotorAmMax:
                    this.IsMotorAmMaxPopupOpenNoData = false;
                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// フィルタ　全チェックコマンド
        /// </summary>
        /// <param name="columnNo">ポップアップ対象列</param>
        [SuppressMessage("Style", "IDE0066:switch 式に変換します", Justification = "<保留中>")]
        private void FilterAllCheckCommandExecute(object columnNo)
        {
            if (!Enum.TryParse(columnNo.ToString(), out ColumnNo fileterColumnNo))
            {
                return;
            }

            // Starts empty, so an undefined column number that still parsed leaves nothing to
            // change.
            List<BooleanStringPair> targetFilterList = new List<BooleanStringPair>();

            switch (fileterColumnNo)
            {
                case ColumnNo.Series:
                    // Each case copies the entries into a new list, so the loop below walks a
                    // snapshot that is not affected if the ObservableCollection changes during the
                    // loop.
                    targetFilterList = new List<BooleanStringPair>(this.SeriesFilterList);
                    break;

                case ColumnNo.Model:
                    targetFilterList = new List<BooleanStringPair>(this.ModelFilterList);
                    break;

                case ColumnNo.ProductCode:
                    targetFilterList = new List<BooleanStringPair>(this.ProductCodeFilterList);
                    break;

                case ColumnNo.AcVolt:
                    targetFilterList = new List<BooleanStringPair>(this.AcVoltFilterList);
                    break;

                case ColumnNo.RegResistance:
                    targetFilterList = new List<BooleanStringPair>(this.RegResistanceFilterList);
                    break;

                case ColumnNo.MotorAmMax:
                    targetFilterList = new List<BooleanStringPair>(this.MotorAmMaxFilterList);
                    break;

                default:
                    break;
            }

            foreach (var targetFilter in targetFilterList)
            {
                // Every entry of the column is checked, so afterwards that column's Is...Filtered
                // getter evaluates to false.
                targetFilter.Bool = true;
            }

            // The series and model columns filter the series view. The other four columns, and any
            // undefined parsed number, refresh the product view.
            switch (fileterColumnNo)
            {
                case ColumnNo.Series:
                case ColumnNo.Model:
                    this.viewSeriesSource.View.Refresh();
                    break;

                default:
                    this.viewSource.View.Refresh();
                    break;
            }
        }

        /// <summary>
        /// フィルタ　全クリアコマンド
        /// </summary>
        /// <param name="columnNo">ポップアップ対象列</param>
        [SuppressMessage("Style", "IDE0066:switch 式に変換します", Justification = "<保留中>")]
        private void FilterAllClearCommandExecute(object columnNo)
        {
            // Mirror of FilterAllCheckCommandExecute, but every entry is unchecked. Once a column
            // is fully cleared, the Any check in its filter helper finds no match, so the affected
            // view shows no rows at all.
            if (!Enum.TryParse(columnNo.ToString(), out ColumnNo fileterColumnNo))
            {
                return;
            }

            List<BooleanStringPair> targetFilterList = new List<BooleanStringPair>();

            switch (fileterColumnNo)
            {
                case ColumnNo.Series:
                    targetFilterList = new List<BooleanStringPair>(this.SeriesFilterList);
                    break;

                case ColumnNo.Model:
                    targetFilterList = new List<BooleanStringPair>(this.ModelFilterList);
                    break;

                case ColumnNo.ProductCode:
                    targetFilterList = new List<BooleanStringPair>(this.ProductCodeFilterList);
                    break;

                case ColumnNo.AcVolt:
                    targetFilterList = new List<BooleanStringPair>(this.AcVoltFilterList);
                    break;

                case ColumnNo.RegResistance:
                    targetFilterList = new List<BooleanStringPair>(this.RegResistanceFilterList);
                    break;

                case ColumnNo.MotorAmMax:
                    targetFilterList = new List<BooleanStringPair>(this.MotorAmMaxFilterList);
                    break;

                default:
                    break;
            }

            foreach (var targetFilter in targetFilterList)
            {
                targetFilter.Bool = false;
            }

            switch (fileterColumnNo)
            {
                case ColumnNo.Series:
                case ColumnNo.Model:
                    this.viewSeriesSource.View.Refresh();
                    break;

                default:
                    this.viewSource.View.Refresh();
                    break;
            }
        }

        /// <summary>
        /// フィルタ　CollectionView のフィルタ処理
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">FilterEventArgsオブジェクト</param>
        private void SeriesFilterMethod(object sender, FilterEventArgs e)
        {
            // Items that are not AmpSeriesInfo are accepted without filtering. A series entry must
            // pass the series column, the model column and the text search together.
            var item = e.Item as AmpSeriesInfo;
            if (item != null)
            {
                e.Accepted = this.IsSeriesEnabled(item) && this.IsModelEnabled(item) && this.SearchSeriesTextEnabled(item);
                return;
            }

            e.Accepted = true;
        }

        /// <summary>
        /// フィルタ　CollectionView のフィルタ処理
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">FilterEventArgsオブジェクト</param>
        private void FilterMethod(object sender, FilterEventArgs e)
        {
            // A product must pass all four column filters and the text search. && stops at the
            // first check that fails.
            var item = e.Item as AmpProductInfo;
            if (item != null)
            {
                e.Accepted = this.IsProductCodeEnabled(item) && this.IsAcVoltEnabled(item) && this.IsRegResistanceEnabled(item) && this.IsMotorAmMaxEnabled(item) && this.SearchTextEnabled(item);
                return;
            }

            e.Accepted = true;
        }

        /// <summary>
        /// フィルタ　シリーズで絞り込み
        /// </summary>
        /// <param name="item">アンプ製品情報</param>
        /// <returns>結果</returns>
        private bool IsSeriesEnabled(AmpSeriesInfo item)
        {
            // An entry is shown only if its display name equals the text of a checked filter
            // entry. With an empty or fully unchecked filter list nothing matches, so nothing is
            // shown.
            return this.SeriesFilterList.Any(x => x.Bool && x.String == item.AmpSeriesViewName);
        }

        /// <summary>
        /// フィルタ　型式で絞り込み
        /// </summary>
        /// <param name="item">アンプ製品情報</param>
        /// <returns>結果</returns>
        private bool IsModelEnabled(AmpSeriesInfo item)
        {
            // Same rule as IsSeriesEnabled, compared against the entry's alias.
            return this.ModelFilterList.Any(x => x.Bool && x.String == item.Alias);
        }

        /// <summary>
        /// フィルタ　製品型名で絞り込み
        /// </summary>
        /// <param name="item">アンプ製品情報</param>
        /// <returns>結果</returns>
        private bool IsProductCodeEnabled(AmpProductInfo item)
        {
            // Same rule, compared against ProductCode with ==.
            return this.ProductCodeFilterList.Any(x => x.Bool && x.String == item.ProductCode);
        }

        /// <summary>
        /// フィルタ　主回路電源で絞り込み
        /// </summary>
        /// <param name="item">アンプ製品情報</param>
        /// <returns>結果</returns>
        private bool IsAcVoltEnabled(AmpProductInfo item)
        {
            foreach (var filter in this.AcVoltFilterList)
            {
                // string.Equals is an ordinal, case-sensitive match, so "a" and "A" count as
                // different values.
                if (filter.Bool && filter.String.Equals(item.AcVolt))
                {
                    return true;
                }
            }

            // With no checked entry equal to AcVolt, including an empty or fully cleared list, the
            // product is hidden.
            return false;
        }

        /// <summary>
        /// フィルタ　回生抵抗で絞り込み
        /// </summary>
        /// <param name="item">アンプ製品情報</param>
        /// <returns>結果</returns>
        private bool IsRegResistanceEnabled(AmpProductInfo item)
        {
            foreach (var filter in this.RegResistanceFilterList)
            {
                // Same ordinal match, against RegResistance.
                if (filter.Bool && filter.String.Equals(item.RegResistance))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// フィルタ　適用モータ最大電流で絞り込み
        /// </summary>
        /// <param name="item">アンプ製品情報</param>
        /// <returns>結果</returns>
        private bool IsMotorAmMaxEnabled(AmpProductInfo item)
        {
            foreach (var filter in this.MotorAmMaxFilterList)
            {
                // Matches against MotorAmMaxView, the display string, not against the
                // MotorAmMaxForSort value used for sorting.
                if (filter.Bool && filter.String.Equals(item.MotorAmMaxView))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// フィルタ　再集計を呼び出す処理
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">イベンドハンドル</param>
        private void RefreshSeriesView(object sender, EventArgs e)
        {
            // Subscribed to each series and model filter entry's check-state event. It re-runs the
            // series filter and re-announces IsSeriesFiltered and IsModelFiltered, which are
            // computed getters with no change notification of their own.
            this.viewSeriesSource.View.Refresh();
            this.OnPropertyChanged(() => this.IsSeriesFiltered);
            this.OnPropertyChanged(() => this.IsModelFiltered);
        }

        /// <summary>
        /// フィルタ　再集計を呼び出す処理
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">イベントパラメータ</param>
        private void RefreshView(object sender, EventArgs e)
        {
            // Product-column counterpart of RefreshSeriesView. It is also called from the
            // SelectedAmpSeries setter after the product filters are rebuilt.
            this.viewSource.View.Refresh();
            this.OnPropertyChanged(() => this.IsProductCodeFiltered);
            this.OnPropertyChanged(() => this.IsAcVoltFiltered);
            this.OnPropertyChanged(() => this.IsRegResistanceFiltered);
            this.OnPropertyChanged(() => this.IsMotorAmMaxFiltered);
        }

        /// <summary>
        /// フィルタ　シリーズで絞り込み
        /// </summary>
        /// <param name="item">アンプ製品情報</param>
        /// <returns>結果</returns>
        private bool SearchSeriesTextEnabled(AmpSeriesInfo item)
        {
            // A null, empty or whitespace-only search shows every entry.
            if (string.IsNullOrWhiteSpace(this.SearchSeriesText))
            {
                return true;
            }

            // Otherwise the text has to occur in the display name or in the alias. For example,
            // "ab" hits a display name of "XAB-1".
            bool a = this.IsHitSearchText(item.AmpSeriesViewName, this.SearchSeriesText);
            bool b = this.IsHitSearchText(item.Alias, this.SearchSeriesText);
            return a || b;
        }

        /// <summary>
        /// フィルタ　一つのフィルタテキストで絞り込み
        /// </summary>
        /// <param name="item">アンプ製品情報</param>
        /// <returns>結果</returns>
        private bool SearchTextEnabled(AmpProductInfo item)
        {
            // The search text passes if it occurs in any of the four displayed product values, so
            // one box searches across all columns. For example, "200" hits an AcVolt of "X200Y".
            if (string.IsNullOrWhiteSpace(this.SearchText))
            {
                return true;
            }

            bool a = this.IsHitSearchText(item.ProductCode, this.SearchText);
            bool b = this.IsHitSearchText(item.AcVolt, this.SearchText);
            bool c = this.IsHitSearchText(item.RegResistance, this.SearchText);
            bool d = this.IsHitSearchText(item.MotorAmMaxView, this.SearchText);
            return a || b || c || d;
        }

        /// <summary>
        /// 文字検索
        /// </summary>
        /// <param name="subject">検索対象</param>
        /// <param name="seriesText">検索文字列</param>
        private bool IsHitSearchText(string subject, string seriesText)
        {
            // A null or blank field never matches.
            if (string.IsNullOrWhiteSpace(subject))
            {
                return false;
            }

            // Case-insensitive ordinal substring test. The search text is not trimmed, so " ab"
            // with a leading space matches only where a space comes right before "ab".
            return subject.IndexOf(seriesText, StringComparison.OrdinalIgnoreCase) >= 0;
        }

        /// <summary>
        /// シリーズ選択に応じてアンプ製品情報マスターのリストとフィルタを更新するメソッド
        /// </summary>
        /// <param name="selectedAmpSeries">アンプ製品情報</param>
        private void UpdateProductListAndFilter(AmpSeriesInfo selectedAmpSeries)
        {
            // Cleared in place because this instance is viewSource's source; assigning a new
            // collection to the field would leave the view showing the old one.
            this.ampProductInfoList.Clear(); // リストをクリア

            // A null series, or one with no product list, leaves the product list empty, so all
            // four product filter lists end up empty as well.
            if (selectedAmpSeries is not null && selectedAmpSeries.AmpProductInfoList is not null)
            {
                // シリーズに存在するアンプ製品一覧を追加
                foreach (AmpProductInfo item in selectedAmpSeries.AmpProductInfoList)
                {
                    this.ampProductInfoList.Add(item);
                }
            }

            // 現在シリーズに紐づく製品型名・主回路電源・回生抵抗・適用モータ最大電流のフィルタを更新
            var query = this.ampProductInfoList.GroupBy(x => x.ProductCode);
            // Each product column gets one checked entry per distinct value among the chosen
            // series' products. For example, AcVolt values A, A and B give two entries, A and B.
            this.CreateFilterProductList(this.ProductCodeFilterList, query);

            query = this.ampProductInfoList.GroupBy(x => x.AcVolt);
            this.CreateFilterProductList(this.AcVoltFilterList, query);

            query = this.ampProductInfoList.GroupBy(x => x.RegResistance);
            this.CreateFilterProductList(this.RegResistanceFilterList, query);

            query = this.ampProductInfoList.GroupBy(x => x.MotorAmMaxView);
            this.CreateFilterProductList(this.MotorAmMaxFilterList, query);
        }

        /// <summary>
        /// フィルタ情報作成（シリーズ専用）
        /// </summary>
        /// <param name="filterList">フィルタ対象リスト</param>
        /// <param name="query">作成用リスト</param>
        private void CreateFilterSeriesList(ObservableCollection<BooleanStringPair> filterList, IEnumerable<IGrouping<string, AmpSeriesInfo>> query)
        {
            // Clearing first makes the list hold only the given groups. GroupBy yields keys in
            // order of first appearance, and that becomes the order of the entries.
            filterList.Clear();
            foreach (var group in query)
            {
                // A key already in the list, compared as a string, is skipped.
                if (!filterList.Any(x => x.String == group.Key))
                {
                    // New entries start checked, so a freshly built column filters nothing out.
                    BooleanStringPair bps = new BooleanStringPair(true, group.Key);

                    // Removing then adding ensures exactly one RefreshSeriesView subscription per
                    // entry, so toggling its check state refreshes the series view once.
                    bps.FilterCheckStateChangeEvent -= this.RefreshSeriesView;
                    bps.FilterCheckStateChangeEvent += this.RefreshSeriesView;
                    filterList.Add(bps);
                }
            }
        }

        /// <summary>
        /// フィルタ情報作成（アンプ製品情報専用）
        /// </summary>
        /// <param name="filterList">フィルタ対象リスト</param>
        /// <param name="query">作成用リスト</param>
        private void CreateFilterProductList(ObservableCollection<BooleanStringPair> filterList, IEnumerable<IGrouping<string, AmpProductInfo>> query)
        {
            // Same rebuild as CreateFilterSeriesList, for the four product columns.
            filterList.Clear();
            foreach (var group in query)
            {
                if (!filterList.Any(x => x.String == group.Key))
                {
                    BooleanStringPair bps = new BooleanStringPair(true, group.Key);

                    // Product entries are wired to RefreshView instead, so toggling one re-filters
                    // the product view and re-announces the product-column flags.
                    bps.FilterCheckStateChangeEvent -= this.RefreshView;
                    bps.FilterCheckStateChangeEvent += this.RefreshView;
                    filterList.Add(bps);
                }
            }
        }
        #endregion
    }
}
