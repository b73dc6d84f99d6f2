using System;

namespace CyleVik
{
    /// <summary>
    /// EventCallbackクラス
    /// </summary>
    public class EventCallback : MarshalByRefObject
    {
        /// <summary>
        /// イベントハンドラ
        /// </summary>
        public event DelegateOnEvent OnEvent;

        /// <summary>
        /// 呼び出す
        /// </summary>
        /// <param name="evt"></param>
        public void Callback(MockEventArg evt)
        {
            // When no handler is subscribed, the null-conditional call does nothing instead of
            // throwing.
            OnEvent?.Invoke(evt);
        }
        /// <summary>
        /// の有効期間ポリシーサービスを取得します。
        /// </summary>
        /// <returns>The System.Runtime.Remoting.Lifetime.ILease used to control the lifetime policy for this instance. </returns>
        public override object InitializeLifetimeService()
        {
            //null を返すと、期限が切れません。
            return null;
        }
    }
}
