/*
 * Wraps an execute delegate and a can-execute delegate as an ICommand. The overloads adapt
 * parameterless delegates and, when left out, default can-execute to true and exclusion to on.
 * Execute sets a busy flag and posts its reset to the dispatcher, so with exclusion a second call
 * made before that reset runs is dropped. CanExecuteChanged is raised only through
 * RaiseCanExecuteChanged.
 */
using System;
using System.Windows.Input;
using System.Windows.Threading;

namespace SolveRex.ViewModel
{
    /// <summary>
    /// ICommand の実装クラス（引数あり/なしのデリゲート）。
    /// IsExclusion のとき、実行中（Dispatcher が Background 優先度に達するまで）の再実行を排除します。
    /// </summary>
    public class DelegateCommand : ICommand
    {
        private readonly Action<object> executeAction;
        private readonly Func<object, bool> canExecuteAction;
        /// <summary>
        /// True from the first Execute until the dispatcher runs the reset that Execute posted.
        /// </summary>
        private bool isProcessing;

        public DelegateCommand(Action<object> executeAction, Func<object, bool> canExecuteAction, bool isExclusion)
        {
            this.executeAction = executeAction;
            this.canExecuteAction = canExecuteAction;
            this.IsEnabled = true;
            this.IsExclusion = isExclusion;
        }

        public DelegateCommand(Action<object> executeAction, Func<object, bool> canExecuteAction) : this(executeAction, canExecuteAction, true) { }

        public DelegateCommand(Action<object> executeAction, bool isExclusion) : this(executeAction, _ => true, isExclusion) { }

        public DelegateCommand(Action<object> executeAction) : this(executeAction, _ => true, true) { }

        public DelegateCommand(Action executeAction, Func<bool> canExecuteAction, bool isExclusion) : this(_ => executeAction(), _ => canExecuteAction(), isExclusion) { }

        public DelegateCommand(Action executeAction, Func<bool> canExecuteAction) : this(_ => executeAction(), _ => canExecuteAction(), true) { }

        public DelegateCommand(Action executeAction, bool isExclusion) : this(_ => executeAction(), _ => true, isExclusion) { }

        public DelegateCommand(Action executeAction) : this(_ => executeAction(), _ => true, true) { }

        public event EventHandler CanExecuteChanged;

        /// <summary>
        /// コマンドの実行可否を取得または設定します（Execute のみが参照します）
        /// </summary>
        public bool IsEnabled { get; set; }

        /// <summary>
        /// 実行中の再実行を排除するかを取得します
        /// </summary>
        public bool IsExclusion { get; private set; }

        public bool CanExecute(object parameter)
        {
            // A null delegate counts as executable.
            return this.canExecuteAction == null || this.canExecuteAction(parameter);
        }

        public void Execute(object parameter)
        {
            // When IsEnabled is false, the call is dropped here even if CanExecute returned true.
            if (!this.IsEnabled || (this.IsExclusion && this.isProcessing))
            {
                return;
            }

            // Without exclusion, a call made while busy still runs but posts no second reset.
            if (!this.isProcessing)
            {
                this.isProcessing = true;
                // The reset is posted, not run, so it happens only after this call and any
                // higher-priority dispatcher work have finished.
                Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, new Action(() => this.isProcessing = false));
            }

            this.executeAction?.Invoke(parameter);
        }

        /// <summary>
        /// CanExecuteChanged イベントを発生させます
        /// </summary>
        public void RaiseCanExecuteChanged()
        {
            this.CanExecuteChanged?.Invoke(this, EventArgs.Empty);
        }
    }
}
