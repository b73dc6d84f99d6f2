/*
 * Collects one model-definition file path for each amp that has none, then loads those files and
 * reports which amps still lack a definition. Picking a file for the selected row also copies the
 * path to every row with the same product number. It then rechecks whether all rows have a path,
 * which enables the fix button. Fixing loads each distinct path once, replaces NoDbAmps with the
 * amps whose parameter database still cannot be found, and closes. Cancel closes and leaves
 * NoDbAmps as passed in.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.SeriesDefine;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.AmpConnect
{
    /// <summary>
    /// 機種定義(DB)のないアンプの接続ダイアログのViewModel
    /// ※アンプごとに機種定義ファイルを指定して読み込む。同じ品番のアンプには同じファイルを使う
    /// </summary>
    public class SeriesDefineUnknownAmpConnectDialogVm : DialogVmBase
    {
        // 機種定義ファイルのフィルター
        private readonly string dbFileFilter = @"PANATERM ver.7 DB File|*.db";

        /// <summary>
        /// Starts false, so the fix button stays disabled until UpdateFixCommandEnable runs, even
        /// for an empty list.
        /// </summary>
        private bool isEnableFixCommand;

        /// <summary>
        /// 機種定義のないアンプの行
        /// </summary>
        public class UnknownAmpItem : ViewModelBase
        {
            /// <summary>
            /// Empty means no file has been chosen yet; UpdateFixCommandEnable and
            /// ExecuteFixCommand both treat null or empty as unset.
            /// </summary>
            private string dbPath = string.Empty;

            public UnknownAmpItem(ServoAmp amp)
            {
                this.Amp = amp;
            }

            /// <summary>
            /// アンプ
            /// </summary>
            public ServoAmp Amp { get; }

            /// <summary>
            /// 指定した機種定義ファイル
            /// </summary>
            public string DbPath
            {
                get { return this.dbPath; }
                set
                {
                    this.dbPath = value;
                    this.OnPropertyChanged(() => this.DbPath);
                }
            }
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="noDbAmps">機種定義のないアンプ</param>
        public SeriesDefineUnknownAmpConnectDialogVm(List<ServoAmp> noDbAmps)
        {
            // Until a fix, this is the caller's own list; the fix replaces it with a newly built
            // list.
            this.NoDbAmps = noDbAmps;
            foreach (var amp in noDbAmps)
            {
                this.Items.Add(new UnknownAmpItem(amp));
            }

            this.ReadDbFileCommand = new DelegateCommand(this.ExecuteReadDbFileCommand);
            this.FixCommand = new DelegateCommand(this.ExecuteFixCommand);
            this.CancelCommand = new DelegateCommand(this.ExecuteCancelCommand);
        }

        /// <summary>
        /// 機種定義のないアンプ(確定後はまだ機種定義のないアンプ)
        /// </summary>
        public List<ServoAmp> NoDbAmps { get; private set; }

        /// <summary>
        /// 表示する行
        /// </summary>
        public ObservableCollection<UnknownAmpItem> Items { get; } = new ObservableCollection<UnknownAmpItem>();

        /// <summary>
        /// 選択中の行
        /// </summary>
        public UnknownAmpItem SelectedItem { get; set; }

        /// <summary>
        /// 確定ボタンが有効か
        /// </summary>
        public bool IsEnableFixCommand
        {
            get { return this.isEnableFixCommand; }
            private set
            {
                this.isEnableFixCommand = value;
                this.OnPropertyChanged(() => this.IsEnableFixCommand);
            }
        }

        public DelegateCommand ReadDbFileCommand { get; private set; }

        public DelegateCommand FixCommand { get; private set; }

        public DelegateCommand CancelCommand { get; private set; }

        /// <summary>
        /// 指定行と同じ品番のアンプに同じ機種定義ファイルを設定する
        /// </summary>
        /// <param name="index">指定行</param>
        public void UpdateSameProduct(int index)
        {
            // Also catches -1, which IndexOf returns when the selected row is not in Items.
            if (index < 0 || index >= this.Items.Count)
            {
                return;
            }

            var source = this.Items[index];
            // Example: rows A and B have product P1 and row C has P2; after a file is chosen for
            // A, B gets the same path and C keeps its own.
            foreach (var item in this.Items.Where(x => x != source && x.Amp.ProductNo == source.Amp.ProductNo))
            {
                item.DbPath = source.DbPath;
            }
        }

        /// <summary>
        /// 全ての行に機種定義ファイルを指定したら確定できる
        /// </summary>
        public void UpdateFixCommandEnable()
        {
            // All is true for an empty Items, so with no rows the button becomes enabled once this
            // runs.
            this.IsEnableFixCommand = this.Items.All(x => !string.IsNullOrEmpty(x.DbPath));
        }

        private void ExecuteReadDbFileCommand()
        {
            if (this.SelectedItem == null)
            {
                return;
            }

            // An empty result, as when the file dialog is cancelled, leaves the row and its
            // siblings unchanged.
            var path = this.GetOpenFilePath(string.Empty, this.dbFileFilter);
            if (string.IsNullOrEmpty(path))
            {
                return;
            }

            this.SelectedItem.DbPath = path;
            this.UpdateSameProduct(this.Items.IndexOf(this.SelectedItem));
            this.UpdateFixCommandEnable();
        }

        private void ExecuteFixCommand()
        {
            // 指定した機種定義ファイルを読み込み、まだ機種定義のないアンプだけを残す
            var config = new SeriesDefineConfig();
            // Distinct loads a file shared by several rows only once; rows without a path are
            // skipped.
            foreach (var path in this.Items.Select(x => x.DbPath).Where(x => !string.IsNullOrEmpty(x)).Distinct())
            {
                config.LoadUserSeries(path);
            }

            // Each amp is looked up again after the files are loaded; ToList builds a new list, so
            // the caller's original list is left as it was.
            this.NoDbAmps = this.NoDbAmps.Where(x => PanatermManager.Instance.GetParameterDB(x.ProductNo) == null).ToList();
            this.CloseDialogWindow(this);
        }

        private void ExecuteCancelCommand()
        {
            this.CloseDialogWindow(this);
        }
    }
}
