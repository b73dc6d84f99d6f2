using System.Collections.Generic;

namespace SampleProject.Model.SafetySettings
{
    /// <summary>
    /// 安全モニタ専用グラフ Model
    /// </summary>
    public class SafetyWaveGraphItem
    {
        /// <summary>
        /// グラフ表示チェック項目リスト
        /// </summary>
        public List<string> SafetyMeasurementSignals { get; } = new List<string>()
        {
            "位置偏差",
            "トルク指令",
            "モータ速度",
            "DI1（SS1開始）",
            "DO1（STO状態）",
            "DO3（SS1完了）",
        };

        /// <summary>
        /// グラフ用 取得データのタイトル
        /// </summary>
        public List<string> DataKinds { get; } = new List<string>()
        {
            "位置偏差",
            "トルク指令",
            "モータ速度",
            "DI1（SS1開始）",
            "DO1（STO状態）",
            "DO3（SS1完了）",
            "SI1（SS1トリガ）"
        };
    }
}
