namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// ユーザーパラメータ一括読込（最大8個）. 0x07_0x7, same frame as ComReadObjectParameters.
    /// </summary>
    public class ComReadUserParameters : ComReadObjectParameters
    {
        public ComReadUserParameters(params InputTypes[] inputs)
            : base(7, inputs)
        {
        }
    }
}
