/*
 * UserControl that only holds values for its XAML to bind to, as WPF dependency properties, and
 * contains no logic of its own. Seven of them hold Parameter objects and default to null;
 * IsLinearAmp is a bool that defaults to false. All are registered with plain PropertyMetadata, so
 * a binding on them is one-way unless it asks for TwoWay, unlike the N-type control, whose
 * Parameter properties bind two-way by default.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.View.ElectronicGear
{
    /// <summary>
    /// ElectronicGearBtype.xaml の相互作用ロジック
    /// </summary>
    public partial class ElectronicGearBtype : UserControl
    {
        public ElectronicGearBtype()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// The name passed to Register must match the CLR wrapper below; WPF bindings and XAML set
        /// the value through the registered property and skip the wrapper, so the wrapper should
        /// hold nothing but GetValue and SetValue.
        /// </summary>
        public static readonly DependencyProperty EncoderIncrementsProperty = DependencyProperty.Register(
            nameof(EncoderIncrements),
            typeof(Parameter),
            typeof(ElectronicGearBtype), new
                PropertyMetadata(null));

        /// <summary>
        /// Wrapper for code access only; the cast returns null while nothing has been bound or
        /// assigned, so callers must handle a missing Parameter.
        /// </summary>
        public Parameter EncoderIncrements
        {
            get => (Parameter)GetValue(EncoderIncrementsProperty);
            set => SetValue(EncoderIncrementsProperty, value);
        }

        /// <summary>
        /// Registered the same way as EncoderIncrements: Parameter type, null default, one-way by
        /// default.
        /// </summary>
        public static readonly DependencyProperty FeedProperty = DependencyProperty.Register(
            nameof(Feed),
            typeof(Parameter),
            typeof(ElectronicGearBtype), new
                PropertyMetadata(null));

        public Parameter Feed
        {
            get => (Parameter)GetValue(FeedProperty);
            set => SetValue(FeedProperty, value);
        }

        public static readonly DependencyProperty MotorShaftRevolutionsProperty = DependencyProperty.Register(
            nameof(MotorShaftRevolutions),
            typeof(Parameter),
            typeof(ElectronicGearBtype), new
                PropertyMetadata(null));

        public Parameter MotorShaftRevolutions
        {
            get => (Parameter)GetValue(MotorShaftRevolutionsProperty);
            set => SetValue(MotorShaftRevolutionsProperty, value);
        }

        public static readonly DependencyProperty DrivingShaftRevolutionsProperty = DependencyProperty.Register(
            nameof(DrivingShaftRevolutions),
            typeof(Parameter),
            typeof(ElectronicGearBtype), new
                PropertyMetadata(null));

        public Parameter DrivingShaftRevolutions
        {
            get => (Parameter)GetValue(DrivingShaftRevolutionsProperty);
            set => SetValue(DrivingShaftRevolutionsProperty, value);
        }

        public static readonly DependencyProperty FeedDrivingShaftRevolutionsProperty = DependencyProperty.Register(
            nameof(FeedDrivingShaftRevolutions),
            typeof(Parameter),
            typeof(ElectronicGearBtype), new
                PropertyMetadata(null));

        public Parameter FeedDrivingShaftRevolutions
        {
            get => (Parameter)GetValue(FeedDrivingShaftRevolutionsProperty);
            set => SetValue(FeedDrivingShaftRevolutionsProperty, value);
        }

        public static readonly DependencyProperty MotorRevolutionsProperty = DependencyProperty.Register(
            nameof(MotorRevolutions),
            typeof(Parameter),
            typeof(ElectronicGearBtype), new
                PropertyMetadata(null));

        public Parameter MotorRevolutions
        {
            get => (Parameter)GetValue(MotorRevolutionsProperty);
            set => SetValue(MotorRevolutionsProperty, value);
        }
        /// <summary>
        /// ControlMode follows the same pattern as the six properties above, so a change made
        /// inside the control reaches the binding source only if the binding requests TwoWay.
        /// </summary>
        public static readonly DependencyProperty ControlModeProperty = DependencyProperty.Register(
            nameof(ControlMode),
            typeof(Parameter),
            typeof(ElectronicGearBtype), new PropertyMetadata(null));
        public Parameter ControlMode
        {
            get => (Parameter)GetValue(ControlModeProperty);
            set => SetValue(ControlModeProperty, value);
        }
        
        /// <summary>
        /// The only non-Parameter property; its default of false applies until a binding or a
        /// setter supplies a value.
        /// </summary>
        public static readonly DependencyProperty IsLinearAmpProperty = DependencyProperty.Register(
            nameof(IsLinearAmp),
            typeof(bool),
            typeof(ElectronicGearBtype),
            new PropertyMetadata(false));

        public bool IsLinearAmp
        {
            // The unboxing cast cannot meet null here, because the property is registered as bool
            // and has a false default.
            get { return (bool)GetValue(IsLinearAmpProperty); }
            set { SetValue(IsLinearAmpProperty, value);}
        }
    }
}
