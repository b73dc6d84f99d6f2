/*
 * Minimal dialog view model that only satisfies IDialogVm: its window and message delegates are
 * plain settable properties for the host to fill in, and EnterDialog, ExitDialog and
 * SelectedDeviceChanged do nothing.
 */
using BlockEditor2.Model;
using BlockEditor2.ViewModel.Pages;
using SolveRex;
using SolveRex.ViewModel;
using System;
using System.Linq.Expressions;
using System.Windows;
using System.Xml.Serialization;

namespace BlockEditor2.ViewModel.Dialogs {
    public class SampleDialogVm : IDialogVm {
        public Action CloseDialogWindow { get; set; }
        public Func<string, MessageDialog.MessageTypes, MessageBoxResult> ShowMessageDialog { get; set; }
        public Action<string, Action> ShowSplash { get; set; }
        public Action CloseSplash { get; set; }
        public Action<IDialogVm> ShowDialogWindow { get; set; }


        public void EnterDialog() {
        }

        public void ExitDialog() {
        }

        public void SelectedDeviceChanged() {
        }
    }
}
