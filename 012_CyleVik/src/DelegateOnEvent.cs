/*
 * Signature for handlers that MockApi and EventCallback invoke with a MockEventArg.
 */
namespace CyleVik
{
    public delegate void DelegateOnEvent(MockEventArg mockEventArg);
}
