/*
 * Opens and closes a SplashDialog from bindable properties. Turning DialogVisiblity on creates the
 * dialog, owned by DialogOwner, and shows it with the current DialogMessage and
 * DialogCancelAction. Turning it off counts the modeless dialogs owned by the main window, then
 * closes the splash and forgets it. Changing DialogMessage while the dialog is open forwards the
 * text to it. The splash field is the state that all the callbacks share.
 */
using SolveRex.Dialogs;
using SampleProject.ViewModel;
using SampleProject.ViewModel.Dialogs;
using System;
using System.Windows;
using System.Windows.Interactivity;

namespace SampleProject.View.Behavior
{

    public class SplashDialogBehavior : Behavior<UIElement>
    {
        public static readonly DependencyProperty DialogOwnerProperty =
            DependencyProperty.Register("DialogOwner", typeof(Window), typeof(SplashDialogBehavior), new PropertyMetadata());

        public static readonly DependencyProperty DialogCancelActionProperty =
            DependencyProperty.Register("DialogCancelAction", typeof(Action), typeof(SplashDialogBehavior), new PropertyMetadata());

        public static readonly DependencyProperty DialogMessageProperty =
            DependencyProperty.Register("DialogMessage", typeof(string), typeof(SplashDialogBehavior), new FrameworkPropertyMetadata() { DefaultValue = null, BindsTwoWayByDefault = true, PropertyChangedCallback = DialogMessageChange });
        public static readonly DependencyProperty DialogVisiblityProperty =
            DependencyProperty.Register("DialogVisiblity", typeof(bool), typeof(SplashDialogBehavior), new FrameworkPropertyMetadata() { DefaultValue = false, BindsTwoWayByDefault = true, PropertyChangedCallback = DialogVisiblityChange });



        public Window DialogOwner
        {
            get => (Window)GetValue(DialogOwnerProperty);
            set => SetValue(DialogOwnerProperty, value);
        }
        public Action DialogCancelAction
        {
            get => (Action)GetValue(DialogCancelActionProperty);
            set => SetValue(DialogCancelActionProperty, value);
        }

        public string DialogMessage
        {
            get => (string)GetValue(DialogMessageProperty);
            set => SetValue(DialogMessageProperty, value);
        }
        public bool DialogVisiblity
        {
            get => (bool)GetValue(DialogVisiblityProperty);
            set => SetValue(DialogVisiblityProperty, value);
        }




        /// <summary>
        /// Holds the open dialog, or null when none is shown. A new dialog is only created while
        /// this is null, so each behavior has at most one.
        /// </summary>
        private SplashDialog splash;




        protected override void OnAttached()
        {
            base.OnAttached();
        }


        private static void DialogVisiblityChange(DependencyObject dpObj, DependencyPropertyChangedEventArgs e)
        {
            SplashDialogBehavior splashDialogVehavior = dpObj as SplashDialogBehavior;
            if (splashDialogVehavior != null)
            {
                splashDialogVehavior.SplashDialogVisible();
            }
        }
        private static void DialogMessageChange(DependencyObject dpObj, DependencyPropertyChangedEventArgs e)
        {
            SplashDialogBehavior splashDialogVehavior = dpObj as SplashDialogBehavior;
            if (splashDialogVehavior != null)
            {
                splashDialogVehavior.ChangeMessage(splashDialogVehavior.DialogMessage);
            }
        }


        /// <summary>
        /// DialogMessage and DialogCancelAction are read here, so the values set before
        /// DialogVisiblity turns true are the ones shown.
        /// </summary>
        private void SplashDialogVisible()
        {
            if (DialogVisiblity && splash == null)
            {
                splash = new SplashDialog(DialogOwner);
                this.splash.Show(DialogMessage, this.DialogCancelAction, "", true);
                return;
            }

            // Counts windows owned by the main window that are DialogWindows whose DialogWindowVm
            // holds a DialogVmBase with IsModeless set. A window that fails any step of that chain
            // is not counted. The count is handed to Close.
            int cnt = 0;
            foreach (Window win in App.Current.MainWindow.OwnedWindows)
            {
                if (win is DialogWindow)
                {
                    DialogWindow d = (DialogWindow)win;
                    var dialogwin = d.DataContext as DialogWindowVm;
                    if (dialogwin != null)
                    {
                        DialogVmBase dialogvmbase = dialogwin.DialogPageVm as DialogVmBase;
                        if (dialogvmbase != null)
                        {
                            if (dialogvmbase.IsModeless)
                            {
                                cnt++;
                            }
                        }
                    }
                }
            }

            // Clearing the field lets the next true value create a fresh dialog. With no dialog
            // open, the count is discarded.
            if (splash != null)
            {
                splash.Close(cnt);
                splash = null;
            }

        }

        /// <summary>
        /// A message set while no dialog is open is not forwarded now; the next Show picks it up
        /// from DialogMessage.
        /// </summary>
        private void ChangeMessage(string message)
        {
            if (splash != null)
            {
                splash.SplashChangeRequest(message);
            }
        }
    }
}
