/*
 * Asks for the highest branch number of one parameter group. The one-byte body is the group, and
 * the first reply byte minus one becomes MaxNo. In mock mode, DummyResponse derives the reply from
 * the parameter database of the device matched by product and serial number.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using SampleProject.Drivers.PANATERM7.A6Command;
    using SampleProject.Model.Device;
    using SampleProject.Model.Managers;
    using SampleProject.Model.ParameterSettings;

    /// <summary>
    /// パラメータ最大枝番取得.
    /// </summary>
    public class ComGetParameterMaxNo : A6CommandBase
    {
        /// <summary>Initializes a new instance of the <see cref="ComGetParameterMaxNo" /> class.</summary>
        /// <param name="targetAssrotment">対象グループ.</param>
        public ComGetParameterMaxNo(int targetAssrotment)
            : base(0x0F, 0x0C, 0x01, 0x02)
        {
            this.TargetAssortment = targetAssrotment;
        }

        /// <summary>
        /// Gets or sets 対象グループ.
        /// </summary>
        public int TargetAssortment { get; set; }

        /// <summary>
        /// Gets パラメータ最大枝番.
        /// 値が0の場合はパラメータ未設定を意味する.
        /// </summary>
        public int MaxNo { get; private set; }

        /// <summary>
        /// 電文本体データセット.
        /// </summary>
        /// <returns>電文本体データセット.</returns>
        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];
            // Convert.ToByte throws OverflowException for a group outside 0 to 255.
            command[0] = System.Convert.ToByte(this.TargetAssortment);

            return command;
        }

        /// <summary>
        /// 電文本体データセット.
        /// </summary>
        /// <param name="data">受信データ.</param>
        /// <returns>処理成否.</returns>
        public override bool SetDataSection(byte[] data)
        {
            // For example, a first byte of 5 gives MaxNo 4, and 1 gives 0.
            this.MaxNo = data[0] - 1;
            return true;
        }

        /// <inheritdoc />
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // The product/serial pair must be in EditDevices, because FirstOrDefault yields null
            // otherwise and dev.ProductNo below then throws.
            ServoAmp dev = PanatermManager.Instance.EditDevices.Where(x => x.ProductNo == productNo && x.SerialNo == serialNo).FirstOrDefault();

            // DB上にある最大値+1 を返す
            List<Parameter> dbPrm = PanatermManager.Instance.GetParameterDB(dev.ProductNo);
            int maxNo = 0;
            if (dbPrm != null)
            {
                var editParameters = dbPrm.Where(x => x.Assrotment == this.TargetAssortment);
                if (editParameters.Count() > 0)
                {
                    // For example, stored Nos 0, 1 and 5 give 6, which SetDataSection turns back
                    // into 5; a group with no rows leaves 0.
                    maxNo = editParameters.Select(x => x.No).Max() + 1;
                }
            }

            // This is laid out like EchoResponse: length byte 2 for one data byte, motor number 1,
            // and 0xCF from (0x0C << 4) + 0x0F, followed by the data byte and a trailing 0.
            return new byte[] { 2, 1, 0xCF, (byte)maxNo, 0 };
        }
    }
}
