/*
 * Finds where the final best evaluation value was first reached in a tuning history. It scans from
 * the newest entry backward until the value changes. One overload works on chart points by X and Y
 * and returns an X value; the other works on AITuningResult records and returns either a best
 * trial number or a list index. Both return -1 for an empty list.
 */
using System.Collections.Generic;
using System.Linq;
using OxyPlot;

namespace SampleProject.Model.AITuning
{
    public class AITuningBestEvalValueLogic
    {
        /// <summary>
        /// 評価値の初期値
        /// </summary>
        public const double ExceptionValueNotCalculated = 65535;

        /// <summary>
        /// 評価値が例外的に世代変更された値
        /// </summary>
        public const double ExceptionValueGenerationChanged = 1E+08;

        /// <summary>
        /// 最良評価値の終了時点を計算する
        /// </summary>
        /// <returns></returns>
        public static int FindAITuningBestEvalValue(List<DataPoint> resultBestItemSource)
        {
            // データがない場合、-1を返却
            if (resultBestItemSource.Count <= 0)
            {
                return -1;
            }

            // 最良評価値を取得
            var maxYValue = resultBestItemSource.Last().Y;

            // 反転したリストを保持
            var reverseDataPoints = resultBestItemSource.OrderByDescending(i => i.X);

            // 最良評価値になる前までの数値を取得
            foreach (var d in reverseDataPoints)
            {
                // 評価値が一致しなくなったら
                if (!d.Y.Equals(maxYValue))
                {
                    // The first differing point found walking backward is the last one before the
                    // final value, and the next X is where that value begins. Example: Y values
                    // 5,3,2,2,2 at X 0..4 stop at X 1, so 2 is returned.
                    return ((int)d.X) + 1;
                }
            }

            // Reached when every Y equals the final value, so the smallest X is returned. Doubles
            // are compared exactly, so even a tiny difference counts as a change.
            return ((int)reverseDataPoints.Last().X);
        }

        /// <summary>
        /// Returns the last record's BestTrialNumber directly when no record has a negative one;
        /// otherwise it derives a list position from the evaluation values.
        /// </summary>
        public static int FindAITuningBestEvalValue(List<AITuningResult> results)
        {
            // データがない場合、-1を返却
            if (results.Count <= 0)
            {
                return -1;
            }

            // 最良トライアル番号に負の値がない場合
            if (!results.Any(x => x.BestTrialNumber < 0))
            {
                // 最後の最良トライアル番号を返却する
                return results.Last().BestTrialNumber.Value;
            }

            // 最良評価値を取得
            var bestEvalValue = results.Last().BestEvaluationValue;

            // 反転したリストを保持
            var reverseResults = results.OrderByDescending(i => i.TrialNumber);

            // 最良評価値になる前までの数値を取得
            foreach (var d in reverseResults)
            {
                // 評価値が一致しなくなったら
                if (!d.BestEvaluationValue.Equals(bestEvalValue))
                {
                    // 返却用:
                    // 所属するグラフの最終化チューニング回数の終わりを返す
                    var trialNo = d.TrialNumber + 1;
                    // Turns the trial after the differing record into its position in results.
                    // Example: trials 1..5 with best values 9,7,4,4,4 stop at trial 2, so the
                    // index of trial 3 is returned, which is 2 in trial order.
                    var retVal = results.FindIndex(r => r.TrialNumber == trialNo);

                    // If no record has that trial number, the last index is used instead.
                    return retVal == -1 ? results.Count - 1 : retVal;
                }
            }

            // Reached when every best value equals the last one.
            return 0;
        }
    }
}
