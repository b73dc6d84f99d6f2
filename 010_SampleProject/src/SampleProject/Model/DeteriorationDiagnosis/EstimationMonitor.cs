/*
 * Holds one diagnosis snapshot: the estimation setting and start flags, which are -1 when they
 * were not read, and the estimated values for each item, which the diagnosis class fills in.
 */
using System.Collections.Generic;

namespace SampleProject.Model.DeteriorationDiagnosis
{
    //診断情報を取得した際のモニタ情報
    public class EstimationMonitor
    {
        //診断ビット
        public const int LoadCharacteristicEstimatingSettingBit = 1;  //負荷特性推定設定
        public const int LoadCharacteristicEstimatingStartBit = 2;    //負荷特性推定開始
        public const int TorqueCommandEstimatingSettingBit = 3;       //トルク指令推定設定
        public const int TorqueCommandEstimatingStartBit = 4;         //トルク指令推定開始

        public Dictionary<DeteriorationDiagnosis.EstimationSubject, EstimationValueInfo> EstimatedValues { get; } =
            new Dictionary<DeteriorationDiagnosis.EstimationSubject, EstimationValueInfo>();

        public EstimationMonitor(int estimatingSetting = -1, int estimatingStart = -1)
        {
            EstimatingSetting = estimatingSetting;
            EstimatingStart = estimatingStart;
            // This replaces the dictionary created by the initializer with a new empty one. A
            // getter-only property can still be assigned in the constructor.
            EstimatedValues = new Dictionary<DeteriorationDiagnosis.EstimationSubject, EstimationValueInfo>();
        }

        public int EstimatingSetting { get; }

        public int EstimatingStart { get; }
    }
}
