/*
 * Runs a four-page motor auto setup wizard: one tuning result page and three step pages, switched
 * by four commands. Each command sets its own checked flag, clears the other three and raises
 * change notifications. If the requested page is not already current, it calls Closing on the
 * outgoing page, swaps CurrentPageVm, calls Shown on the incoming page and notifies. Steps 2 and 3
 * first require the servo amp to report a selected motor type. Overlay settings go to every page,
 * while NotifyMasDataChanged reaches only the current page.
 */
namespace MotorAutoSetup.ViewModel.Pages
{
    using SolveRex.ViewModel;
    using System.Collections.Generic;
    using System.Linq.Expressions;

    /// <summary>
    /// The Motor Auto Setup Page ViewModel
    /// </summary>
    public class MotorAutoSetupPageVm : SolveRex.ViewModel.ViewModelBase
    {
        #region Fields  
        private bool isOverlay;
        /// <summary>
        /// Filled once in the constructor; a page's position in this list is the value stepNo takes
        /// while that page is current.
        /// </summary>
        private readonly List<MotorAutoSetupStepPageBase> setupPages = new List<MotorAutoSetupStepPageBase>();
        /// <summary>
        /// Index of the current page in setupPages, kept in step with CurrentPageVm so a command
        /// can skip switching when its page is already shown.
        /// </summary>
        private int stepNo;
        /// <summary>
        /// Captured once at construction, so MotorTypeSelected keeps reading this instance even if
        /// the manager's ServoAmp is later replaced.
        /// </summary>
        private Model.ServoAmp amp;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="MotorAutoSetupPageVm"/> class.
        /// </summary>
        public MotorAutoSetupPageVm()
        {
            this.amp = Model.MotorAutoSetupManager.Instance.ServoAmp;

            // Order matters: 0 is the tuning result page and 1 to 3 are steps 1 to 3, matching the
            // indexes used by the command handlers.
            this.setupPages.Add(new MotorAutoSetupTuningResultPageVm());
            this.setupPages.Add(new MotorAutoSetupStep1PageVm());
            this.setupPages.Add(new MotorAutoSetupStep2PageVm());
            this.setupPages.Add(new MotorAutoSetupStep3PageVm());

            // Starts on the tuning result page, matching IsCheckedTuningResultCommand defaulting
            // to true; only Shown is called because there is no earlier page to close.
            this.stepNo = 0;
            this.CurrentPageVm = this.setupPages[0];
            this.CurrentPageVm.Shown();
            // CurrentPageVm is an auto-property that raises nothing on set, so every assignment is
            // followed by an explicit notification.
            this.OnPropertyChanged(() => this.CurrentPageVm);
            this.ShowMotorAutoSetupStep1Command = new DelegateCommand(this.ShowMotorAutoSetupStep1CommandExecute);
            this.ShowMotorAutoSetupStep2Command = new DelegateCommand(this.ShowMotorAutoSetupStep2CommandExecute);
            this.ShowMotorAutoSetupStep3Command = new DelegateCommand(this.ShowMotorAutoSetupStep3CommandExecute);
            this.ShowMotorAutoSetupTuningResultCommand = new DelegateCommand(this.ShowMotorAutoSetupTuningResultCommandExecute);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the current page view model.
        /// </summary>
        /// <value>The current page view model.</value>
        public MotorAutoSetupStepPageBase CurrentPageVm { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is overlay.
        /// </summary>
        /// <value><c>true</c> if this instance is overlay; otherwise, <c>false</c>.</value>
        public bool IsOverlay
        {
            get => this.isOverlay;
            set { this.isOverlay = value; this.OnPropertyChanged(() => this.IsOverlay); }
        }

        public DelegateCommand ShowMotorAutoSetupTuningResultCommand { get; }

        public DelegateCommand ShowMotorAutoSetupStep1Command { get; }

        public DelegateCommand ShowMotorAutoSetupStep2Command { get; }

        public DelegateCommand ShowMotorAutoSetupStep3Command { get; }

        /// <summary>
        /// These flags are plain auto-properties, so each handler raises OnPropertyChanged itself
        /// after setting them.
        /// </summary>
        public bool IsCheckedTuningResultCommand { get; set; } = true;

        public bool IsCheckedStep1Command { get; set; }

        public bool IsCheckedStep2Command { get; set; }

        public bool IsCheckedStep3Command { get; set; }

        /// <summary>
        /// Read through to the amp on every access; steps 2 and 3 refuse to open while it is false.
        /// </summary>
        public bool MotorTypeSelected { get => this.amp.MotorTypeSelected; }
        #endregion

        #region methods
        /// <summary>
        /// Notifies the master data changed.
        /// </summary>
        public void NotifyMasDataChanged()
        {
            // Only the current page is told; hidden pages receive nothing here, and the null check
            // covers CurrentPageVm being cleared through its public setter.
            this.CurrentPageVm?.NotifyMasDataChanged();
        }

        /// <summary>
        /// Sets the overlay.
        /// </summary>
        /// <param name="isOverlayValue">if set to <c>true</c> [is overlay value].</param>
        /// <param name="text">The text.</param>
        public void SetOverlay(bool isOverlayValue, string text)
        {
            this.IsOverlay = isOverlayValue;

            // Applied to every page, not just the current one, so a page switched to while an
            // overlay is active shows the same state and text.
            foreach (var page in this.setupPages)
            {
                page.IsOverlay = isOverlayValue;
                page.OverlayText = text;
            }
        }

        private void ShowMotorAutoSetupTuningResultCommandExecute()
        {
            this.IsCheckedTuningResultCommand = true;
            this.OnPropertyChanged(() => this.IsCheckedTuningResultCommand);

            this.IsCheckedStep1Command = false;
            this.OnPropertyChanged(() => this.IsCheckedStep1Command);

            this.IsCheckedStep2Command = false;
            this.OnPropertyChanged(() => this.IsCheckedStep2Command);

            this.IsCheckedStep3Command = false;
            this.OnPropertyChanged(() => this.IsCheckedStep3Command);

            // When the page is already current, the flags are still re-notified but Closing and
            // Shown are not repeated. For example, stepNo is 0 on a repeated click of this
            // command.
            if (this.stepNo != 0)
            {
                this.stepNo = 0;
                // Closing runs on the outgoing page before the swap, and Shown runs on the
                // incoming page after it, before the view is notified.
                this.CurrentPageVm.Closing();
                this.CurrentPageVm = this.setupPages[0];
                this.CurrentPageVm.Shown();
                this.OnPropertyChanged(() => this.CurrentPageVm);
            }
        }

        private void ShowMotorAutoSetupStep1CommandExecute()
        {
            this.IsCheckedTuningResultCommand = false;
            this.OnPropertyChanged(() => this.IsCheckedTuningResultCommand);

            this.IsCheckedStep1Command = true;
            this.OnPropertyChanged(() => this.IsCheckedStep1Command);

            this.IsCheckedStep2Command = false;
            this.OnPropertyChanged(() => this.IsCheckedStep2Command);

            this.IsCheckedStep3Command = false;
            this.OnPropertyChanged(() => this.IsCheckedStep3Command);

            if (this.stepNo != 1)
            {
                this.stepNo = 1;
                this.CurrentPageVm.Closing();
                this.CurrentPageVm = this.setupPages[1];
                this.CurrentPageVm.Shown();
                this.OnPropertyChanged(() => this.CurrentPageVm);
            }
        }

        private void ShowMotorAutoSetupStep2CommandExecute()
        {
            // Without a motor type, only this step's flag is reset and notified; the other flags,
            // stepNo and the current page stay unchanged.
            if (!this.MotorTypeSelected) 
            {
                this.IsCheckedStep2Command = false;
                this.OnPropertyChanged(() => this.IsCheckedStep2Command);

                // The message goes through the manager's page view model; if GetPageVm returns
                // null, no message appears but the step is still refused.
                Model.MotorAutoSetupManager.Instance.GetPageVm()?.ShowMessageDialog(Properties.Resources.MsgErrorSelectMotorType, SolveRex.MessageDialog.MessageTypes.Ok);
                return;
            }

            this.IsCheckedTuningResultCommand = false;
            this.OnPropertyChanged(() => this.IsCheckedTuningResultCommand);

            this.IsCheckedStep1Command = false;
            this.OnPropertyChanged(() => this.IsCheckedStep1Command);

            this.IsCheckedStep2Command = true;
            this.OnPropertyChanged(() => this.IsCheckedStep2Command);

            this.IsCheckedStep3Command = false;
            this.OnPropertyChanged(() => this.IsCheckedStep3Command);

            if (this.stepNo != 2)
            {
                this.stepNo = 2;
                this.CurrentPageVm.Closing();
                this.CurrentPageVm = this.setupPages[2];
                this.CurrentPageVm.Shown();
                this.OnPropertyChanged(() => this.CurrentPageVm);
            }
        }

        private void ShowMotorAutoSetupStep3CommandExecute()
        {
            // Same guard as step 2, but the error is shown through MessageDialog.ShowDialog with
            // the application's main window as owner.
            if (!this.MotorTypeSelected)
            {
                this.IsCheckedStep3Command = false;
                this.OnPropertyChanged(() => this.IsCheckedStep3Command);

                SolveRex.MessageDialog.ShowDialog(SolveRex.MessageDialog.MessageTypes.Ok, Properties.Resources.MsgErrorSelectMotorType, System.Windows.Application.Current.MainWindow);
                return;
            }

            this.IsCheckedTuningResultCommand = false;
            this.OnPropertyChanged(() => this.IsCheckedTuningResultCommand);

            this.IsCheckedStep1Command = false;
            this.OnPropertyChanged(() => this.IsCheckedStep1Command);

            this.IsCheckedStep2Command = false;
            this.OnPropertyChanged(() => this.IsCheckedStep2Command);

            this.IsCheckedStep3Command = true;
            this.OnPropertyChanged(() => this.IsCheckedStep3Command);

            // Same switch pattern as the other handlers, using index 3 for step 3.
            if (this.stepNo != 3)
            {
                this.stepNo = 3;
                this.CurrentPageVm.Closing();
                this.CurrentPageVm = this.setupPages[3];
                this.CurrentPageVm.Shown();
                this.OnPropertyChanged(() => this.CurrentPageVm);
            }
        }
        #endregion           
    }
}
