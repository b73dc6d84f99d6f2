using System;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.Dialogs
{
    /// <summary>
    /// ダイアログのViewModelの基底クラス(DialogWindowに表示される)
    /// </summary>
    public class DialogVmBase : PageVmBase
    {
        /// <summary>
        /// ダイアログを閉じるメソッド(表示元のウィンドウが紐付ける)
        /// </summary>
        public Action<DialogVmBase> CloseDialogWindow { get; set; }

        /// <summary>
        /// モードレスで表示するか
        /// </summary>
        public bool IsModeless { get; set; }

        /// <summary>
        /// モーダル表示の結果(ShowDialogWindowの戻り値)
        /// </summary>
        public object ResultValue { get; set; }
    }
}
