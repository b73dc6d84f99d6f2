/*
 * Converts a stored parameter-settings entity into typed tuning settings. Integer codes become
 * enums, and comma-separated value strings become lists of 64-bit integers. The parameterless
 * constructor leaves every list empty.
 */
using System;
using System.Collections.Generic;
using SampleProject.Types.Enums;

namespace SampleProject.Model.AITuning
{
    public class AiParameterSettings
    {
        public AiParameterSettings()
        {
        }

        public AiParameterSettings(Entity.AiParameterSettingsEntity entity)
        {
            ParameterId = entity.ParameterId;
            // The casts do not check that a code is a defined member of its enum.
            AdjustTargetCheckType = (AiTuningCheckType)entity.AdjustTargetCheckType;
            AdjustInitialType = (AiTuningAdjustInitialType)entity.AdjustInitialType;
            // The property initializers create the lists before this body runs, so Add works here.
            // Example: "10,-,30" gives [10, 30]. An empty entry, as in "1,,2", throws
            // FormatException, and a null string throws on Split.
            foreach (var item in entity.AdjustInitialValue.Split(','))
            {
                if (item == "-")
                {
                    continue;
                }

                AdjustInitialValues.Add(Int64.Parse(item));
            }

            AdjustRangeType = (AiTuningAdjustRangeType)entity.AdjustRangeType;
            // Parsed the same way as the initial values: "-" entries are skipped and every other
            // entry must parse.
            foreach (var item in entity.AdjustRangeValue.Split(','))
            {
                if (item == "-")
                {
                    continue;
                }

                AdjustRangeValues.Add(Int64.Parse(item));
            }

            AdjustRangeLimitationType = (AiTuningAdjustRangeLimitationType)entity.AdjustRangeLimitationType;
            // Same rule again: a single "-" yields an empty list rather than an error.
            foreach (var item in entity.AdjustRangeLimitationValue.Split(','))
            {
                if (item == "-")
                {
                    continue;
                }


                AdjustRangeLimitationValues.Add(Int64.Parse(item));
            }

            AdjustStepSize = entity.AdjustStepSize;
        }

        public int ParameterId { get; set; }
        public AiTuningCheckType AdjustTargetCheckType { get; set; }
        public AiTuningAdjustInitialType AdjustInitialType { get; set; }
        public List<Int64> AdjustInitialValues { get; set; } = new List<Int64>();
        public AiTuningAdjustRangeType AdjustRangeType { get; set; }
        public List<Int64> AdjustRangeValues { get; set; } = new List<Int64>();
        public AiTuningAdjustRangeLimitationType AdjustRangeLimitationType { get; set; }
        public List<Int64> AdjustRangeLimitationValues { get; set; } = new List<Int64>();
        public Int64 AdjustStepSize { get; set; }
    }
}
