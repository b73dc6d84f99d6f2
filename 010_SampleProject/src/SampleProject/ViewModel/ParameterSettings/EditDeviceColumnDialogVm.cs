/*
 * Lets the user split parameter names between a shown list and a hidden list and move them back
 * and forth. The constructor fills HiddenList with every key of either ObjectDatas or
 * ParameterDatas that is absent from the given list, and copies that list into ViewList. Selecting
 * in one list clears the selection in the other. Double-click in the hidden list appends the item
 * to ViewList, up to 32 entries, and delete moves an item back to the end of HiddenList.
 * IsCanceled starts true and becomes false only through the OK command, and both OK and Cancel
 * close the dialog.
 */
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;

namespace SampleProject.ViewModel.ParameterSettings
{
    /// <summary>表示項目の追加と削除のダイアログ画面ViewModel</summary>
    public class EditDeviceColumnDialogVm : DialogVmBase
    {
        // --- Fields ---
        /// <summary>選択された表示する項目</summary>
        private string selectedAddSubject;

        /// <summary>選択された表示されない項目</summary>
        private string selectedDeleteSubject;

        // --- Properties ---
        /// <summary>OptionDialogの選択結果</summary>
        public bool IsCanceled { get; private set; } = true;

        /// <summary>非表示の項目リスト</summary>
        public ObservableCollection<string> HiddenList { get; private set; } = new ObservableCollection<string>();

        /// <summary>表示の項目リスト</summary>
        public ObservableCollection<string> ViewList { get; private set; } = new ObservableCollection<string>();

        /// <summary>
        /// isEtherCatOnly picks where the names come from: ObjectDatas keys when true,
        /// ParameterDatas keys otherwise. HiddenList keeps the source's enumeration order, while
        /// ViewList keeps the caller's order, duplicates included.
        /// </summary>
        public EditDeviceColumnDialogVm(List<string> currentViewList, bool isEtherCatOnly)
        {
            P7Log.Print(P7LogTypes.Normal, "初期化開始");

            var params_ = new List<string>(); // パラメータ一覧
            if (isEtherCatOnly)
            {
                foreach (var param in PanatermManager.Instance.ObjectDatas.Keys) params_.Add(param);
            }
            else
            {
                foreach (var param in PanatermManager.Instance.ParameterDatas.Keys) params_.Add(param);
            }

            // 非表示リストを構築
            foreach (var paramName in params_)
            {
                // 全パラメータから表示リストにあるものを除外
                if (!currentViewList.Contains(paramName))
                {
                    // For example, with source keys A, B and C and currentViewList [B], HiddenList
                    // becomes [A, C] and ViewList becomes [B].
                    HiddenList.Add(paramName);
                }
            }

            // viewリストの中身をそのままViewListに登録
            foreach (string item in currentViewList)
            {
                ViewList.Add(item);
            }

            // Only DeleteCommand has a can-execute check, which is why both selection setters call
            // RaiseCanExecuteChanged; the two double-click commands rely on their own null checks
            // instead.
            DeleteCommand = new DelegateCommand(ExecuteDeleteCommand, CanDeleteSubjectItem);
            AddDoubleClickCommand = new DelegateCommand(() => ExecuteAddDoubleClickCommand());
            DeleteDoubleClickCommand = new DelegateCommand((arg) => ExecuteDeleteDoubleClickCommand(arg));
            OkCommand = new DelegateCommand(ExecuteOkCommand);
            CancelCommand = new DelegateCommand(ExecuteCancelCommand);

            P7Log.Print(P7LogTypes.Normal, "初期化終了");
        }

        /// <summary>ダイアログ名称</summary>
        public string Title { get { return Resources.ColumnAddAndDel; } }

        /// <summary>選択された表示する項目プロパティ</summary>
        public string SelectedAddSubject
        {
            get
            {
                return selectedAddSubject;
            }
            set
            {
                selectedAddSubject = value;
                // Clearing the other selection keeps at most one list selected. The delete button
                // depends only on SelectedDeleteSubject, so it turns off as soon as an item in the
                // hidden list is chosen.
                selectedDeleteSubject = null;
                OnPropertyChanged(() => SelectedAddSubject);    // 値を更新
                OnPropertyChanged(() => SelectedDeleteSubject); // 値を更新
                DeleteCommand.RaiseCanExecuteChanged();     // ボタン有効化状態を更新
            }
        }

        /// <summary>選択された表示されない項目プロパティ</summary>
        public string SelectedDeleteSubject
        {
            get
            {
                return selectedDeleteSubject;
            }
            set
            {
                // Mirror of the setter above: choosing a shown item clears the hidden-list
                // selection and enables DeleteCommand when the value is not null.
                selectedAddSubject = null;
                selectedDeleteSubject = value;
                OnPropertyChanged(() => SelectedAddSubject);    // 値を更新
                OnPropertyChanged(() => SelectedDeleteSubject); // 値を更新
                DeleteCommand.RaiseCanExecuteChanged();     // ボタン有効化状態を更新
            }
        }

        /// <summary>削除コマンドメソッド</summary>
        public DelegateCommand DeleteCommand { get; private set; }

        /// <summary>リストAddコマンドメソッド</summary>
        public DelegateCommand AddDoubleClickCommand { get; private set; }

        /// <summary>リストDeleteコマンドメソッド</summary>
        public DelegateCommand DeleteDoubleClickCommand { get; private set; }

        /// <summary>OKボタンコマンド</summary>
        public DelegateCommand OkCommand { get; private set; }

        /// <summary>キャンセルボタンコマンド</summary>
        public DelegateCommand CancelCommand { get; private set; }

        /// <summary>削除ボタンの有効／無効状態</summary>
        public bool IsEnableDelete
        {
            // Depends on the item count, not on the selection. It is re-raised after each add or
            // delete, so a binding sees the button disable once ViewList is empty.
            get { return ViewList.Count > 0; }
        }

        #region 各種イベント

        /// <summary>「削除」ボタンが押された場合の処理</summary>
        /// <param name="obj">引数</param>
        private void ExecuteDeleteCommand(object obj)
        {
            P7Log.Print(P7LogTypes.Normal, "項目削除開始");

            if (SelectedDeleteSubject == null
            || ViewList.Count == 0
            )
            {
                P7Log.Print(P7LogTypes.Normal, "項目削除終了(対象未選択)");
                return;
            }

            // The item goes to the end of HiddenList rather than back to its original position.
            HiddenList.Add(SelectedDeleteSubject);
            ViewList.Remove(SelectedDeleteSubject);

            // 削除ボタンの有効状態を更新
            this.OnPropertyChanged(() => IsEnableDelete);

            P7Log.Print(P7LogTypes.Normal, "項目削除終了");
        }

        /// <summary>リストから項目を削除できるか確認</summary>
        /// <param name="arg">引数</param>
        private bool CanDeleteSubjectItem(object arg)
        {
            return SelectedDeleteSubject != null;
        }

        /// <summary>リスト(項目が表示されないリスト)ダブルクリック処理</summary>
        private void ExecuteAddDoubleClickCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "項目追加(ダブルクリック)開始");

            if (SelectedAddSubject == null || HiddenList.Count == 0)
            {
                P7Log.Print(P7LogTypes.Normal, "項目追加終了(対象未選択)");
                return;
            }
            // 32 is the cap on shown items. With 32 already in ViewList, an error dialog is shown,
            // owned by the currently active window or by none when no window is active, and
            // nothing moves.
            if (ViewList.Count >= 32)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrOverMaxVisibleDeviceNum,
                    System.Windows.Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive));
                P7Log.Print(P7LogTypes.Normal, "項目追加終了(表示最大数オーバー");
                return;
            }

            // Moves the hidden-list selection to the end of ViewList and drops it from HiddenList.
            ViewList.Add(SelectedAddSubject);
            HiddenList.Remove(SelectedAddSubject);

            // 削除ボタンの有効状態を更新
            this.OnPropertyChanged(() => IsEnableDelete);

            P7Log.Print(P7LogTypes.Normal, "項目追加(ダブルクリック)終了");
        }

        /// <summary>リスト(項目を消すリスト)ダブルクリック処理</summary>
        /// <param name="arg">引数</param>
        private void ExecuteDeleteDoubleClickCommand(object arg)
        {
            P7Log.Print(P7LogTypes.Normal, "項目削除(ダブルクリック)開始");

            // Double-click in the shown list runs the same path as the delete button; the argument
            // is passed along but not used there.
            this.ExecuteDeleteCommand(arg);

            P7Log.Print(P7LogTypes.Normal, "項目削除(ダブルクリック)終了");
        }

        /// <summary>「OK」ボタンが押された場合の処理</summary>
        private void ExecuteOkCommand()
        {
            // OK is the only path that sets IsCanceled to false before closing.
            IsCanceled = false;
            CloseDialogWindow(this);
        }

        /// <summary>「キャンセル」ボタンが押された場合の処理</summary>
        private void ExecuteCancelCommand()
        {
            IsCanceled = true;
            CloseDialogWindow(this);
        }

        #endregion
    }
}
