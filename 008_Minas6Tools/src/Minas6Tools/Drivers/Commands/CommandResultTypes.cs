/*
 * Values for CommandBase.Result, separating an error reported by the drive from an exception.
 */
namespace Minas6Tools.Drivers.Commands.Enums
{
    /// <summary>コマンド結果</summary>
    public enum CommandResultTypes
    {
        OkResponse,                 // 正常応答
        ErrorResponse,              // エラー応答
        Exception,                  // 例外発生
    }
}
