/*
 * Holds one row of gain values in memory, keyed by Id. It is copied field by field from a
 * GainTableEntity, with entity.ID going to Id. The parameterless constructor leaves every value at
 * zero. A new column needs both a property here and a line in the copying constructor, or it stays
 * zero. The Stan_ and Sync_ prefixes group the values as they stand; the two
 * TorqueCompensationFrequenc fields hold a low and high pair.
 */
using SampleProject.Model.Entity;

namespace SampleProject.Model.AITuning
{
	public class GainTable
	{
		public GainTable()
		{
		}

		public GainTable(SampleProject.Model.Entity.GainTableEntity entity)
		{
			this.Id = entity.ID;
			this.Rtat = entity.Rtat;
			this.Stiffness = entity.Stiffness;
			this.FirstLoopGain = entity.FirstLoopGain;
			this.SpeedLoopGain = entity.SpeedLoopGain;
			this.VelocityIntegration = entity.VelocityIntegration;
			this.TorqueFilter = entity.TorqueFilter;
			this.SecondPositionLoopGain = entity.SecondPositionLoopGain;
			this.SecondVelocityLoopGain = entity.SecondVelocityLoopGain;
			this.SecondVelocityLoopIntegrationTimeConstant = entity.SecondVelocityLoopIntegrationTimeConstant;
			this.SecondTorqueFilterTimeConstant = entity.SecondTorqueFilterTimeConstant;
			this.LoadChangeCompensationFilter = entity.LoadChangeCompensationFilter;

			this.Stan_PositionalCommandSmoothingFilterLow = entity.Stan_PositionalCommandSmoothingFilterLow;
			this.Stan_PositionalCommandSmoothingFilterHigh = entity.Stan_PositionalCommandSmoothingFilterHigh;
			this.Stan_TuningFilter = entity.Stan_TuningFilter;
			this.Stan_LoadChangeCompensationFilter = entity.Stan_LoadChangeCompensationFilter;

			this.Sync_TuningFilter = entity.Sync_TuningFilter;
			this.Sync_LoadChangeCompensationFilter = entity.Sync_LoadChangeCompensationFilter;
			this.Sync_FirstLoopGain = entity.Sync_FirstLoopGain;
			this.Sync_LoadChangeCompensationFilterRt6 = entity.Sync_LoadChangeCompensationFilterRt6;

			this.TorqueCompensationFrequencLow = entity.TorqueCompensationFrequencLow;
			this.TorqueCompensationFrequencHigh = entity.TorqueCompensationFrequencHigh;

		}

		public int Id { get; set; }
		public long Rtat { get; set; }
		public long Stiffness { get; set; }
		public long FirstLoopGain { get; set; }
		public long SpeedLoopGain { get; set; }
		public long VelocityIntegration { get; set; }
		public long TorqueFilter { get; set; }
		public long SecondPositionLoopGain { get; set; }
		public long SecondVelocityLoopGain { get; set; }
		public long SecondVelocityLoopIntegrationTimeConstant { get; set; }
		public long SecondTorqueFilterTimeConstant { get; set; }
		public long LoadChangeCompensationFilter { get; set; }
		// 停止時 高調波抑制用  ここから
		public long Stan_PositionalCommandSmoothingFilterLow { get; set; }
		public long Stan_PositionalCommandSmoothingFilterHigh { get; set; }
		public long Stan_TuningFilter { get; set; }
		public long Stan_LoadChangeCompensationFilter { get; set; }

		public long Sync_TuningFilter { get; set; }
		public long Sync_LoadChangeCompensationFilter { get; set; }
		public long Sync_FirstLoopGain { get; set; }
		public long Sync_LoadChangeCompensationFilterRt6 { get; set; }

		public long TorqueCompensationFrequencLow { get; set; }
		public long TorqueCompensationFrequencHigh { get; set; }
	}
}
