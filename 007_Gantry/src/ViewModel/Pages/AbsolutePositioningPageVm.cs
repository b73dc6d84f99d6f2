/*
 * Exposes speed, acceleration, deceleration and absolute position for binding, reading and writing
 * each one in a model object that the constructor fetches from the gantry manager. Each plain
 * Value property indexes that object's Values by the axis index held by the AxisControlPageVm
 * passed in. Each Y2 property uses index 1. Setting SelectedAxisIndex and calling ParameterChanged
 * both raise change notifications so bound views re-read the values, and the two device properties
 * pass through to the axis control page.
 */
#pragma warning disable 1591

namespace Gantry.ViewModel.Pages
{
    using System;
    using System.IO.Ports;
    using System.Windows;
    using SolveRex.ViewModel;
    using Microsoft.Win32;
    using Minas6Tools.Drivers;

    public class AbsolutePositioningPageVm : PageVMBase
    {
        /// <summary>
        /// Only stored and raised; the value properties below index by UpdateAxisIndex, not by this
        /// field.
        /// </summary>
        int selectedAxisIndex;
        bool onRunning = false;
        private AxisControlPageVm axisControlPageVm;

        /// <summary>
        /// Resolves the four parameter objects once, by fixed dictionary keys, and keeps the axis
        /// control page as the source of the axis index and devices.
        /// </summary>
        public AbsolutePositioningPageVm(AxisControlPageVm vm)
        {
            this.Speed = Model.GantryManager.Instance.Objects.ObjectsDic[6324480];
            this.Acceleration = Model.GantryManager.Instance.Objects.ObjectsDic[6324992];
            this.Deceleration =  Model.GantryManager.Instance.Objects.ObjectsDic[6325248];
            this.AbsolutePosition = Model.GantryManager.Instance.Objects.ObjectsDic[6322688];
            this.axisControlPageVm = vm;
        }

        public int SelectedAxisIndex
        {
            get { return this.selectedAxisIndex; }

            // Raises every value, Y2 and device property, so bound controls re-read them all after
            // the selection changes.
            set 
            { 
                this.selectedAxisIndex = value;
                this.OnPropertyChanged(() => this.SelectedAxisIndex);
                this.OnPropertyChanged(() => this.SpeedValue);
                this.OnPropertyChanged(() => this.AccelerationValue);
                this.OnPropertyChanged(() => this.DecelerationValue);
                this.OnPropertyChanged(() => this.AbsolutePositionValue);
                this.OnPropertyChanged(() => this.Device);
                this.OnPropertyChanged(() => this.SpeedValueY2);
                this.OnPropertyChanged(() => this.AccelerationValueY2);
                this.OnPropertyChanged(() => this.DecelerationValueY2);
                this.OnPropertyChanged(() => this.AbsolutePositionValueY2);
                this.OnPropertyChanged(() => this.DeviceY2);
            }
        }


        /// <summary>
        /// Read live from the axis control page on every access, so each Value getter and setter
        /// uses whatever index that page holds at that moment.
        /// </summary>
        public int UpdateAxisIndex
        {
            get { return axisControlPageVm.UpdateAxisIndex; }
        }

        /// <summary>[Speed] 속성/값 보기</summary>
        public long SpeedValue
        {
            // The stored int is reinterpreted as unsigned before widening, so a stored -1 reads as
            // 4294967295, never as a negative number.
            get { return (UInt32)(this.Speed.Values[UpdateAxisIndex]); }
            // When the axis index is 1 this writes the same slot that SpeedValueY2 reads, so that
            // property is notified as well.
            set
            {
                // Narrowing back to int reverses the getter's reinterpretation: in an unchecked
                // context 4294967295 is stored as -1.
                this.Speed.Values[UpdateAxisIndex] = (int)value;
                this.OnPropertyChanged(() => this.SpeedValue);
                // GS-03 : X,Y 축을 법선 위치에 배치함에 따라 일치시킴
                if(UpdateAxisIndex == 1) // X 축 구동 중에 속도를 수정하면 Y 도 같이 수정
                    this.OnPropertyChanged(() => this.SpeedValueY2);
            }
        }

        public long SpeedValueY2
        {
            // Fixed to index 1 whatever axis is selected.
            get { return (UInt32)Speed.Values[1]; }
            set
            {
                this.Speed.Values[1] = (int)value;
                this.OnPropertyChanged(() => this.SpeedValueY2);
            }
        }

        public Model.Object Speed { get; set; }

        /// <summary>[Acceleration] 속성/값 보기</summary>
        public long AccelerationValue
        {
            get { return (UInt32)(this.Acceleration.Values[UpdateAxisIndex]); }
            // As with speed, index 1 shares its slot with AccelerationValueY2, which is why that
            // property is also notified.
            set
            {
                this.Acceleration.Values[UpdateAxisIndex] = (int)value;
                this.OnPropertyChanged(() => this.AccelerationValue);
                // GS-03 : X,Y 축을 법선 위치에 배치함에 따라 일치시킴
                if (UpdateAxisIndex == 1) // X 축 구동 중에 속도를 수정하면 Y 도 같이 수정
                    this.OnPropertyChanged(() => this.AccelerationValueY2);
            }
        }
        public long AccelerationValueY2
        {
            get { return (UInt32)Acceleration.Values[1]; }
            set
            {
                this.Acceleration.Values[1] = (int)value;
                this.OnPropertyChanged(() => this.AccelerationValueY2);
            }
        }

        public Model.Object Acceleration { get; set; }

        /// <summary>[Deceleration] 속성/값 보기</summary>
        public long DecelerationValue
        {
            get { return (UInt32)(this.Deceleration.Values[UpdateAxisIndex]); }
            // The same unsigned read and int write as speed apply, and at index 1
            // DecelerationValueY2 is notified too.
            set
            {
                this.Deceleration.Values[UpdateAxisIndex] = (int)value;
                this.OnPropertyChanged(() => this.DecelerationValue);
                // GS-03 : X,Y 축을 법선 위치에 배치함에 따라 일치시킴
                if (UpdateAxisIndex == 1) // X 축 구동 중에 속도를 수정하면 Y 도 같이 수정
                    this.OnPropertyChanged(() => this.DecelerationValueY2);
            }
        }
        public long DecelerationValueY2
        {
            get { return (UInt32)Deceleration.Values[1]; }
            set
            {
                this.Deceleration.Values[1] = (int)value;
                this.OnPropertyChanged(() => this.DecelerationValueY2);
            }
        }

        public Model.Object Deceleration { get; set; }

        /// <summary>[AbsolutePosition] 속성/값 보기</summary>
        public int AbsolutePositionValue
        {
            get
            {
                // Returned as a plain int, without the unsigned reinterpretation used for speed,
                // so negative positions show as negative.
                return (this.AbsolutePosition.Values[UpdateAxisIndex]);
            }
            set
            {
                this.AbsolutePosition.Values[UpdateAxisIndex] = (value);
                this.OnPropertyChanged(() => this.AbsolutePositionValue);
                // GS-03 : X,Y 축을 법선 위치에 배치함에 따라 일치시킴
                if (UpdateAxisIndex == 1) // X 축 구동 중에 속도를 수정하면 Y 도 같이 수정
                    this.OnPropertyChanged(() => this.AbsolutePositionValueY2);
            }
        }
        public int AbsolutePositionValueY2
        {
            get
            {
                return (AbsolutePosition.Values[1]);
            }
            set
            {
                this.AbsolutePosition.Values[1] = (value);
                this.OnPropertyChanged(() => this.AbsolutePositionValueY2);
            }
        }

        public Model.Object AbsolutePosition { get; set; }

        public bool OnRunning
        {
            get { return this.onRunning; }
            set
            {
                this.onRunning = value;
                this.OnPropertyChanged(() => this.OnRunning);
            }
        }

        public IComm Device
        {
            get { return axisControlPageVm.Device; }
        }

        public IComm DeviceY2
        {
            get { return axisControlPageVm.DeviceY2; }
        }

        /// <summary>
        /// Raises notification for every property, so all bindings re-read the model values at
        /// once.
        /// </summary>
        public override void ParameterChanged()
        {
            this.RaiseAllPropertyChanged();
        }

        /// <summary>
        /// Notifies only the two device properties, so bindings that depend on them re-evaluate
        /// while the parameter values are left alone.
        /// </summary>
        public void RefreshControlAvailability()
        {
            this.OnPropertyChanged(() => this.Device);
            this.OnPropertyChanged(() => this.DeviceY2);
        }
    }
}
