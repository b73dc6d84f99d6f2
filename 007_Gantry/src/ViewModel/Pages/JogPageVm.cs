using Gantry.Model;
using Minas6Tools.Drivers;
using System;
using System.Threading.Tasks;

namespace Gantry.ViewModel.Pages
{
    /// <summary>
    /// Jog画面のVM: while a direction button is held, the selected axis of the axis control page
    /// runs a relative move in that direction at the shared speed and acceleration objects; the
    /// release stops it.
    /// </summary>
    public class JogPageVm : PageVMBase
    {
        /// <summary>
        /// Relative distance of one jog run [pulse]; the release stops the axis long before.
        /// </summary>
        private const int JogDistance = int.MaxValue / 2;

        private readonly AxisControlPageVm axisControlPageVm;
        private Task starting = Task.CompletedTask;

        public JogPageVm(AxisControlPageVm vm)
        {
            this.Speed = GantryManager.Instance.Objects.ObjectsDic[6324480];
            this.Acceleration = GantryManager.Instance.Objects.ObjectsDic[6324992];
            this.Deceleration = GantryManager.Instance.Objects.ObjectsDic[6325248];
            this.axisControlPageVm = vm;
        }

        public Model.Object Speed { get; set; }
        public Model.Object Acceleration { get; set; }
        public Model.Object Deceleration { get; set; }

        /// <summary>[Speed] 選択軸の値</summary>
        public long SpeedValue
        {
            get { return (UInt32)Speed.Values[axisControlPageVm.UpdateAxisIndex]; }
            set { Speed.Values[axisControlPageVm.UpdateAxisIndex] = (int)value; OnPropertyChanged(() => SpeedValue); }
        }

        /// <summary>[Acceleration] 選択軸の値</summary>
        public long AccelerationValue
        {
            get { return (UInt32)Acceleration.Values[axisControlPageVm.UpdateAxisIndex]; }
            set { Acceleration.Values[axisControlPageVm.UpdateAxisIndex] = (int)value; OnPropertyChanged(() => AccelerationValue); }
        }

        /// <summary>[Deceleration] 選択軸の値</summary>
        public long DecelerationValue
        {
            get { return (UInt32)Deceleration.Values[axisControlPageVm.UpdateAxisIndex]; }
            set { Deceleration.Values[axisControlPageVm.UpdateAxisIndex] = (int)value; OnPropertyChanged(() => DecelerationValue); }
        }

        /// <summary>
        /// Jog運転中かどうか（軸制御画面の状態）
        /// </summary>
        public bool OnRunning
        {
            get { return axisControlPageVm.OnRunning; }
        }

        /// <summary>
        /// Jog開始
        /// </summary>
        /// <param name="direction">1: + direction, 0: - direction</param>
        public async void StartExec(int direction)
        {
            if (!axisControlPageVm.IsServoOn || !axisControlPageVm.Device.IsConnected)
            {
                return;
            }
            var testRun = axisControlPageVm.TestRun;
            uint speed = (uint)SpeedValue, acceleration = (uint)AccelerationValue, deceleration = (uint)DecelerationValue;
            axisControlPageVm.OnRunning = true;
            OnPropertyChanged(() => OnRunning);
            starting = Task.Run(() =>
            {
                if (testRun.SetMoveParams(speed, acceleration, deceleration, PositioningOption.Relative))
                {
                    testRun.Move(direction == 1 ? JogDistance : -JogDistance);
                }
            });
            await starting;
        }

        /// <summary>
        /// Jog停止: stops the axis and waits for it to come to rest.
        /// </summary>
        public async void StopExec()
        {
            var testRun = axisControlPageVm.TestRun;
            // A release during the start waits for the move to be sent, so that it is stopped.
            await starting;
            await Task.Run(() =>
            {
                testRun.MoveStop();
                axisControlPageVm.WaitMoveDone(testRun);
            });
            axisControlPageVm.OnRunning = false;
            OnPropertyChanged(() => OnRunning);
        }

        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }
    }
}
