/*
 * Holds one row of the current AI tuning condition for data binding: pattern number, rotation
 * direction, move value, speed values and drive count. Each setter stores its value and raises a
 * change notification through ViewModelBase. Setting Direction also notifies DirectionStr, whose
 * text is derived from it.
 */
using SampleProject.ViewModel;

namespace SampleProject.Model.AITuning
{
    public class AITuningCurrentCondition : ViewModelBase
    {
        private int no;

        private RotateDirection direction;

        private int moveValue;

        private int maxSpeed;

        private int speedTime;

        private int driveTimes;

        /// <summary>
        /// Indexed by the integer value of RotateDirection: 0 gives an empty string, and 1 and 2
        /// give the Ccw and Cw resource texts. Any other value makes DirectionStr throw.
        /// </summary>
        private readonly string[] directionStr =
            new string[3] { string.Empty, Properties.Resources.DirectionCcw, Properties.Resources.DirectionCw };

        public AITuningCurrentCondition()
        {
        }

        /// <summary>
        /// Copies only the pattern number and drive count; the other values stay at their defaults,
        /// so DirectionStr is empty until Direction is set.
        /// </summary>
        public AITuningCurrentCondition(AITuningSampleData sampleData)
        {
            No = sampleData.PatternNo;
            DriveTimes = sampleData.DriveTimes;
        }

        public int No
        {
            get
            {
                return no;
            }

            set
            {
                no = value;
                OnPropertyChanged(() => No);
            }
        }

        public RotateDirection Direction
        {
            get
            {
                return direction;
            }

            set
            {
                direction = value;
                OnPropertyChanged(() => Direction);
                // DirectionStr has no setter of its own, so this is the only place that tells
                // bindings its text has changed.
                OnPropertyChanged(() => DirectionStr);
            }
        }

        public string DirectionStr
        {
            get
            {
                return directionStr[(int)Direction];
            }
        }

        public int MoveValue
        {
            get
            {
                return moveValue;
            }

            set
            {
                moveValue = value;
                OnPropertyChanged(() => MoveValue);
            }
        }

        public int MaxSpeed
        {
            get
            {
                return maxSpeed;
            }

            set
            {
                maxSpeed = value;
                OnPropertyChanged(() => MaxSpeed);
            }
        }

        public int SpeedTime
        {
            get
            {
                return speedTime;
            }

            set
            {
                speedTime = value;
                OnPropertyChanged(() => SpeedTime);
            }
        }

        public int DriveTimes
        {
            get
            {
                return driveTimes;
            }

            set
            {
                driveTimes = value;
                OnPropertyChanged(() => DriveTimes);
            }
        }
    }
}
