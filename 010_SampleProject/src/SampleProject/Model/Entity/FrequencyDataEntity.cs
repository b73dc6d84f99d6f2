using System;

namespace SampleProject.Model.Entity
{
    /// <summary>
    /// FrequencyData情報を保持するエンティティです。
    /// </summary>
    public class FrequencyDataEntity
    {
        /// <summary>
        /// インデックス を取得または設定します。
        /// </summary>
        public int Index { get; set; }
        /// <summary>
        /// RATE 0 を取得または設定します。
        /// </summary>
        public double Rate0 { get; set; }
        /// <summary>
        /// RATE 1 を取得または設定します。
        /// </summary>
        public double Rate1 { get; set; }
        /// <summary>
        /// RATE 2 を取得または設定します。
        /// </summary>
        public double Rate2 { get; set; }
        /// <summary>
        /// RATE 3 を取得または設定します。
        /// </summary>
        public double Rate3 { get; set; }
        /// <summary>
        /// RATE 4 を取得または設定します。
        /// </summary>
        public double Rate4 { get; set; }
        /// <summary>
        /// RATE 5 を取得または設定します。
        /// </summary>
        public double Rate5 { get; set; }
        /// <summary>
        /// RATE 6 を取得または設定します。
        /// </summary>
        public double Rate6 { get; set; }
        /// <summary>
        /// RATE 7 を取得または設定します。
        /// </summary>
        public double Rate7 { get; set; }
    }
}
