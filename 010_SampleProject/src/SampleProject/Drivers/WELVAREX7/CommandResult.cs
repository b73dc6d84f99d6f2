/*
 * Gives two constant names, OK and Success, to the same OkResponse value of
 * Enums.CommandResultTypes, so the two compare equal.
 */
namespace SampleProject.Drivers.WELVAREX7
{
    /// <summary>
    /// コマンド結果の別名（Enums.CommandResultTypes の正常応答）
    /// </summary>
    public static class CommandResult
    {
        public const Enums.CommandResultTypes OK = Enums.CommandResultTypes.OkResponse;

        public const Enums.CommandResultTypes Success = Enums.CommandResultTypes.OkResponse;
    }
}
