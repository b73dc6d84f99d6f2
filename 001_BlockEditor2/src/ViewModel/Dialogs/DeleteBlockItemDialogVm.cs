/*
 * Dialog view model that records whether the user confirmed a delete. OkCommand and CancelCommand
 * set IsOk to true or false and then close the window through the CloseDialogWindow delegate, so
 * the opener reads IsOk after the dialog closes. The window-related delegates are assigned from
 * outside, and the lifecycle methods do nothing.
 */
using DelegateCommand = BlockEditor2.Common.DelegateCommand;
using BlockEditor2.Model;
using BlockEditor2.ViewModel;
using SolveRex;
using SolveRex.ViewModel;
using System;
using System.Linq.Expressions;
using System.Windows;
using System.Xml.Serialization;

namespace BlockEditor2.ViewModel.Dialogs {
    public class DeleteBlockItemDialogVm : IDialogVm {

        public DeleteBlockItemDialogVm() {
            DeleteOnly = true;
            IsOk = false;
            OkCommand = new DelegateCommand(OkCommandExec);
            CancelCommand = new DelegateCommand(CancelCommandExec);
        }

        /// <summary>
        /// OKボタン
        /// </summary>
        public DelegateCommand OkCommand { get; private set; }
        /// <summary>
        /// キャンセルボタン
        /// </summary>
        public DelegateCommand CancelCommand { get; private set; }

        /// <summary>
        /// Must be assigned before either command runs, because both exec methods invoke it without
        /// a null check.
        /// </summary>
        public Action CloseDialogWindow { get; set; }
        public Func<string, MessageDialog.MessageTypes, MessageBoxResult> ShowMessageDialog { get; set; }
        public Action<string, Action> ShowSplash { get; set; }
        public Action CloseSplash { get; set; }
        public Action<IDialogVm> ShowDialogWindow { get; set; }


        /// <summary>
        /// プログラムからの削除か
        /// </summary>
        public bool DeleteOnly { get; set; }

        /// <summary>
        /// 削除ならフラグtrue
        /// </summary>
        public bool IsOk { get; set; }

        public void EnterDialog() {
        }

        public void ExitDialog() {
        }

        public void SelectedDeviceChanged() {
        }
        /// <summary>
        /// IsOk is set before closing, so its value is already final when the window goes away.
        /// </summary>
        private void OkCommandExec() {
            IsOk = true;
            CloseDialogWindow();
        }
        private void CancelCommandExec() {
            IsOk = false;
            CloseDialogWindow();
        }
    }
}
