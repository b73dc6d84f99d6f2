namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// 実行保有権の要求/解放. 0x01_0x7: body [1: request, 0: release], reply error code only.
    /// </summary>
    public class ComControlExecutePermission : A6CommandBase
    {
        private readonly int request;

        public ComControlExecutePermission(int request)
            : base(commandKind: 1, commandMode: 7, parameterSize: 1, responseSize: 1)
        {
            this.request = request;
        }

        public override byte[] GetDataSection()
        {
            return new byte[] { (byte)this.request };
        }
    }
}
