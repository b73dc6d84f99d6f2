/*
 * Hosts three child parameter pages (user parameters, system parameters and EtherCAT objects) and
 * shows one of them at a time through CurrentPageVm, which the tab command swaps. Shown and
 * Closing are passed on to whichever page is current, so lifecycle calls reach only the visible
 * child. Settings such as hex input mode and the out-of-range flags are pushed into the child
 * pages directly, not only into the visible one. Dropped .prm7 files are loaded and stored in the
 * PanatermManager singleton's two parameter dictionaries under their file names.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using SolveRex.ViewModel;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.ParameterSettings;
using static SolveRex.MessageDialog;

namespace SampleProject.ViewModel.SettingCommon
{
    /// <summary>
    /// パラメータ設定ページ(共通部)のViewModel
    /// ※ユーザーパラメータ・システムパラメータ・EtherCATオブジェクトのページを切り替えて表示する
    /// </summary>
    public class SettingPageVm : PageVmBase, ISettingPage
    {
        // パラメータファイルの拡張子
        private const string ParameterFileExtension = ".prm7";

        /// <summary>
        /// The three child pages are created once and reused for the life of this object, so
        /// switching tabs keeps each page's state.
        /// </summary>
        private readonly UserParameterSettingPageVm userParameterPageVm = new UserParameterSettingPageVm();
        private readonly SystemParameterSettingPageVm systemParameterPageVm = new SystemParameterSettingPageVm();
        private readonly EtherCATObjectSettingPageVm objectPageVm = new EtherCATObjectSettingPageVm();
        /// <summary>
        /// Only the constructor and ExecuteTabClickCommand assign this, so it always holds one of
        /// the three child pages.
        /// </summary>
        private PageVmBase currentPageVm;
        private bool connected;
        private bool isHexInputMode;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public SettingPageVm()
        {
            // Starts on the user page without calling its Shown; that call comes later, when Shown
            // is forwarded.
            this.currentPageVm = this.userParameterPageVm;
            this.TabClickCommand = new DelegateCommand(this.ExecuteTabClickCommand);
            this.ParameterWriteCommand = new DelegateCommand(this.ExecuteParameterWriteCommand);
        }

        /// <summary>
        /// Pageのデータコンテキストを更新したときのイベント
        /// </summary>
        public event EventHandler UpdatePageDataContextChangedHandler;

        #region Property

        /// <summary>
        /// 表示中のページのViewModel
        /// </summary>
        public PageVmBase CurrentPageVm
        {
            get { return this.currentPageVm; }
            private set
            {
                this.currentPageVm = value;
                this.OnPropertyChanged(() => this.CurrentPageVm);
            }
        }

        /// <summary>
        /// タブ切替コマンド(パラメータはParameterType: USER/SYSTEM/OBJECT)
        /// </summary>
        public DelegateCommand TabClickCommand { get; private set; }

        /// <summary>
        /// パラメータ書込みコマンド
        /// </summary>
        public DelegateCommand ParameterWriteCommand { get; private set; }

        /// <summary>
        /// 接続中のアンプがあるか
        /// </summary>
        public bool Connected
        {
            get { return this.connected; }
            set
            {
                this.connected = value;
                this.OnPropertyChanged(() => this.Connected);
            }
        }

        /// <summary>
        /// A6互換モードか
        /// </summary>
        public bool IsA6CompatibleMode { get; set; }

        // ISettingPage
        public bool IsEnableSearch => false;

        // ISettingPage
        public string SearchWord { get; set; }

        /// <summary>
        /// 16進数入力モードか(各ページに反映する)
        /// </summary>
        public bool IsHexInputMode
        {
            get { return this.isHexInputMode; }
            set
            {
                // The flag is copied into every child page, including hidden ones, so a page
                // already uses the current mode when it is switched to.
                this.isHexInputMode = value;
                this.userParameterPageVm.IsHexInputMode = value;
                this.systemParameterPageVm.IsHexInputMode = value;
                this.objectPageVm.IsHexInputMode = value;
                this.OnPropertyChanged(() => this.IsHexInputMode);
            }
        }

        /// <summary>ユーザーパラメータで範囲外の値の入力を許すか(SetParamEnableOutOfRange が設定する)</summary>
        public bool UserParamEnableOutOfRange => this.userParameterPageVm.EnableOutOfRange;

        /// <summary>システムパラメータで範囲外の値の入力を許すか(SetParamEnableOutOfRange が設定する)</summary>
        public bool SystemParamEnableOutOfRange => this.systemParameterPageVm.EnableOutOfRange;

        #endregion

        #region Method

        /// <summary>
        /// 範囲外の値の入力を許すかを設定する
        /// </summary>
        /// <param name="user">ユーザーパラメータ</param>
        /// <param name="system">システムパラメータ</param>
        public void SetParamEnableOutOfRange(bool user, bool system)
        {
            // Only the user and system pages are given a flag; the object page is not touched
            // here.
            this.userParameterPageVm.EnableOutOfRange = user;
            this.systemParameterPageVm.EnableOutOfRange = system;
        }

        /// <summary>
        /// 列の表示状態を初期化する(次に列を作る時に全て表示する)
        /// </summary>
        public void InitParamterGridVisibility()
        {
            // Each page's visibility collection is emptied, including the object page's.
            this.userParameterPageVm.ParameterVisibiliy.Clear();
            this.systemParameterPageVm.ParameterVisibiliy.Clear();
            this.objectPageVm.ParameterVisibiliy.Clear();
        }

        /// <summary>
        /// 全ページのお気に入りを保存する
        /// </summary>
        public void SaveAllFavorite()
        {
            // Favorites are saved for the user and system pages; the object page is not called.
            this.userParameterPageVm.SaveFavorite();
            this.systemParameterPageVm.SaveFavorite();
        }

        /// <summary>
        /// 対処法の関連パラメータを表示する
        /// </summary>
        /// <param name="parameterId">パラメータID</param>
        public void ShowSolutionParameter(int parameterId)
        {
            // Switches to the user tab first, closing the current page if it is a different one,
            // so the selection below lands on the page that is visible.
            this.ExecuteTabClickCommand(ParameterType.USER);
            var rows = this.userParameterPageVm.ParameterDataGridRows;
            // If no row has the ID, row is null and the index becomes -1, which clears the
            // selection; for example, a match at position 3 gives 3.
            var row = rows.FirstOrDefault(x => x.ValidTopParameter.Id == parameterId);
            this.userParameterPageVm.SelectedParameterIndex = row == null ? -1 : rows.IndexOf(row);
        }

        /// <summary>
        /// ドロップされたパラメータファイルを列として読み込む
        /// </summary>
        /// <param name="files">ファイルパス</param>
        public void DropFile(string[] files)
        {
            // The extension is lower-cased before the comparison, so "A.PRM7" is loaded as well;
            // other files are skipped without a message.
            foreach (var path in files.Where(x => Path.GetExtension(x).ToLower() == ParameterFileExtension))
            {
                var result = PrmObjFileIO.LoadParameterFile(path, out List<Parameter> parameters, out _, out _, false, false);
                if (result != FileLoadResult.Success)
                {
                    // A failed file shows an error naming it and the loop moves on, so one bad
                    // file does not stop the rest; ShowMessageDialog may be null, and then nothing
                    // is shown.
                    this.ShowMessageDialog?.Invoke(Resources.MsgErrorCannotReadFileForAnotherError + Environment.NewLine + Path.GetFileName(path), MessageTypes.Error);
                    continue;
                }

                // The key is the file name without its extension. Using the indexer means a file
                // with the same name replaces the earlier entry instead of throwing, and both
                // dictionaries get the same list instance.
                var name = Path.GetFileNameWithoutExtension(path);
                PanatermManager.Instance.ParameterDatas[name] = parameters;
                PanatermManager.Instance.ParameterFileDatas[name] = parameters;
            }

            (this.CurrentPageVm as UserParameterSettingPageVm)?.InitParameterDataGridItems();
        }

        // ISettingPage
        public void UpdateSearchWord(string searchWord)
        {
            // Only the word is stored; IsEnableSearch is false, so this page does no searching of
            // its own.
            this.SearchWord = searchWord;
        }

        // ISettingPage
        public bool CheckSetting()
        {
            // Always reports that the settings are valid.
            return true;
        }

        // ISettingPage
        public void ContentRendered()
        {
            // Raised only when the page content has been rendered, so listeners can refresh the
            // bindings of the current child page.
            this.UpdatePageDataContextChangedHandler?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// 表示された際に表示中のページを表示する
        /// </summary>
        public override void Shown()
        {
            // Only the current child page is told that it is being shown.
            this.CurrentPageVm.Shown();
        }

        /// <summary>
        /// 閉じる前に表示中のページを閉じる
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // The result of the current page's Closing is returned unchanged, so that page decides
            // whether closing goes ahead.
            return this.CurrentPageVm.Closing(closeReason);
        }

        private void ExecuteTabClickCommand(object parameter)
        {
            // Parameters that are not a ParameterType are ignored.
            if (!(parameter is ParameterType type))
            {
                return;
            }

            PageVmBase next;
            switch (type)
            {
                case ParameterType.SYSTEM:
                    next = this.systemParameterPageVm;
                    break;
                case ParameterType.OBJECT:
                    next = this.objectPageVm;
                    break;
                // USER and any other value fall through to the user page.
                default:
                    next = this.userParameterPageVm;
                    break;
            }

            // Clicking the tab that is already active does nothing, so Closing and Shown do not
            // run again on the same page.
            if (next == this.CurrentPageVm)
            {
                return;
            }

            // The result of Closing is not checked here, so the switch always happens.
            this.CurrentPageVm.Closing(CloseReason.Succession);
            this.CurrentPageVm = next;
            this.CurrentPageVm.Shown();
        }

        private void ExecuteParameterWriteCommand()
        {
            // The second argument is true only while the object page is the one shown.
            var dialog = new ParameterWriteDialogVm(0, this.CurrentPageVm == this.objectPageVm);
            // If no handler is set for ShowDialogWindow, the dialog is created but never shown.
            this.ShowDialogWindow?.Invoke(dialog);
        }

        #endregion
    }
}
