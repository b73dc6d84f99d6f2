namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// 汎用パラメータEEPROM書込み.
    /// <para>電文種別 0xA6.</para>
    /// <para>電文処理カテゴリ 0x3.</para>
    /// <para>電文処理識別 0x4.</para>
    /// <para>電文実行モード 0x5.</para>
    /// </summary>
    public class ComWriteGenericParameterToEeprom : A6CommandBase
    {
        /// <summary>Initializes a new instance of the <see cref="ComWriteGenericParameterToEeprom" /> class.</summary>
        public ComWriteGenericParameterToEeprom()
            : base(commandKind: 3, commandMode: 4, parameterSize: 5, responseSize: 5 + 1)
        {
        }

        /// <inheritdoc />
        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];
            // Byte 0 selects the generic parameter area (0x01); the EtherCAT variant sends 0x02
            // with the same remaining bytes.
            command[0] = 0x01;
            command[1] = 0x02;
            command[2] = 0x00;
            command[3] = 0x00;
            command[4] = 0x00;

            return command;
        }
    }
}
