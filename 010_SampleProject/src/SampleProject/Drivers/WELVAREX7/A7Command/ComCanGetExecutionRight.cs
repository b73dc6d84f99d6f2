/*
 * Asks the amplifier whether the tuning software already holds the execution right. The request
 * carries one reserved 0xFF byte, and byte 1 of the reply sets ErrorResultCode and IsUsing. The
 * mock path clears IsUsing and returns null.
 */
using CyleVik;
using SampleProject.Model.Managers;


namespace SampleProject.Drivers.WELVAREX7.A7Command
{
    /// <summary>
    ///  <para>実行権取得可否要求</para>
    ///  <para>アンプに対して、“調整ｿﾌﾄが使用しているか否か”を、応答が戻ってくるかで判定します。</para>
    ///  <para>画面起動の度に、本処理が走ります。</para>
    /// </summary>
    public class ComCanGetExecutionRight : A7CommandBase
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ComCanGetExecutionRight() : base(0x00, 0x02, 0x07, 0x00, 0x00) { }

        /// <summary>
        /// 使用しているか否か
        /// </summary>
        public bool IsUsing { get; private set; }

        /// <summary>
        /// データ部の取得
        /// </summary>
        /// <returns>byte[]</returns>
        public override byte[] GetDataSection()
        {
            // ParameterSize comes from the base class. Byte 0 is 0xFF and every other byte stays
            // zero.
            byte[] bytes = new byte[ParameterSize];
            bytes[0] = 0xFF; // Reserved();

            return bytes;
        }

        /// <summary>
        /// 応答データから、データ部の設定
        /// </summary>
        /// <param name="data">byte[]</param>
        /// <returns>bool</returns>
        public override bool SetDataSection(byte[] data)
        {
            ErrorResultCode = data[1];
            // Only bit 0 counts: 0x03 gives true and 0x02 gives false.
            IsUsing = (ErrorResultCode & 0x01) != 0;
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var mock = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (mock is null)
            {
                return null;
            }

            // A known mock device is always reported as free, while an unknown device leaves
            // IsUsing as it was.
            IsUsing = false;

            return null;
        }
    }
}
