/*
 * Exposes AI tuning progress for display: status, elapsed time and drive counts. Each setter
 * raises change notification only when the value actually changes, and also for the matching
 * formatted property, so bound views refresh both.
 */
using SampleProject.ViewModel;

namespace SampleProject.Model.AITuning
{
	public class AITuningProgress : ViewModelBase
	{
		/// <summary>
		/// Indexed by the integer value of AITuningStatus, so this order must match the enum; a
		/// status outside 0..6 makes DisplayStatus throw IndexOutOfRangeException.
		/// </summary>
		private readonly string[] aiTuningStatusStrings =
				{
					Properties.Resources.BeforeAdjust,
					Properties.Resources.Adjusting,
					Properties.Resources.Pausing,
					Properties.Resources.Complete,
					Properties.Resources.TitleError,
					Properties.Resources.Startup,
					Properties.Resources.PreOperational,
				};

		/// <summary>
		/// Static, so other code can read this list of sixteen parameter ids without creating a
		/// progress object.
		/// </summary>
		public static readonly int[] RTATParameterIds =
			{
				27000,
				28000,
				1106000,
				1107000,
				1108000,
				1109000,
				1110000,
				1111000,
				1112000,
				1113000,
				1114000,
				1115000,
				2045000,
				2074000,
				2078000,
				6032000,
			};

		private AITuningStatus status = default(AITuningStatus);
		public AITuningStatus Status
		{
			get { return status; }
			set
			{
				if (status != value)
				{
					status = value;
					OnPropertyChanged(() => Status);
					OnPropertyChanged(() => DisplayStatus);
				}
			}
		}
		public string DisplayStatus { get { return aiTuningStatusStrings[(int)Status]; } }

		private int passedTime = 0;
		public int PassedTime
		{
			get { return passedTime; }
			set
			{
				if (passedTime != value)
				{
					passedTime = value;
					OnPropertyChanged(() => PassedTime);
					OnPropertyChanged(() => PassedTimeString);
				}
			}
		}
		/// <summary>
		/// Divides by 60 twice with integer division and drops any remainder below 60, e.g. 3725 →
		/// 62 → "1:02".
		/// </summary>
		public string PassedTimeString
		{
			get
			{
				var hour = passedTime / 60;
				return $"{hour / 60}:{hour % 60:00}";
			}
		}

		private int driveTimes = 0;
		public int DriveTimes
		{
			get { return driveTimes; }
			set
			{
				if (driveTimes != value)
				{
					driveTimes = value;
					OnPropertyChanged(() => DriveTimes);
					OnPropertyChanged(() => DisplayDriveTimes);
				}
			}
		}

		private int totalDriveTimes = 0;
		public int TotalDriveTimes
		{
			get { return totalDriveTimes; }
			set
			{
				if (totalDriveTimes != value)
				{
					totalDriveTimes = value;
					OnPropertyChanged(() => TotalDriveTimes);
					OnPropertyChanged(() => DisplayDriveTimes);
				}
			}
		}

		/// <summary>
		/// The newline puts the total on a second line, e.g. 3 of 10 shows as "3" over "/10".
		/// </summary>
		public string DisplayDriveTimes { get { return $"{DriveTimes}\n/{TotalDriveTimes}"; } }
	}

}
