using System;
using System.Text;
using SampleProject.Types.Enums;
using static SampleProject.Drivers.WELVAREX7.Enums;

namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// <para>アナログ入力調整モードコマンド.</para>
    /// <para>0xA6_0x03_0x00.</para>
    /// <para>電文種別6byte + 本体データ1byteの7byte.</para>
    /// </summary>
    public class ComAnalogAdjustment : A6CommandBase
    {
        /// <summary>Initializes a new instance of the <see cref="ComAnalogAdjustment" /> class.</summary>
        /// <param name="targetMotorNo">電動機番号.</param>
        public ComAnalogAdjustment(int targetMotorNo)
            : base(3, 0, 1, 1)
        {
            this.TargetMotorNo = targetMotorNo;
        }

        /// <summary>
        /// Gets or sets 調整制御選択.
        /// </summary>
        public AnalogAdjustmentType Type { get; set; }

        /// <summary>
        /// <para>電文本体データセット.</para>
        /// </summary>
        /// <returns>電文本体データセット.</returns>
        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];
            // Only the low byte of the enum value is sent, so values above 255 are truncated.
            byte[] ba = BitConverter.GetBytes((int)this.Type);
            command[0] = ba[0];

            return command;
        }
    }
}
