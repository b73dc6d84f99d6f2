namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// ユーザーパラメータ1個書込（RAM）. 0x07_0x1, same frame as ComWriteSystemParameter.
    /// </summary>
    public class ComWriteUserParameter : ComWriteSystemParameter
    {
        public ComWriteUserParameter(int assort, int no, int value)
            : base(1, assort, no, value)
        {
        }
    }
}
