/*
 * Reads one block of alarm history. The request names the block number and a maker-mode flag, and
 * the reply carries a block echo, a count byte and 15 fixed-size records. SetDataSection rejects a
 * reply whose echoed block differs from the requested one and appends each parsed record to
 * AlarmInfos. For mock mode, DummyResponse builds a byte image of such a reply from the alarms
 * stored for the mock device's product number. It fills the time and count fields with values
 * derived from the block number and the record index.
 */
namespace SampleProject.Drivers.PANATERM7.A7Command
{
    using System;
    using System.Collections.Generic;
    using CyleVik;
    using SampleProject.Model.Alarm;
    using SampleProject.Model.Logs;
    using SampleProject.Model.Managers;
    using SampleProject.Types.Enums;
    using SampleProject.Drivers.WELVAREX7.A7Command;

    /// <summary>
    /// アラーム発生時刻詳細情報を取得するコマンド(0x09 0x05)を生成する。
    /// </summary>
    public class ComGetAlarmHistories : A7CommandBase
    {
        /// <summary>
        /// Number of records in every block, used both when parsing and when building the mock
        /// reply.
        /// </summary>
        public const int HistoryNumOf0E95Command = 15;
        private int blockNo;
        private bool isMakerMode;

        /// <summary>
        /// アラーム発生時刻詳細情報を取得するコマンドを初期化する。
        /// </summary>
        public ComGetAlarmHistories(int blockNo, bool isMakerMode)
            : base(0x09, 0x05, 0x0A)
        {
            this.blockNo = blockNo;
            this.isMakerMode = isMakerMode;
        }

        /// <summary>
        /// Records are appended, not replaced, so two successful SetDataSection calls on one
        /// instance leave 30 entries.
        /// </summary>
        public List<AlarmAndWarningsInfo.AlarmInfo> AlarmInfos { get; private set; } = new List<AlarmAndWarningsInfo.AlarmInfo>();

        /// <summary>
        /// データ書き込みセクションのバイトデータを取得する。
        /// </summary>
        /// <returns>データ書き込みセクションのバイトデータ</returns>
        public override byte[] GetDataSection()
        {
            byte[] data = new byte[this.SendDataSectionSize];
            // Only the low byte of blockNo is sent, and the last two bytes are fixed at 0xFF.
            data[0] = (byte)blockNo;
            data[1] = (byte)(isMakerMode ? 1 : 0);
            data[2] = 0xFF;
            data[3] = 0xFF;
            return data;
        }

        /// <summary>
        /// データ書き込みセクションのバイトデータから値を取得する。
        /// </summary>
        /// <param name="data">データ書き込みセクションのバイトデータ</param>
        /// <returns>書き込み処理の成否</returns>
        public override bool SetDataSection(byte[] data)
        {
            int offset = 0;

            // The first reply byte must echo the requested block; a mismatch is logged as abnormal
            // and returns false with AlarmInfos unchanged.
            var blockNoReceived = data[offset++];
            if (blockNoReceived != this.blockNo)
            {
                P7Log.Print(P7LogTypes.Abnormal, $"Invalid blockNo.  blockNo(SEND):{this.blockNo} (RECV):{blockNoReceived}");
                return false;
            }

            // The count byte is skipped; exactly HistoryNumOf0E95Command records are read whatever
            // its value.
            offset++; // 個数

            // Each record is 19 bytes: three alarm number bytes, then four 32-bit unsigned values
            // in BitConverter's platform byte order. The reply therefore needs 2 + 15 × 19 = 287
            // bytes.
            for (int i = 0; i < HistoryNumOf0E95Command; i++)
            {
                var item = new AlarmAndWarningsInfo.AlarmInfo();
                item.AlarmNoMain = data[offset++];
                item.AlarmNoSub = data[offset++];
                item.AlarmNoFactor = data[offset++];
                item.PowerOnAccrualDetailTime = BitConverter.ToUInt32(data, offset);
                offset += 4;
                item.PowerOnAccrualDetailCount = BitConverter.ToUInt32(data, offset);
                offset += 4;
                item.RecoveryDetailTime = BitConverter.ToUInt32(data, offset);
                offset += 4;
                item.RecoveryDetailCount = BitConverter.ToUInt32(data, offset);
                offset += 4;
                AlarmInfos.Add(item);
            }

            return true;
        }

        /// <summary>
        /// モックモードで通信するとき、DLL処理でなくここでソフトからの応答を作成する。
        /// </summary>
        /// <param name="productNo">計算モデルのシリアルを取得するためのプロダクトナンバー</param>
        /// <param name="serialNo">計算モデルのシリアルを取得するためのシリアルナンバー</param>
        /// <returns>読み込んだ応答データ</returns>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            Device device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            // Alarms are looked up by the mock device's product number, and a null list ends the
            // mock with null.
            List<DeviceNotificationItem> alarmList = PanatermManager.Instance.GetAlarmsFromDbByProductNo(device.ProductNo);
            if (alarmList == null)
            {
                return null;
            }

            // The image holds 11 leading bytes plus 15 records of 19 bytes, and 11 + 285 = 296,
            // which is 0x0128, so the last record ends exactly at the array's end.
            var data = new byte[0x0128];
            data[0] = 0xFF;
            data[1] = 0x00;
            data[2] = 0x0E;
            data[3] = 0x26;
            data[4] = 0x01;
            data[5] = 0x09;
            data[6] = 0x05;
            data[7] = 0xFF;
            data[8] = 0xFF;
            data[9] = (byte)this.blockNo;
            data[10] = (byte)(this.isMakerMode ? 1 : 0);

            int offset = 11;
            for (var i = 0; i < HistoryNumOf0E95Command; i++)
            {
                // The first 15 stored alarms are used in order, so the list needs at least that
                // many entries.
                var alarmItem = alarmList[i];
                data[offset++] = (byte)alarmItem.AlarmMainNo;
                data[offset++] = (byte)alarmItem.AlarmSubNo;
                data[offset++] = (byte)alarmItem.AlarmSubSubNo;
                // The time fields depend only on the block. Block 0 gives 8 here and 4 for
                // recovery, and block 1 gives 4 and 2. Both counts fall by 123 per record, from
                // 10000 for the first record to 10000 - 123 × 14 = 8278 for the last.
                var powerOnAccrualDetailTimeData = BitConverter.GetBytes((uint)(8 - (this.blockNo * 4)));
                data[offset++] = powerOnAccrualDetailTimeData[0];
                data[offset++] = powerOnAccrualDetailTimeData[1];
                data[offset++] = powerOnAccrualDetailTimeData[2];
                data[offset++] = powerOnAccrualDetailTimeData[3];
                var powerOnAccrualDetailCountData = BitConverter.GetBytes((uint)(10000 - (123 * i)));
                data[offset++] = powerOnAccrualDetailCountData[0];
                data[offset++] = powerOnAccrualDetailCountData[1];
                data[offset++] = powerOnAccrualDetailCountData[2];
                data[offset++] = powerOnAccrualDetailCountData[3];
                var recoveryDetailTimeData = BitConverter.GetBytes((uint)(4 - (this.blockNo * 2)));
                data[offset++] = recoveryDetailTimeData[0];
                data[offset++] = recoveryDetailTimeData[1];
                data[offset++] = recoveryDetailTimeData[2];
                data[offset++] = recoveryDetailTimeData[3];
                var recoveryDetailCountData = BitConverter.GetBytes((uint)(10000 - (123 * i)));
                data[offset++] = recoveryDetailCountData[0];
                data[offset++] = recoveryDetailCountData[1];
                data[offset++] = recoveryDetailCountData[2];
                data[offset++] = recoveryDetailCountData[3];
            }

            return data;
        }

        /// <summary>
        /// 単体テストを実施するときに、結果を得るために実行する。
        /// </summary>
        /// <param name="responseCase">単体テストの応答パターン</param>
        /// <param name="productNo">プロダクト番号</param>
        /// <param name="serialNo">通信機器に表示されるシリアル番号(クエリパラメータ値)</param>
        /// <returns>成否</returns>
        public override bool UnitTestResponse(UnitTestCommandResponseCase responseCase, string productNo, string serialNo)
        {
            switch (responseCase)
            {
                case UnitTestCommandResponseCase.Case0:
                    // Case0 is the only success; Case1 and every other case return false.
                    return true;

                case UnitTestCommandResponseCase.Case1:
                    return false;

                default:
                    return false;
            }
        }
    }
}
