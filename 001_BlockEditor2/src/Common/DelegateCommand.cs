/*
 * Wraps delegates as a WPF ICommand, adding an on/off switch and a guard against re-entry within
 * one dispatcher cycle. Every constructor funnels into the three-argument one. Parameterless
 * actions are adapted by lambdas that ignore the parameter, and a missing predicate becomes one
 * returning true. Execute sets a busy flag and queues its reset on the current dispatcher at
 * Background priority, so when IsExclusion is on, calls arriving before that reset runs are
 * dropped.
 */
using System;
using System.Windows.Threading;
using System.Windows.Input;

namespace BlockEditor2.Common
{
    /// <summary>
    /// ICommand の実装クラス
    /// </summary>
    public class DelegateCommand : ICommand
    {
        public DelegateCommand(Action<object> executeAction, Func<object, bool> canExecuteAction) : this(executeAction, canExecuteAction, true)
        {
        }

        public DelegateCommand(Action<object> executeAction, Func<object, bool> canExecuteAction, bool isExclusion)
        {
            this.executeAction = executeAction;
            this.canExecuteAction = canExecuteAction;
            this.IsEnabled = true;
            this.IsExclusion = isExclusion;
        }

        public DelegateCommand(Action<object> executeAction) : this(executeAction, _ => true, true)
        {
        }

        public DelegateCommand(Action<object> executeAction, bool isExclusion) : this(executeAction, _ => true, isExclusion)
        {
        }

        public DelegateCommand(Action executeAction, Func<bool> canExecuteAction) : this(_ => executeAction(), _ => canExecuteAction(), true)
        {
        }

        public DelegateCommand(Action executeAction, Func<bool> canExecuteAction, bool isExclusion) : this(_ => executeAction(), _ => canExecuteAction(), isExclusion)
        {
        }

        public DelegateCommand(Action executeAction, bool isExclusion) : this(_ => executeAction(), _ => true, isExclusion)
        {
        }

        public DelegateCommand(Action executeAction) : this(_ => executeAction(), _ => true, true)
        {
        }

        public event EventHandler CanExecuteChanged;

        public bool IsEnabled { get; set; }
        public bool IsExclusion { get; private set; }

        /// <summary>
        /// CurrentDispatcher belongs to whichever thread calls Execute, so the flag reset is queued
        /// on that thread's dispatcher.
        /// </summary>
        private static Dispatcher Dispatcher => Dispatcher.CurrentDispatcher;
        private bool isProcessing = false;
        private readonly Action<object> executeAction;
        private readonly Func<object, bool> canExecuteAction;

        public bool CanExecute(object parameter)
        {
            if(canExecuteAction == null)
            {
                return true;
            }

            return this.canExecuteAction(parameter);
        }

        /// <summary>
        /// 実行処理
        /// </summary>
        public void Execute(object parameter)
        {
            // IsEnabled is checked only here, not in CanExecute, so bound controls can still show
            // the command as available while Execute returns without running the action.
            if (IsEnabled == false)
            {
                //不許可設定なら処理しない
                return;
            }

            if (IsExclusion)
            {
                if (isProcessing)
                {
                    //実行中の排他処理なら処理しない
                    return;
                }
            }

            // The flag is set and its reset queued even for non-exclusive commands; only exclusive
            // ones check it. The reset is queued before the action runs, but on the dispatcher
            // thread it cannot run until the action returns and higher-priority work such as input
            // has been processed.
            if (isProcessing == false)
            {
                isProcessing = true;
                Dispatcher.BeginInvoke(new Action(() => isProcessing = false), DispatcherPriority.Background);
            }

            if (this.executeAction != null)
            {
                executeAction(parameter);
            }
        }

        /// <summary>
        /// CanExecuteの変更を通知する.
        /// </summary>
        public void RaiseCanExecuteChanged()
        {
            // Bound controls re-query CanExecute when this event fires; nothing in this class
            // raises it on its own, so callers must invoke this method after the predicate's
            // inputs change.
            if(CanExecuteChanged != null)
            {
                CanExecuteChanged(this, EventArgs.Empty);
            }
        }
    }
}
