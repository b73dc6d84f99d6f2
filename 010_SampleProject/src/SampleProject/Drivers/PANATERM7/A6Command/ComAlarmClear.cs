namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// アラームクリアコマンド.
    /// <para>電文種別0xA6.</para>
    /// <para>電文処理モード0x9.</para>
    /// <para>電文実行モード0x4.</para>
    /// <para>データ本体サイズ0.</para>
    /// </summary>
    public class ComAlarmClear : A6CommandBase
    {
        /// <summary>Initializes a new instance of the <see cref="ComAlarmClear" /> class.</summary>
        public ComAlarmClear()
            : base(commandKind: 9, commandMode: 4, parameterSize: 0, responseSize: 1)
        {
        }
    }
}
