/*
 * Builds the C7-model commands that read and write system and user parameters, each over a fixed
 * block of 26 slots. Reads send two id bytes per slot, from Parameter.GetAnssrotment and
 * Parameter.GetNo. They decode each reply slot from a 16-byte record of id bytes, value, minimum,
 * maximum and a 2-byte attribute into a new Parameter. Their DummyResponse builds a 427-byte reply
 * from the matching device among PanatermManager's edit devices. Writes send six bytes per slot:
 * the two id bytes, then a 4-byte value. Unrequested slots keep DefaultId, or 0xFF, 0xFF with
 * value 0.
 */
using SampleProject.Model.ParameterSettings;
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Drivers.WELVAREX7.A7Command;

namespace SampleProject.Drivers.PANATERM7.A7Command.C7Model
{
    /// <summary>
    /// システムパラメーターアクセス[58]
    /// </summary>
    public class ComC7ReadSystemParameters : A7CommandBase
    {
        /// <summary> パラメータ数 </summary>
        private const int Parameters = 26;
        /// <summary> デフォルトパラメーターID </summary>
        private const int DefaultId = 255255000;

        /// <summary> 取得対象パラメータIDリスト </summary>
        public int[] TargetParameterIdList { get; private set; } = Enumerable.Repeat(DefaultId, Parameters).ToArray();
        /// <summary> 取得結果パラメータリスト </summary>
        public Parameter[] ResultParameterList { get; private set; } = new Parameter[Parameters];

        /// <summary>
        /// コマンドをセットする
        /// </summary>
        /// <param name="systemParameterIdList">システムパラメーターIDリスト</param>
        public ComC7ReadSystemParameters(List<int> systemParameterIdList)
            : base(0x07, 0x0A, 0x003A, 0x0000, 0x0000)
        {
            // A null list leaves all 26 slots at DefaultId, so the command asks for nothing.
            if (systemParameterIdList == null)
            {
                return;
            }

            // At most 26 ids are taken: with 30 ids only the first 26 are kept, and with 3 ids
            // slots 3–25 stay DefaultId.
            int nMax = Math.Min(systemParameterIdList.Count, TargetParameterIdList.Length);
            for (int i = 0; i < nMax; i++)
            {
                TargetParameterIdList[i] = systemParameterIdList[i];
            }
        }

        /// <summary>
        /// データセクションの情報を得る
        /// </summary>
        /// <returns>データセクションの情報</returns>
        public override byte[] GetDataSection()
        {
            // Each slot fills two bytes in order, so 26 slots occupy the first 52 bytes; any bytes
            // beyond them stay zero.
            var dataBuffer = new byte[SendDataSize];

            // The loop always covers all 26 slots, including unrequested ones carrying DefaultId.
            for (int i = 0; i < Parameters; i++)
            {
                // Both parts of the id are narrowed to a byte, so only their low eight bits are
                // sent.
                dataBuffer[i * 2 + 0] = (byte)Parameter.GetAnssrotment(TargetParameterIdList[i]);
                dataBuffer[i * 2 + 1] = (byte)Parameter.GetNo(TargetParameterIdList[i]);
            }
            return dataBuffer;
        }

        /// <summary>
        /// データセクションの情報をセットする
        /// </summary>
        /// <param name="data">データセクションの情報</param>
        /// <returns>正常処理ならtrue、異常ならfalse</returns>
        public override bool SetDataSection(byte[] data)
        {
            // On any result other than OkResponse nothing is decoded and ResultParameterList keeps
            // its previous contents.
            if (Result != WELVAREX7.Enums.CommandResultTypes.OkResponse)
            {
                return false;
            }

            for (int i = 0; i < Parameters; i++)
            {
                // Records are 16 bytes each, starting at offset 0 of the data section; slot 2, for
                // example, starts at byte 32, with its id bytes at 32–33.
                var id = Parameter.GetId(data[i * 16 + 0], data[i * 16 + 1]);
                // An empty slot is stored as null, so ResultParameterList keeps 26 entries with
                // gaps rather than being compacted.
                if (id == DefaultId)
                {
                    //--- データなし
                    this.ResultParameterList[i] = null;
                    continue;
                }
                // Only the id and four numeric fields come from the reply. Bytes 6–9, 10–13 and
                // 2–5 are passed as 32-bit integers and bytes 14–15 as an unsigned 16-bit value,
                // matching the minimum, maximum, value and attribute positions DummyResponse
                // writes. Every other argument is a constant.
                var parameter = new Parameter(id, -1, -1, -1, 0, SampleProject.Properties.Resources.ForManufacturerUse,
                    "-", string.Empty, "-", BitConverter.ToInt32(data, i * 16 + 6), BitConverter.ToInt32(data, i * 16 + 10), BitConverter.ToInt32(data, i * 16 + 2), BitConverter.ToUInt16(data, i * 16 + 14),
                    0, SampleProject.Properties.Resources.ForManufacturerUse, string.Empty, 1.0, 0, 0, 0, 0, 0, 0, 0,
                    1, 0, 1, 0, 0, 0, 0, 0, 0, 0, string.Empty, 0, 0);
                this.ResultParameterList[i] = parameter;
            }

            // The reply is read without a length check, so it must hold at least 26 × 16 = 416
            // bytes.
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            #region --- 対象パラメータ ---

            // A device with the given product and serial numbers must exist among the edit
            // devices, and its first child supplies the settings used as the mock's answers.
            var devicePam = Model.Managers.PanatermManager.Instance.EditDevices.Where(x => x.ProductNo == productNo && x.SerialNo == serialNo)?.FirstOrDefault();
            var parameters = devicePam.Childs[0].SettingParameters;
            var targetPrams = new Parameter[Parameters];
            // Each requested id is looked up in those settings; an id absent from them leaves null
            // in targetPrams, which later marks the reply as an error.
            for (int i = 0; i < TargetParameterIdList.Count(); i++)
            {
                //--- パラメータIDはデフォルトIDではない
                if (this.TargetParameterIdList[i] != DefaultId)
                {
                    //--- デバイスから取得した値
                    targetPrams[i] = parameters.Where(x => x.Id == this.TargetParameterIdList[i]).FirstOrDefault();
                }
            }
            #endregion

            #region --- データ ---

            // Nine leading bytes plus 26 records of 16 bytes end at byte 425; bytes 425 and 426
            // follow, giving 427 in total.
            var data = new byte[427];
            data[0] = 0xFF;
            // The motor number is truncated to a byte, so only values 0–255 pass through
            // unchanged.
            data[1] = (byte)TargetMotorNo;
            data[2] = 0x0E;
            data[3] = 0xA7;
            data[4] = 0x01;
            // Command mode and kind are echoed from this command's own properties.
            data[5] = CommandMode;
            data[6] = CommandKind;
            data[7] = 0xFF;
            data[8] = 0xFF;

            bool error = false;
            // i indexes both TargetParameterIdList and targetPrams, so record i answers request i.
            for (int i = 0; i < TargetParameterIdList.Length; i++)
            {
                // 9byteスタート
                var idx = 9 + (i * 16);

                // Unrequested slots are written as id bytes 0xFF, 0xFF with a zero body.
                if (TargetParameterIdList[i] == DefaultId)
                {
                    data[idx + 0] = 0xFF;
                    data[idx + 1] = 0xFF;
                    for (int j = 2; j < 16; j++)
                    {
                        data[idx + j] = 0x00;
                    }
                }
                else
                {
                    data[idx + 0] = (byte)Model.ParameterSettings.Parameter.GetAnssrotment(TargetParameterIdList[i]);
                    data[idx + 1] = (byte)Model.ParameterSettings.Parameter.GetNo(TargetParameterIdList[i]);
                    // A requested id not found on the device still echoes its id bytes but gets a
                    // zero body and sets the error flag.
                    if (targetPrams[i] == null)
                    {
                        //--- データなし
                        error = true;
                        for (int j = 2; j < 16; j++)
                        {
                            data[idx + j] = 0x00;
                        }
                    }
                    else
                    {
                        // Value, minimum and maximum are cast to int and written as 4 bytes each
                        // in BitConverter order at record offsets 2, 6 and 10, the same offsets
                        // SetDataSection reads.
                        byte[] value = BitConverter.GetBytes((int)targetPrams[i].Value);
                        byte[] min = BitConverter.GetBytes((int)targetPrams[i].Min);
                        byte[] max = BitConverter.GetBytes((int)targetPrams[i].Max);

                        for (int j = 0; j < 4; j++)
                        {
                            data[idx + 2 + j] = value[j];
                            data[idx + 6 + j] = min[j];
                            data[idx + 10 + j] = max[j];
                        }
                        // The attribute is narrowed to a byte before widening to short, so only
                        // its low eight bits survive.
                        byte[] attr = BitConverter.GetBytes((short)(byte)targetPrams[i].Attribute);
                        data[idx + 14] = attr[0];
                        data[idx + 15] = attr[1];
                    }
                }
            }
            // Byte 425 becomes 0x84 when at least one requested id was missing and 0x00 otherwise.
            data[425] = (byte)(error ? 0x84 : 0x00);
            data[426] = 0x00;

            #endregion

            // The reply is a complete frame including its leading bytes, not just a data section.
            return data;
        }
    }

    /// <summary>
    /// ユーザーパラメーターアクセス[58]
    /// </summary>
    public class ComC7ReadUserParameters : A7CommandBase
    {
        /// <summary> パラメータ数 </summary>
        private const int Parameters = 26;
        /// <summary> デフォルトパラメーターID </summary>
        private const int DefaultId = 255255000;

        /// <summary> 取得対象パラメータIDリスト </summary>
        public int[] TargetParameterIdList { get; private set; } = Enumerable.Repeat(DefaultId, Parameters).ToArray();
        /// <summary> 取得結果パラメータリスト </summary>
        public Parameter[] ResultParameterList { get; private set; } = new Parameter[Parameters];

        /// <summary>
        /// コマンドをセットする
        /// </summary>
        /// <param name="userParameterIdList">ユーザーパラメーターIDリスト</param>
        public ComC7ReadUserParameters(List<int> userParameterIdList)
            : base(0x07, 0x07, 0x003A, 0x0000, 0x0000)
        {
            // Same slot filling as the system-parameter read: a null list leaves every slot at
            // DefaultId, and at most 26 ids are copied.
            if (userParameterIdList == null)
            {
                return;
            }

            int nMax = Math.Min(userParameterIdList.Count, TargetParameterIdList.Length);
            for (int i = 0; i < nMax; i++)
            {
                TargetParameterIdList[i] = userParameterIdList[i];
            }
        }

        /// <summary>
        /// データセクションの情報を得る
        /// </summary>
        /// <returns>データセクションの情報</returns>
        public override byte[] GetDataSection()
        {
            // Same two-byte-per-slot layout as the system-parameter read; only the command codes
            // passed to the base constructor differ.
            var dataBuffer = new byte[SendDataSize];

            for (int i = 0; i < Parameters; i++)
            {
                dataBuffer[i * 2 + 0] = (byte)Parameter.GetAnssrotment(TargetParameterIdList[i]);
                dataBuffer[i * 2 + 1] = (byte)Parameter.GetNo(TargetParameterIdList[i]);
            }
            return dataBuffer;
        }

        /// <summary>
        /// データセクションの情報をセットする
        /// </summary>
        /// <param name="data">データセクションの情報</param>
        /// <returns>正常処理ならtrue、異常ならfalse</returns>
        public override bool SetDataSection(byte[] data)
        {
            // Decoding matches the system-parameter read: nothing is decoded unless the result is
            // OkResponse, and empty slots become null.
            if (Result != WELVAREX7.Enums.CommandResultTypes.OkResponse)
            {
                return false;
            }

            for (int i = 0; i < Parameters; i++)
            {
                var id = Parameter.GetId(data[i * 16 + 0], data[i * 16 + 1]);
                if (id == DefaultId)
                {
                    //--- データなし
                    this.ResultParameterList[i] = null;
                    continue;
                }
                var parameter = new Parameter(id, -1, -1, -1, 0, SampleProject.Properties.Resources.ForManufacturerUse,
                    "-", string.Empty, "-", BitConverter.ToInt32(data, i * 16 + 6), BitConverter.ToInt32(data, i * 16 + 10), BitConverter.ToInt32(data, i * 16 + 2), BitConverter.ToUInt16(data, i * 16 + 14),
                    0, SampleProject.Properties.Resources.ForManufacturerUse, string.Empty, 1.0, 0, 0, 0, 0, 0, 0, 0,
                    1, 0, 1, 0, 0, 0, 0, 0, 0, 0, string.Empty, 0, 0);
                this.ResultParameterList[i] = parameter;
            }

            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            #region --- 対象パラメータ ---

            // As in the system-parameter read, a matching edit device must exist, and its first
            // child's settings answer each requested id.
            var devicePam = Model.Managers.PanatermManager.Instance.EditDevices.Where(x => x.ProductNo == productNo && x.SerialNo == serialNo)?.FirstOrDefault();
            var parameters = devicePam.Childs[0].SettingParameters;
            var targetPrams = new Parameter[Parameters];
            for (int i = 0; i < TargetParameterIdList.Count(); i++)
            {
                //--- パラメータIDはデフォルトIDではない
                if (this.TargetParameterIdList[i] != DefaultId)
                {
                    //--- デバイスから取得した値
                    targetPrams[i] = parameters.Where(x => x.Id == this.TargetParameterIdList[i]).FirstOrDefault();
                }
            }
            #endregion

            #region --- データ ---

            var data = new byte[427];
            data[0] = 0xFF;
            data[1] = (byte)TargetMotorNo;
            data[2] = 0x0E;
            data[3] = 0xA7;
            data[4] = 0x01;
            data[5] = CommandMode;
            data[6] = CommandKind;
            data[7] = 0xFF;
            data[8] = 0xFF;

            bool error = false;
            for (int i = 0; i < TargetParameterIdList.Length; i++)
            {
                // 9byteスタート
                var idx = 9 + (i * 16);

                if (TargetParameterIdList[i] == DefaultId)
                {
                    data[idx + 0] = 0xFF;
                    data[idx + 1] = 0xFF;
                    for (int j = 2; j < 16; j++)
                    {
                        data[idx + j] = 0x00;
                    }
                }
                else
                {
                    data[idx + 0] = (byte)Model.ParameterSettings.Parameter.GetAnssrotment(TargetParameterIdList[i]);
                    data[idx + 1] = (byte)Model.ParameterSettings.Parameter.GetNo(TargetParameterIdList[i]);
                    if (targetPrams[i] == null)
                    {
                        error = true;
                        //--- データなし
                        for (int j = 2; j < 16; j++)
                        {
                            data[idx + j] = 0x00;
                        }
                    }
                    else
                    {
                        byte[] value = BitConverter.GetBytes((int)targetPrams[i].Value);
                        byte[] min = BitConverter.GetBytes((int)targetPrams[i].Min);
                        byte[] max = BitConverter.GetBytes((int)targetPrams[i].Max);

                        for (int j = 0; j < 4; j++)
                        {
                            data[idx + 2 + j] = value[j];
                            data[idx + 6 + j] = min[j];
                            data[idx + 10 + j] = max[j];
                        }
                        byte[] attr = BitConverter.GetBytes((short)(byte)targetPrams[i].Attribute);
                        data[idx + 14] = attr[0];
                        data[idx + 15] = attr[1];
                    }
                }
            }
            // Byte 425 is 0x84 if any requested id had no matching setting.
            data[425] = (byte)(error ? 0x84 : 0x00);
            data[426] = 0x00;

            #endregion

            return data;
        }
    }

    /// <summary>
    /// システムパラメーターアクセス[162]
    /// </summary>
    public class ComC7WriteSystemParameters : A7CommandBase
    {
        /// <summary> パラメータ数 </summary>
        public const int Parameters = 26;

        /// <summary> 対象パラメータ </summary>
                                                                                                              public Tuple<byte, byte, int>[] TargetParameter { get; private set; } = Enumerable.Repeat(Tuple.Create<byte, byte, int>(0xFF, 0xFF, 0x00), Parameters).ToArray();

        /// <summary>
        /// コマンドをセットする
        /// </summary>
        /// <param name="target">対象のパラメータリスト</param>
        public ComC7WriteSystemParameters(List<Model.ParameterSettings.Parameter> target)
            : base(0x07, 0x0B, 0x00A2, 0x0000, 0x0000)
        {
            // A null list leaves all 26 slots at 0xFF, 0xFF with value 0.
            if (target == null)
            {
                return;
            }

            // Only the first 26 parameters are taken; each Id is split into two bytes and its
            // Value is cast to int.
            int nMax = Math.Min(target.Count, TargetParameter.Length);
            for (int i = 0; i < nMax; i++)
            {
                Model.ParameterSettings.Parameter tmp = target[i];
                TargetParameter[i] = Tuple.Create<byte, byte, int>(
                    (byte)Model.ParameterSettings.Parameter.GetAnssrotment(tmp.Id),
                    (byte)Model.ParameterSettings.Parameter.GetNo(tmp.Id), (int)tmp.Value);
            }
        }

        /// <summary>
        /// データセクションの情報を得る
        /// </summary>
        /// <returns>データセクションの情報</returns>
        public override byte[] GetDataSection()
        {
            // i is the write cursor: each slot adds 2 id bytes and a 4-byte value, so slot n
            // starts at n × 6 and the 26 slots fill 156 bytes.
            var dataBuffer = new byte[SendDataSize];
            int i = 0;

            for (int nIndex = 0; nIndex < Parameters; nIndex++)
            {
                var tmp = TargetParameter[nIndex];
                dataBuffer[i++] = tmp.Item1;
                dataBuffer[i++] = tmp.Item2;
                // The value is copied in BitConverter byte order, the same order the dummy read
                // replies use for their integers.
                var buf = BitConverter.GetBytes(tmp.Item3);
                Array.Copy(buf, 0, dataBuffer, i, buf.Length);
                i += buf.Length;
            }

            // Unused slots send 0xFF, 0xFF and a zero value.
            return dataBuffer;
        }
    }

    /// <summary>
    /// ユーザーパラメーターアクセス[162]
    /// </summary>
    public class ComC7WriteUserParameters : A7CommandBase
    {
        /// <summary> パラメータ数 </summary>
        public const int Parameters = 26;

        /// <summary> 対象パラメータ </summary>
                                                                                                              public Tuple<byte, byte, int>[] TargetParameter { get; private set; } = Enumerable.Repeat(Tuple.Create<byte, byte, int>(0xFF, 0xFF, 0x00), Parameters).ToArray();

        /// <summary>
        /// コマンドをセットする
        /// </summary>
        /// <param name="target">対象のパラメータリスト</param>
        public ComC7WriteUserParameters(List<Model.ParameterSettings.Parameter> target)
            : base(0x07, 0x08, 0x00A2, 0x0000, 0x0000)
        {
            // Same as the system-parameter write: a null list leaves every slot at 0xFF, 0xFF with
            // value 0, and at most 26 parameters are taken.
            if (target == null)
            {
                return;
            }

            int nMax = Math.Min(target.Count, TargetParameter.Length);
            for (int i = 0; i < nMax; i++)
            {
                Model.ParameterSettings.Parameter tmp = target[i];
                TargetParameter[i] = Tuple.Create<byte, byte, int>(
                    (byte)Model.ParameterSettings.Parameter.GetAnssrotment(tmp.Id),
                    (byte)Model.ParameterSettings.Parameter.GetNo(tmp.Id), (int)tmp.Value);
            }
        }

        /// <summary>
        /// データセクションの情報を得る
        /// </summary>
        /// <returns>データセクションの情報</returns>
        public override byte[] GetDataSection()
        {
            // Same six-byte-per-slot layout as the system-parameter write, with slot n at byte n ×
            // 6.
            var dataBuffer = new byte[SendDataSize];
            int i = 0;

            for (int nIndex = 0; nIndex < Parameters; nIndex++)
            {
                var tmp = TargetParameter[nIndex];
                dataBuffer[i++] = tmp.Item1;
                dataBuffer[i++] = tmp.Item2;
                var buf = BitConverter.GetBytes(tmp.Item3);
                Array.Copy(buf, 0, dataBuffer, i, buf.Length);
                i += buf.Length;
            }

            return dataBuffer;
        }
    }
}
