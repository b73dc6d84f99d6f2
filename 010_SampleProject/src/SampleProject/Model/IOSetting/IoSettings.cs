/*
 * Reads the pin-assignment data for a product number through PanatermManager and wraps it in model
 * types, through one lazily created shared instance. Each method queries the database on every
 * call and keeps no cache. A null result from the manager gives null only from GetControlMode,
 * while the list methods and GetPinLimit return empty results instead.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Model.Common;
using SampleProject.Model.Device;
using SampleProject.Model.Entity.Common;
using SampleProject.Model.Entity.IOSetting;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;

namespace SampleProject.Model.IOSetting
{
    /// <summary>
    /// 入出力（ピン割付）の設定：品番のDBから、制御モード、ピンとパラメータの割付、信号、割付の制限を読む
    /// </summary>
    public class IoSettings
    {
        /// <summary>
        /// Lazy&lt;T&gt; in its default mode creates the instance once, on first access to
        /// Instance, even when several threads reach it at the same time.
        /// </summary>
        private static readonly Lazy<IoSettings> instance = new Lazy<IoSettings>(() => new IoSettings());

        private IoSettings()
        {
        }

        public static IoSettings Instance => instance.Value;

        /// <summary>品番の制御モード（DBの ControlMode の行）</summary>
        public ControlMode GetControlMode(string productNo)
        {
            // Only the first row is used; a null table and an empty one both give null.
            var entity = PanatermManager.Instance.GetTableDB<ControlModeEntity>(productNo)?.FirstOrDefault();
            return entity == null ? null : new ControlMode(entity);
        }

        /// <summary>ピンとパラメータの割付</summary>
        public List<PinParamInfo> GetPinParamAllocations(string productNo)
        {
            return PanatermManager.Instance.GetPinsFromDbByProductNo(productNo) ?? new List<PinParamInfo>();
        }

        /// <summary>X4コネクタの信号</summary>
        public List<PinSignalInfo> GetPinSignalInfoX4List(string productNo, Motor.MotorType motorType)
        {
            return (PanatermManager.Instance.GetSignalFromDbByProductNo(productNo, motorType) ?? new List<PinSignalInfo>())
                .Where(s => s.IsX4Connection).ToList();
        }

        /// <summary>割付の制限（信号ごとの接点、重複できる信号、同じ設定にできる信号、割り付けられないピン）</summary>
        public PinLimitInfo GetPinLimit(string productNo)
        {
            var limit = new PinLimitInfo();
            foreach (var signal in PanatermManager.Instance.GetTableDB<SignalsEntity>(productNo) ?? new List<SignalsEntity>())
            {
                var code = signal.SignalCode ?? string.Empty;
                // Indexer assignment means a repeated signal code overwrites the earlier row's
                // entries, so the last row wins; a null code is stored under the empty string.
                limit.ContactLimit[code] = (ContactLimitTypes)signal.ContactLimit;
                limit.Overlap[code] = Split(signal.OverlapLimit).ToList();
                if (signal.SameSetLimit != 0)
                {
                    limit.SameSetList.Add(code);
                }

                // Entries that do not parse as an int, or that parse as negative, are dropped: "3,
                // x;-1" gives [3].
                limit.AssignLimit[code] = Split(signal.ProhibitPins).Select(p => int.TryParse(p, out var pin) ? pin : -1).Where(p => p >= 0).ToList();
            }

            return limit;
        }

        private static IEnumerable<string> Split(string text)
        {
            return (text ?? string.Empty).Split(new[] { ',', ' ', ';' }, StringSplitOptions.RemoveEmptyEntries);
        }
    }
}
