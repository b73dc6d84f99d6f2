namespace SampleProject.Model.AmpConnect.CanGetExecutionRight
{
    /// <summary>
    /// ExecutionRightを獲得できるかどうかを保持し、
    /// そのデータをUI層に提供するinterface
    /// </summary>
    public interface ICanGetExecutionRight
    {
        /// <summary>
        /// このクラスが保持するExecutionRight獲得フラグデータを返す
        /// </summary>
        /// <param name="isUsing">
        ///     true:機能が使用済みで使用できない。
        ///     false:機能が使用されていないので使用できる。
        ///     でのUI層での使用制限に使用するようのフラグ
        /// </param>
        /// <returns>true:獲得可能、false:獲得不可能</returns>
        bool IsEnableGetExecutionRight(out bool isUsing);
    }
}
