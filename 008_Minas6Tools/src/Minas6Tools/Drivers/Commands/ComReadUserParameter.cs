namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// ユーザーパラメータ1個読込. 0x07_0x0, same frame as ComReadSystemParameter.
    /// </summary>
    public class ComReadUserParameter : ComReadSystemParameter
    {
        public ComReadUserParameter(int assort, int no)
            : base(0, assort, no)
        {
        }
    }
}
