/*
 * Backs the difference-list dialog, which switches between a parameter difference page and an
 * object difference page. Both page VMs are built when this VM is constructed, so their lists
 * reflect the data at that moment. Switching pages only changes which of the two instances
 * CurrentPageVm points to. The two show commands keep IsCheckedParameter and IsCheckedObject
 * mutually exclusive and raise the change notifications themselves, because these are plain
 * auto-properties. ExitCommand writes the dialog result to View, so View must be assigned before
 * it runs.
 */
using Gantry.Common;
using Gantry.ViewModel.Pages;
using System;


namespace Gantry.ViewModel.Dialogs
{
    /// <summary>
    /// 差分一覧確認ダイアログのVM
    /// </summary>
    public class DifferenceListDialogVm : SolveRex.ViewModel.ViewModelBase
    {
        /// <summary>
        /// パラメータページ
        /// </summary>
        private ParameterListPageVm parameterListPage = new ParameterListPageVm();

        /// <summary>
        /// オブジェクトページ
        /// </summary>
        private ObjectListPageVm objectListPage = new ObjectListPageVm();

        /// <summary>
        /// パラメータボタン押下フラグ
        /// </summary>
        public bool IsCheckedParameter { get; set; } = true;

        /// <summary>
        /// DifferenceListDialogVmクラスの初期化
        /// </summary>
        public DifferenceListDialogVm()
        {
            // Starts on the parameter page, matching IsCheckedParameter's initial true value; the
            // explicit notification is needed because CurrentPageVm's setter raises none.
            this.CurrentPageVm = this.parameterListPage;
            this.OnPropertyChanged(() => CurrentPageVm);

            this.ShowParameterListPageCommand = new DelegateCommand(this.ShowParameterListPageCommandExec);
            this.ShowObjectListPageCommand = new DelegateCommand(this.ShowObjectListPageCommandExec);
            this.ExitCommand = new DelegateCommand(this.ExitCommandExec);
        }

        /// <summary>
        /// ウインドウを閉じる要求イベント
        /// </summary>
        public event EventHandler<EventArgs> CloseWindowEvent;

        /// <summary>
        /// 現在表示中のページのViewModel
        /// </summary>
        public PageVMBase CurrentPageVm { get; set; }

        /// <summary>
        /// オブジェクトボタン押下フラグ
        /// </summary>
        public bool IsCheckedObject { get; set; }


        /// <summary>
        /// パラメータ一覧表示コマンド
        /// </summary>
        public DelegateCommand ShowParameterListPageCommand { get; private set; }

        /// <summary>
        /// オブジェクト一覧表示コマンド
        /// </summary>
        public DelegateCommand ShowObjectListPageCommand { get; private set; }

        /// <summary>
        /// 終了コマンド
        /// </summary>
        public DelegateCommand ExitCommand { get; private set; }

        /// <summary>
        /// ダイアログ
        /// </summary>
        public View.Dialogs.DifferenceListDialog View { get; set; }

        /// <summary>
        /// Expects the command parameter to be a boxed bool; a null or non-bool parameter makes the
        /// cast throw before the close event is raised.
        /// </summary>
        public void ExitCommandExec(object result)
        {
            this.View.DialogResult = (bool)result;
            this.CloseWindowEvent?.Invoke(this, null);
        }

        /// <summary>
        /// パラメータ情報表示列を表示に変更する操作
        /// </summary>
        private void ShowParameterListPageCommandExec()
        {
            // Swaps to the already-built parameter page; its list is not rebuilt, so repeated
            // switching shows the same rows.
            this.IsCheckedParameter = true;
            this.IsCheckedObject = false;
            this.OnPropertyChanged(() => IsCheckedParameter);
            this.OnPropertyChanged(() => IsCheckedObject);
            this.CurrentPageVm = this.parameterListPage;
            this.OnPropertyChanged(() => CurrentPageVm);
        }

        /// <summary>
        /// オブジェクト情報表示列を表示に変更する操作
        /// </summary>
        private void ShowObjectListPageCommandExec()
        {
            // Mirrors the parameter case: it clears IsCheckedParameter and shows the cached object
            // page.
            this.IsCheckedParameter = false;
            this.IsCheckedObject = true;
            this.OnPropertyChanged(() => IsCheckedParameter);
            this.OnPropertyChanged(() => IsCheckedObject);
            this.CurrentPageVm = this.objectListPage;
            this.OnPropertyChanged(() => CurrentPageVm);
        }
    }
}
