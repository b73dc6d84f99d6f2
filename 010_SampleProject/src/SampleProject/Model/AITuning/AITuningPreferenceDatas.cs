/*
 * Holds the AI tuning preferences as one data-contract object. The members cover the waveform
 * parameter, judgement target and type, evaluation offset and averaging, sensor setting,
 * stabilization limits, cycle, purpose, input method, and per-parameter and running-pattern lists.
 * Reference-typed members start as null, so a new instance has no WaveGraphicParameter,
 * SensorSetting, Params or RunningPatterns until they are assigned or deserialized. The two nested
 * classes are plain serializable records whose JSON keys are fixed by attribute rather than taken
 * from the property names.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Newtonsoft.Json;
using SampleProject.Model.WaveGraphic;

namespace SampleProject.Model.AITuning
{
	[DataContract]
	public class AITuningPreferenceDatas
	{
		[DataMember]
		public WaveGraphicParameter WaveGraphicParameter { get; set; } = null;

		[DataMember]
		public JudgeTargetEnum JudgeTarget { get; set; } = default(JudgeTargetEnum);

		[DataMember]
		public int EvalDataOffset { get; set; } = default(int);

		[DataMember]
		public int EvalDataMovingAverageCount { get; set; } = default(int);

		[DataMember]
		public AITuningSensorSetting SensorSetting { get; set; } = null;

		[DataMember]
		public double StabilizationRange { get; set; } = default(double);

		[DataMember]
		public int StabilizationRangeMin { get; set; } = default(int);

		[DataMember]
		public int StabilizationRangeMax { get; set; } = default(int);

		[DataMember]
		public double StabilizationTime { get; set; } = default(double);

		[DataMember]
		public JudgeTypeEnum JudgeType { get; set; } = default(JudgeTypeEnum);

		[DataMember]
		public int JudgeTime { get; set; } = default(int);

		[DataMember]
		public int ActuatingCycle { get; set; } = default(int);

		[DataMember]
		public PurposeTypeEnum PurposeType { get; set; } = default(PurposeTypeEnum);

		[DataMember]
		public InputMethodEnum InputMethod { get; set; } = default(InputMethodEnum);

		[DataMember]
		public int NumMotionCondition { get; set; } = 0;

		/// <summary>
		/// Null by default rather than empty, so code that reads Params or RunningPatterns must
		/// handle null as well as an empty list.
		/// </summary>
		[DataMember]
		public List<ParamTuneSettingDatas> Params { get; set; } = null;

		[DataMember]
		public List<RunningPatternDatas> RunningPatterns { get; set; } = null;

		/// <summary>
		/// One entry per tunable parameter: its current value, resolution, the allowed
		/// MinRange..MaxRange, and flags for whether it is an adjustment target, whether the
		/// initial value is enabled and whether it is AI-tuned.
		/// </summary>
		[Serializable]
		public class ParamTuneSettingDatas
		{
			/// <summary>
			/// The key is spelled out, so renaming a property here leaves stored JSON readable, but
			/// editing any of these strings stops existing files from filling that property.
			/// </summary>
			[JsonProperty("<Id>k__BackingField")]
			public int Id { get; set; }

			[JsonProperty("<Value>k__BackingField")]
			public long Value { get; set; }

			[JsonProperty("<IsAdjustTarget>k__BackingField")]
			public bool IsAdjustTarget { get; set; }

			[JsonProperty("<Resolution>k__BackingField")]
			public long Resolution { get; set; }

			[JsonProperty("<MinRange>k__BackingField")]
			public long MinRange { get; set; }

			[JsonProperty("<MaxRange>k__BackingField")]
			public long MaxRange { get; set; }

			[JsonProperty("<EnableInitialVale>k__BackingField")]
			public bool EnableInitialVale { get; set; }

			[JsonProperty("<IsAiTuning>k__BackingField")]
			public bool IsAiTuning { get; set; }
		}

		/// <summary>
		/// One motion pattern, identified by No, with start and stop positions, target and
		/// pre-speed values with their times, and a wait time.
		/// </summary>
		[Serializable]
		public class RunningPatternDatas
		{
			[JsonProperty("<No>k__BackingField")]
			public int No { get; set; }

			[JsonProperty("<StartPosition>k__BackingField")]
			public int StartPosition { get; set; }

			[JsonProperty("<StopPosition>k__BackingField")]
			public int StopPosition { get; set; }

			[JsonProperty("<TargetSpeed>k__BackingField")]
			public int TargetSpeed { get; set; }

			[JsonProperty("<SpeedTime>k__BackingField")]
			public int SpeedTime { get; set; }

			[JsonProperty("<WaitTime>k__BackingField")]
			public int WaitTime { get; set; }

			[JsonProperty("<PreSpeed>k__BackingField")]
			public int PreSpeed { get; set; }

			[JsonProperty("<PreSpeedTime>k__BackingField")]
			public int PreSpeedTime { get; set; }
		}
	}
}
