/*
 * Requests the EtherCAT state for one motor, reads the state byte and error code from fixed
 * offsets 0x20 and 0x21 of the returned data section, and can build a mock reply from the matching
 * mock device.
 */
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using System.Linq;

namespace SampleProject.Drivers.PANATERM7.A6Command
{

    /// <summary>
    /// EtherCAT状態の取得
    /// </summary>
    public class ComEtherCatState : A6CommandBase
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ComEtherCatState(int targetMotorNo) : base(0x0F, 0x0A, 0x00, 0x22)
        {
            this.TargetMotorNo = targetMotorNo;
        }

        /// <summary>現在の状態</summary>
        public byte Phase
        {
            get;
            private set;
        }

        /// <summary>
        /// データセクションの情報をセットする
        /// </summary>
        /// <param name="data">データセクションの情報</param>
        /// <returns>正常処理ならtrue、異常ならfalse</returns>
        public override bool SetDataSection(byte[] data)
        {
            // Both offsets are fixed, so data must hold at least 0x22 bytes; the result is always
            // reported as success.
            this.Phase = data[0x20];
            this.ErrorResultCode = data[0x21];
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var data = new byte[34 + HeaderSize];
            
            var cmd = CreateCommandbuffer();
            var dev = MockManager.Instance.MockDevices.Where(x => x.ProductNo == productNo && x.SerialNo == serialNo)?.FirstOrDefault();
            var idx = cmd.Length;
            // The mock state is placed 0x20 bytes past the command buffer length, and the
            // error-code byte after it stays zero.
            idx += 0x20;

            if (dev != null)
            {
                data[idx] = dev.EtherCatState;
                if (dev.IsA6 == false)
                {
                    // デバイスでA6以外は、モード1と2を反対で返す
                    if (data[idx] == 2) data[idx] = 1;
                    else if (data[idx] == 1) data[idx] = 2;
                }
            }            
            
            return data;
        }
    }
}
