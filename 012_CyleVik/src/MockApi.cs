using System.Collections.Generic;

namespace CyleVik
{
    /// <summary>
    /// MockApiクラス
    /// </summary>
    public class MockApi : System.MarshalByRefObject
    {
        /// <summary>
        /// 各クライアントで登録したデリゲートを格納する
        /// </summary>
        private static List<DelegateOnEvent> eventListeners =
            new List<DelegateOnEvent>();

        /// <summary>
        /// イベントリスナー登録
        /// </summary>
        /// <param name="listener"></param>
        public void RegistEventListener(DelegateOnEvent listener)
        {
            // The list is static, so every MockApi instance in the process shares the same
            // listeners. A listener that is added twice is called twice.
            eventListeners.Add(listener);
        }

        /// <summary>
        /// イベントをハンドル
        /// </summary>
        /// <param name="parameters"></param>
        public void RaiseEvent(
            Dictionary<Types.EventName, Device> parameters)
        {
            // One argument object is built and handed to every listener in turn.
            var args = new MockEventArg(parameters);
            // Listeners are called one after another on the caller's thread, in the order they
            // were registered. If one throws, the rest are skipped and the exception reaches the
            // caller of RaiseEvent.
            foreach (var listener in eventListeners)
            {
                listener(args);
            }
        }
        /// <summary>
        /// イベントをハンドル
        /// </summary>
        /// <param name="parameters"></param>
        public void RaiseEvent(
            Dictionary<Types.EventName, string> parameters)
        {
            // This text overload follows the same rules as the Device overload: the same listener
            // list, the same order, and the same behaviour on exceptions.
            var args = new MockEventArg(parameters);
            foreach (var listener in eventListeners)
            {
                listener(args);
            }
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
