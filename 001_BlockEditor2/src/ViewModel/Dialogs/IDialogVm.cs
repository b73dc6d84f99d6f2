/*
 * Dialog view model contract. Its settable delegate properties let the owner supply closing,
 * message-box, splash and nested-dialog behaviour, and its methods are hooks for entering, leaving
 * and device-selection changes.
 */
using System;
using System.Windows;

namespace BlockEditor2.ViewModel.Dialogs
{
    public interface IDialogVm
    {
        Action CloseDialogWindow { get; set; }

        Func<string, SolveRex.MessageDialog.MessageTypes, MessageBoxResult> ShowMessageDialog { get; set; }
        Action<string, Action> ShowSplash { get; set; }
        Action CloseSplash { get; set; }
        Action<IDialogVm> ShowDialogWindow { get; set; }

        void EnterDialog();
        void ExitDialog();

        void SelectedDeviceChanged();
    }
}
