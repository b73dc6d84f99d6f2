/*
 * Binds one measured waveform item to a display name and an evaluation-target flag. Unlike
 * AITuningProgress, setters notify on every assignment, even when the value is unchanged. The
 * constructor writes the fields directly, so building an item raises no notifications.
 */
using SampleProject.ViewModel;

namespace SampleProject.Model.AITuning
{
	public class MeasurementItem : ViewModelBase
	{
		public MeasurementItem(SampleProject.Model.WaveGraphic.WaveGraphItem waveGraphItem, string name, bool isEvaluationTarget)
		{
			this.waveGraphItem = waveGraphItem;
			this.name = name;
			this.isEvaluationTarget = isEvaluationTarget;
		}

		private SampleProject.Model.WaveGraphic.WaveGraphItem waveGraphItem;
		public SampleProject.Model.WaveGraphic.WaveGraphItem WaveGraphItem
		{
			get { return waveGraphItem; }
			set
			{
				waveGraphItem = value;
				OnPropertyChanged(() => WaveGraphItem);
			}
		}

		private string name;
		public string Name
		{
			get { return name; }
			set
			{
				name = value;
				OnPropertyChanged(() => Name);
			}
		}

		private bool isEvaluationTarget;
		public bool IsEvaluationTarget
		{
			get { return isEvaluationTarget; }
			set
			{
				isEvaluationTarget = value;
				OnPropertyChanged(() => IsEvaluationTarget);
			}
		}
	}
}
