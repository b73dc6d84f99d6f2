/*
 * View model for a dialog window that holds the owner window, an overlay flag and the IDialogVm
 * shown as content. It forwards the window's ContentRendered and Closing events to that content as
 * EnterDialog and ExitDialog.
 */
using System.Windows;
using BlockEditor2.ViewModel.Dialogs;
using SolveRex.ViewModel;

namespace BlockEditor2.ViewModel
{
    /// <summary>
    /// ダイアログウインドウのためのVM
    /// IDialogVmをDialogPageVmに設定する
    /// </summary>
    public class DialogWindowVm : ViewModelBase
    {
        /// <summary>オーナーウインドウの参照を保持する </summary>
        public Window OwnerWindow { get; set; }

        /// <summary>
        /// オーバーレイ表示オン・オフ
        /// </summary>
        private bool overlayVisiblity;
        public bool OverlayVisiblity {
            get => overlayVisiblity;
            set
            {
                overlayVisiblity = value;
                // Setters raise change notification on every assignment, even when the value is
                // unchanged.
                OnPropertyChanged(()=>OverlayVisiblity);
            }
        }

        /// <summary>
        /// 表示するコンテント
        /// </summary>
        IDialogVm dialogPageVm;
        public IDialogVm DialogPageVm
        {
            get
            {
                return dialogPageVm;
            }
            set
            {
                dialogPageVm = value;
                OnPropertyChanged(() => DialogPageVm);
            }
        }

        /// <summary>
        /// on ContentRendered in xaml 
        /// </summary>
        public void ContentRendered()
        {
            // DialogPageVm must be set before the window renders, since it is used without a null
            // check.
            dialogPageVm.EnterDialog();
        }

        /// <summary>
        /// on Closing  in xaml 
        /// </summary>
        public void Closing(System.ComponentModel.CancelEventArgs e)
        {
            // The event args are not passed on and Cancel is not set, so this never stops the
            // window from closing.
            dialogPageVm.ExitDialog();
        }



    }


}
