namespace Minas6Tools.Globals
{
    /// <summary>
    /// 汎用パラメータ読込の機能番号（ComReadGenericParameter の最後の引数）
    /// </summary>
    public enum ObjectIndexOperateTypes : uint
    {
        MotorType = 5,
    }
}
