/*
 * Holds one monitor sample: raw input and output signal words plus the current block number.
 * GetPinState turns the words into one on/off state per configured pin.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace BlockEditor2.Model
{
    /// <summary>モニタデータ</summary>
    public class MonitorData
    {
        private uint inData;
        private uint outData;
        /// <summary>入力信号</summary>
        public uint SignalInData { set => inData = value; }
        /// <summary>出力信号</summary>
        public uint SignalOutData { set => outData = value; }

        /// <summary>現在のブロック番号</summary>
        /// <remarks>-1の場合運転していない</remarks>
        public int BlockNumber { get; set; }

        /// <summary>ピン配置情報を取得/設定</summary>
        public List<PinsConfig> PinsConfigs { get; set; } = new List<PinsConfig>();

        /// <summary>ピンの状態</summary>
        public List<bool> GetPinState()
        {
            // States keep the order of PinsConfigs, and an empty list gives an empty result.
            var states = PinsConfigs.Select(cfg =>
            {
                if (cfg.Type == PinsConfig.PinTypes.Input)
                {
                    // A pin is on when any bit of its Mask is set in the matching word: Mask 0x4
                    // with inData 0x6 gives true, and with inData 0x3 gives false.
                    return Convert.ToBoolean(cfg.Mask & inData);
                }
                else
                {
                    return Convert.ToBoolean(cfg.Mask & outData);
                }
            }).ToList();

            return states;
        }

    }
}
