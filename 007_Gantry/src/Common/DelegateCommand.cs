/*
 * An ICommand that wraps a one-argument action and a predicate. Every convenience constructor
 * funnels into the three-argument one, wrapping parameterless delegates and defaulting the
 * predicate to always true and exclusion to true. Execute does nothing while IsEnabled is false.
 * When exclusion is on, it also does nothing while a busy flag is set. That flag is set on a run
 * and cleared by a Background-priority dispatcher callback, so repeat calls arriving before the
 * dispatcher reaches that priority are dropped. CanExecuteChanged fires only when a caller invokes
 * RaiseCanExecuteChanged.
 */
using System;
using System.Windows.Input;
using System.Windows.Threading;

namespace Gantry.Common {

    public class DelegateCommand : ICommand {

        private readonly Action<object> executeAction;
        private readonly Func<object, bool> canExecuteAction;
        /// <summary>
        /// True from the start of an Execute call until the queued Background callback runs on the
        /// dispatcher.
        /// </summary>
        private bool isProcessing;

        /// <summary>
        /// executeActionが実行中の再実行を排除します
        /// </summary>
        /// <param name="executeAction">引数1つのアクション</param>
        /// <param name="canExecuteAction">別スレッドで常時呼び出される真偽メソッド</param>
        public DelegateCommand(Action<object> executeAction, Func<object, bool> canExecuteAction) : this(executeAction, canExecuteAction, true) { }

        /// <summary>
        /// executeActionは、trueの場合実行中の再実行を排除します
        /// </summary>
        /// <param name="executeAction">引数1つのアクション</param>
        /// <param name="canExecuteAction">別スレッドで常時呼び出される真偽メソッド</param>
        /// <param name="isExclusion">executeActionの再実行をtrue排除する</param>
        public DelegateCommand(Action<object> executeAction, Func<object, bool> canExecuteAction, bool isExclusion) {
            this.executeAction = executeAction;
            this.canExecuteAction = canExecuteAction;
            // Commands start enabled; IsEnabled is checked only by Execute, not by CanExecute.
            this.IsEnabled = true;
            this.IsExclusion = isExclusion;
        }
        /// <summary>
        /// 実行中の再実行を排除します
        /// </summary>
        /// <param name="executeAction">引数1つのアクション</param>
        public DelegateCommand(Action<object> executeAction) : this(executeAction, (param) => true, true) { }

        /// <summary>
        /// trueの場合、実行中の再実行を排除します
        /// </summary>
        /// <param name="executeAction">引数1つのアクション</param>
        /// <param name="isExclusion">実行中の再実行排除の指定</param>
        public DelegateCommand(Action<object> executeAction, bool isExclusion) : this (executeAction, (param) => true, isExclusion) { }

        /// <summary>
        /// 実行中の再実行を排除します
        /// close,cancel終了コマンド用
        /// </summary>
        /// <param name="executeAction">引数のないアクション</param>
        public DelegateCommand(Action executeAction, Func<bool> canExecuteAction) :this( (param)=> { executeAction(); }, (param)=> { return canExecuteAction(); },true) { }

        /// <summary>
        /// 実行中の再実行の指定ができます
        /// close,cancel終了コマンド用
        /// </summary>
        /// <param name="executeAction">引数のないアクション</param>
        /// <param name="isExclusion">実行中の再実行排除の指定</param>
        public DelegateCommand(Action executeAction, Func<bool> canExecuteAction, bool isExclusion) : this((param) => { executeAction(); }, (param) => { return canExecuteAction(); }, isExclusion) { }

        /// <summary>
        /// 実行中の再実行を排除します
        /// close,cancel終了コマンド用
        /// </summary>
        /// <param name="executeAction">引数のないアクション</param>
        public DelegateCommand(Action executeAction) :this((param) => { executeAction(); }, (param) => true,true) { }

        /// <summary>
        /// 実行中の再実行の指定ができます
        /// close,cancel終了コマンド用
        /// </summary>
        /// <param name="executeAction">引数のないアクション</param>
        /// <param name="isExclusion">実行中の再実行排除の指定</param>
        public DelegateCommand(Action executeAction, bool isExclusion) : this((param) => { executeAction(); }, (param) => true, isExclusion) { }

        /// <summary>
        /// Nothing in this class raises this automatically; WPF requeries CanExecute only when
        /// RaiseCanExecuteChanged is called.
        /// </summary>
        public event EventHandler CanExecuteChanged;

        /// <summary>
        /// コマンドの実行可否を取得または設定します
        /// </summary>
        public bool IsEnabled { get; set; }
        /// <summary>
        /// executeActionの再実行を排除を取得する
        /// </summary>
        public bool IsExclusion { get; private set; }

        /// <summary>
        /// コマンド実行用Dispatcher
        /// </summary>
        private static Dispatcher Dispatcher => Dispatcher.CurrentDispatcher;

        /// <summary>
        /// コマンドの実行可否を決定するメソッド
        /// </summary>
        /// <param name="parameter">実行処理で使われるデータ</param>
        /// <returns>コマンドの実行を制御する判定</returns>
        public bool CanExecute(object parameter) {
            // A null predicate means the command is always executable.
            if (canExecuteAction == null) return true;
            return canExecuteAction(parameter);
        }
        /// <summary>
        /// IsExclusionがtrueなら実行中の再実行をブロックします
        /// </summary>
        /// <param name="parameter">実行処理で使われるデータ</param>
        public void Execute(object parameter) {
            // Execute does not consult CanExecute, so a direct call skips the predicate and is
            // gated only by IsEnabled and the busy flag.
            if (!this.IsEnabled) return;
            // With exclusion on, a second call made before the reset callback runs is ignored
            // entirely.
            if (IsExclusion && isProcessing) return;

            // With exclusion off and a reset already pending, the action still runs but no second
            // reset is queued.
            if (!isProcessing) {
                isProcessing = true;
                // The reset is queued before the action runs, on the calling thread's current
                // dispatcher. A synchronous action on that thread therefore finishes before the
                // flag clears. An action that pumps messages itself, such as a modal dialog, can
                // let the reset run earlier.
                Dispatcher.BeginInvoke(
                    new Action(() => { isProcessing = false; }), DispatcherPriority.Background);
            }

            if (executeAction != null) {
                executeAction(parameter);
            }
        }
        /// <summary>
        /// CanExecuteChangedイベントを発生させます
        /// </summary>
        public void RaiseCanExecuteChanged() {
            // Sends empty event args so bound controls re-evaluate CanExecute.
            if (CanExecuteChanged != null) {
                CanExecuteChanged(this, EventArgs.Empty);
            }
        }
    }
}
