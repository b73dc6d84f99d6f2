/*
 * Holds two column lists for a dialog. InitializeList copies the caller's shown and hidden
 * columns, Hide and Show move the selected column from one list to the other, and OK or Cancel set
 * IsOk and raise CloseWindowEvent. Because the lists are copies, edits here do not change the
 * caller's collections, and IsOk records which button closed the dialog.
 */
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using SolveRex;
using SolveRex.ViewModel;
using System;
using System.Collections.ObjectModel;

namespace MotorAutoSetup.ViewModel.Dialogs
{
    /// <summary>
    /// Chooses which columns of the tuning results grid are shown: columns move between the
    /// shown and the hidden list, and at least one stays shown.
    /// </summary>
    public class EditMASDataColumnDialogVm : ViewModelBase
    {
        public EditMASDataColumnDialogVm()
        {
            this.HideCommand = new DelegateCommand(this.HideCommandExecute);
            this.ShowCommand = new DelegateCommand(this.ShowCommandExecute);
            // OK and Cancel differ only in IsOk; the window is closed by whoever handles
            // CloseWindowEvent, which gets null arguments.
            this.OkCommand = new DelegateCommand(() => { this.IsOk = true; this.CloseWindowEvent?.Invoke(this, null); });
            this.CancelCommand = new DelegateCommand(() => { this.IsOk = false; this.CloseWindowEvent?.Invoke(this, null); });
        }

        public event EventHandler<EventArgs> CloseWindowEvent;
        public event EventHandler<ShowMessageArgs> ShowMessageDialogEvent;

        public ObservableCollection<TuningResultColumnData> ViewList { get; private set; } = new ObservableCollection<TuningResultColumnData>();
        public ObservableCollection<TuningResultColumnData> HiddenList { get; private set; } = new ObservableCollection<TuningResultColumnData>();
        public TuningResultColumnData SelectedViewItem { get; set; }
        public TuningResultColumnData SelectedHiddenItem { get; set; }
        public bool IsOk { get; private set; }
        public DelegateCommand HideCommand { get; private set; }
        public DelegateCommand ShowCommand { get; private set; }
        public DelegateCommand OkCommand { get; private set; }
        public DelegateCommand CancelCommand { get; private set; }

        public void InitializeList(ObservableCollection<TuningResultColumnData> viewList, ObservableCollection<TuningResultColumnData> hiddenList)
        {
            // New collections are built, so items can move without touching the caller's
            // collections, though the items are the same objects. The change notifications are
            // needed because the properties now point at new instances.
            this.ViewList = new ObservableCollection<TuningResultColumnData>(viewList);
            this.HiddenList = new ObservableCollection<TuningResultColumnData>(hiddenList);
            this.OnPropertyChanged(() => this.ViewList);
            this.OnPropertyChanged(() => this.HiddenList);
        }

        private void HideCommandExecute()
        {
            var item = this.SelectedViewItem;
            if (item == null)
            {
                return;
            }
            // At least one column stays shown: when Count is 1, the message is raised instead and
            // nothing moves.
            if (this.ViewList.Count <= 1)
            {
                this.ShowMessageDialogEvent?.Invoke(this, new ShowMessageArgs { Message = Resources.MsgNotDisplay, Type = MessageDialog.MessageTypes.OK });
                return;
            }
            this.ViewList.Remove(item);
            this.HiddenList.Add(item);
        }

        private void ShowCommandExecute()
        {
            var item = this.SelectedHiddenItem;
            if (item == null)
            {
                return;
            }
            // Showing has no limit, so the hidden list may end up empty.
            this.HiddenList.Remove(item);
            this.ViewList.Add(item);
        }
    }
}
