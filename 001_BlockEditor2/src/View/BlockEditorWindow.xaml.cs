/*
 * Turns requests from the window's view model into window operations. After InitializeComponent it
 * subscribes to the view model's events, so the data context must already be a BlockEditorWindowVm
 * by then; otherwise no handler is wired. The handlers open dialogs and the splash, scroll or
 * anchor the block list, load the guide text and open referrer popups. The window also filters
 * file drag-and-drop so that only one .obj5 file is accepted, and only while the view model is not
 * monitoring. Referrer menu clicks go back to the view model as a block index.
 */
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Threading;
using BlockEditor2.ViewModel;
using BlockEditor2.ViewModel.Dialogs;
using SolveRex;
using SolveRex.Dialogs;

namespace BlockEditor2.View
{
    /// <summary>
    /// BlockEditorWindow
    /// </summary>
    public partial class BlockEditorWindow : Window
    {
        private DialogWindow dialogWindow;

        private SplashDialog splashDialog;

        public BlockEditorWindow()
        {
            InitializeComponent();
            if (DataContext is BlockEditorWindowVm vm)
            {
                vm.ShowDialogWindowEvent += ShowDialogWindow;
                vm.ShowMessageDialogEvent += ShowMessageDialog;
                vm.ShowSplashDialogEvent += ShowSplashDialog;
                vm.CloseSplashDialogEvent += CloseSplashDialog;
                vm.CloseWindowEvent += CloseWindow;
                vm.SetBlockListBoxScrollPositionEvent += SetBlockListBoxScrollPosition;
                vm.ShowGuideEvent += ShowGuide;
                vm.SetReferrerBlockItemsSourceEvent += SetReferrerBlockItemsSource;
                vm.SetBlockListBoxAnchorItemEvent += SetBlockListBoxAnchorItem;
            }
        }

        private void ShowDialogWindow(object sender, IDialogVm dwVm)
        {
            // A new dialog is created for each request and owned by this window, so it stays above
            // the editor while it is open.
            dialogWindow = new DialogWindow(dwVm, SolveRex.TitleBar.ButtonVisibility.Close);
            dialogWindow.Owner = this;
            // Invoke is synchronous and ShowDialog blocks, so the owner is reactivated and the
            // field cleared only after the dialog has closed.
            dialogWindow.Dispatcher.Invoke(new Action(() =>
            {
                dialogWindow.ShowDialog();
            }), DispatcherPriority.Loaded);
            dialogWindow.Owner.Activate();
            dialogWindow = null;
        }

        private void ShowMessageDialog(object sender, ShowMessageArgs args)
        {
            string[] buttons;
            // Maps the message type to localized button captions in display order; for example,
            // YesNoCancel gives Yes, No, Cancel. Any other type gets an empty caption list.
            switch (args.Type)
            {
                case MessageDialog.MessageTypes.YesNo:
                    buttons = new[] { Properties.Resources.MsgDlgYes, Properties.Resources.MsgDlgNo };
                    break;
                case MessageDialog.MessageTypes.YesNoCancel:
                    buttons = new[] { Properties.Resources.MsgDlgYes, Properties.Resources.MsgDlgNo, Properties.Resources.MsgDlgCancel };
                    break;
                case MessageDialog.MessageTypes.OkCancel:
                    buttons = new[] { Properties.Resources.MsgDlgOk, Properties.Resources.MsgDlgCancel };
                    break;
                case MessageDialog.MessageTypes.Ok:
                    buttons = new[] { Properties.Resources.MsgDlgOk };
                    break;
                default:
                    buttons = new string[0];
                    break;
            }
            // The user's choice is written back into the event args, so the view model that raised
            // the event can read it once the event returns.
            args.Result = MessageDialog.ShowDialogEx(args.Type, args.Message, this, buttons, MessageDialog.MessageBoxIcon.None, 0);
        }

        private void ShowSplashDialog(object sender, ShowMessageArgs args)
        {
            // A new splash is created for each request, and CloseSplashDialog closes the one most
            // recently created here.
            splashDialog = new SplashDialog(this);
            splashDialog.Show(args.Message, null, "", true);
        }

        private void CloseSplashDialog(object sender, EventArgs args)
        {
            splashDialog.Close(0);
        }

        private void CloseWindow(object sender, EventArgs e)
        {
            Close();
        }

        private void SetBlockListBoxScrollPosition(object sender, BlockItem item)
        {
            BlockListBox.ScrollIntoView(item);
        }

        private void ShowGuide(object sender, string filePath)
        {
            // A null path means there is no guide, so the guide pane is hidden.
            if (filePath == null)
            {
                GuideTextBox.Visibility = Visibility.Collapsed;
            }
            else
            {
                FileStream stream = null;
                try
                {
                    // FileShare.ReadWrite allows the guide file to be read even while another
                    // process has it open for writing.
                    stream = new FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                    // A fresh FlowDocument makes loading into the selection replace the previous
                    // guide instead of inserting into it.
                    GuideTextBox.Document = new FlowDocument();
                    GuideTextBox.Selection.Load(stream, DataFormats.Rtf);
                    GuideTextBox.Visibility = Visibility.Visible;
                }
                catch (Exception ex)
                {
                    // Any failure to open or parse the RTF hides the pane rather than leaving
                    // partial content, and the message goes only to the console.
                    GuideTextBox.Visibility = Visibility.Collapsed;
                    Console.Write(ex.Message);
                }
                // The stream is closed after both the success path and the failure path.
                if (stream != null)
                {
                    stream.Close();
                }
            }
        }

        private void SetReferrerBlockItemsSource(object sender, ObservableCollection<BlockItem> blockList)
        {
            // An empty referrer list opens a separate popup instead of an empty list.
            if (blockList.Count == 0)
            {
                referrerBlockEmpty.IsOpen = true;
            }
            else
            {
                referrerBlock.IsOpen = true;
                referrerBlock.ItemsSource = blockList;
            }
        }

        private void FileDragOver(object sender, DragEventArgs e)
        {
            // GetData returns null when the drag carries no file list; the handler then leaves the
            // effects untouched and the event unhandled.
            string[] files = (string[])e.Data.GetData(DataFormats.FileDrop, false);
            if (DataContext is BlockEditorWindowVm vm)
            {
                if (files == null)
                {
                    return;
                }
                // More than one file, or a drag during monitoring, is refused. A single file is
                // allowed only when its extension, lowercased, is ".obj5", so "X.OBJ5" passes.
                if (files.Length != 1 || vm.OnMonitoring)
                {
                    e.Effects = DragDropEffects.None;
                }
                else if (Path.GetExtension(files[0]).ToLower() != ".obj5")
                {
                    e.Effects = DragDropEffects.None;
                }
                else
                {
                    e.Effects = DragDropEffects.Copy;
                }
                // Marking the event handled keeps the chosen effect from being replaced by default
                // drag handling.
                e.Handled = true;
            }
        }

        private void FileDrop(object sender, DragEventArgs e)
        {
            string[] files = (string[])e.Data.GetData(DataFormats.FileDrop, false);
            if (files == null)
            {
                return;
            }
            // The drop handler repeats the drag-over checks, so a drop is opened only under the
            // same conditions that showed the Copy effect.
            if (DataContext is BlockEditorWindowVm vm && files.Length == 1 && !vm.OnMonitoring)
            {
                if (Path.GetExtension(files[0]).ToLower() == ".obj5")
                {
                    vm.OpenDropFile(files[0]);
                }
            }
        }

        private void ClickReferrerBlock(object sender, RoutedEventArgs e)
        {
            if (DataContext is BlockEditorWindowVm vm)
            {
                MenuItem menuItem = (MenuItem)e.OriginalSource;
                // The menu item's Tag holds the block index as text. For example, Tag "3" selects
                // index 3, and a Tag that is not numeric makes int.Parse throw.
                int index = int.Parse(menuItem.Tag.ToString());
                vm.SelectBlockItem(index);
            }
        }

        private void SetBlockListBoxAnchorItem(object sender, BlockItem item)
        {
            BlockListBox.SetAnchorItem(item);
        }
    }
}
