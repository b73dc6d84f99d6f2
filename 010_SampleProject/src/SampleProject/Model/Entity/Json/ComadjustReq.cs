/*
 * Defines the JSON request for gain adjustment: a top-level object with "method" (default
 * "analysis") and "query", which holds the "waves" data and the "analysis_conditions" parameters.
 * Each constructor creates its nested objects, so a freshly built request already has a query, an
 * empty wave list and default conditions. The DataMember names set the JSON keys, including keys
 * such as "3rd_notch_frequency" that begin with a digit and so cannot be C# property names.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace SampleProject.Model.Entity.Json
{
    /// <summary>
    /// ゲイン調整要求のJson定義です。
    /// </summary>
    [DataContract]
    public class ComAdjustReq
    {
        /// <summary>
        /// コマンドを取得または設定します。
        /// </summary>
        [DataMember(Name = "method")]
        public string Method { get; set; } = "analysis";

        /// <summary>
        /// ゲイン調整条件を取得または設定します。
        /// </summary>
        [DataMember(Name = "query")]
        public AdjustQuery Query { get; set; }

        /// <summary>
        /// 新しいインスタンスを作成します。
        /// </summary>
        public ComAdjustReq()
        {
            // Query is created here so a caller can write
            // request.Query.Condition.FeedbackStiffness or add to request.Query.Waves straight
            // after construction, with no null checks.
            Query = new AdjustQuery();
        }

        /// <summary>
        /// ゲイン調整条件のクラスです。
        /// </summary>
        [DataContract]
        public class AdjustQuery
        {
            /// <summary>
            /// 新しいインスタンスを作成します。
            /// </summary>
            public AdjustQuery()
            {
                // Waves starts empty, and each inner list holds one wave's integer values. For
                // example, two waves of three values serialize as [[1,2,3],[4,5,6]].
                Waves = new List<List<int>>();
                // A new condition has status "positioning", and every long field is 0 until set.
                // Those zeros are still written to the JSON unless the caller assigns real values.
                Condition = new AjustCond();
            }

            /// <summary>
            /// 取得したデータを取得または設定します。
            /// </summary>
            [DataMember(Name = "waves")]
            public List<List<int>> Waves { get; set; }

            /// <summary>
            /// ゲイン調整サーバへの要求パラメータを指定します。
            /// </summary>
            [DataMember(Name = "analysis_conditions")]
            public AjustCond Condition { get; set; }
        }

        /// <summary>
        /// ゲイン調整サーバへの要求パラメータ定義です。
        /// </summary>
        [DataContract]
        public class AjustCond
        {
            /// <summary>
            /// 状態を取得または設定します。
            /// </summary>
            [DataMember(Name = "status")]
            public string Status { get; set; } = "positioning";

            /// <summary>
            /// フィードバック剛性を取得または設定します。
            /// </summary>
            [DataMember(Name = "feedback_stiffness")]
            public long FeedbackStiffness { get; set; }

            /// <summary>
            /// 第3ノッチ周波数を取得または設定します。
            /// </summary>
            [DataMember(Name = "3rd_notch_frequency")]
            public long ThirdNotchFrequency { get; set; }

            /// <summary>
            /// 第3ノッチ幅を取得または設定します。
            /// </summary>
            [DataMember(Name = "3rd_notch_width")]
            public long ThirdNotchWidth { get; set; }

            /// <summary>
            /// 第3ノッチ深さを取得または設定します。
            /// </summary>
            [DataMember(Name = "3rd_notch_depth")]
            public long ThirdNotchDepth { get; set; }

            /// <summary>
            /// 第4ノッチ周波数を取得または設定します。
            /// </summary>
            [DataMember(Name = "4th_notch_frequency")]
            public long FourthNotchFrequency { get; set; }

            /// <summary>
            /// 第4ノッチ幅を取得または設定します。
            /// </summary>
            [DataMember(Name = "4th_notch_width")]
            public long FourthNotchWidth { get; set; }

            /// <summary>
            /// 第4ノッチ深さを取得または設定します。
            /// </summary>
            [DataMember(Name = "4th_notch_depth")]
            public long FourthNotchDepth { get; set; }
        }
    }
}
