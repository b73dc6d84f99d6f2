/*
 * UserControl that surfaces electronic gear inputs, flags and result lists as dependency
 * properties for its XAML to bind to; it stores values only and performs no calculation. The eight
 * Parameter properties and the two list properties register with BindsTwoWayByDefault, so a parent
 * binding that omits Mode still writes back whenever the control assigns a new value. The three
 * bool flags use plain metadata and flow one way by default. An unbound instance has
 * IsNotFullClose true, IsStype and IsLinearAmp false, and every Parameter and list null, so
 * anything reading these properties must allow for null.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.View.ElectronicGear
{
    /// <summary>
    /// ElectronicGearNtype.xaml の相互作用ロジック
    /// </summary>
    public partial class ElectronicGearNtype : UserControl
    {
        public ElectronicGearNtype()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// BindsTwoWayByDefault makes a plain {Binding} on this property two-way without
        /// Mode=TwoWay; every Parameter property and both list properties in this class use the
        /// same option.
        /// </summary>
        public static readonly DependencyProperty EncoderIncrementsProperty = DependencyProperty.Register(
            nameof(EncoderIncrements),
            typeof(Parameter),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// Keep the wrapper to GetValue and SetValue only: bindings and XAML assign through the
        /// registered property and never call this setter, so logic added here would be skipped.
        /// </summary>
        public Parameter EncoderIncrements
        {
            get => (Parameter)GetValue(EncoderIncrementsProperty);
            set => SetValue(EncoderIncrementsProperty, value);
        }

        /// <summary>
        /// PulseParRev is registered exactly like EncoderIncrements, with a null default and
        /// two-way binding.
        /// </summary>
        public static readonly DependencyProperty PulseParRevProperty = DependencyProperty.Register(
            nameof(PulseParRev),
            typeof(Parameter),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter PulseParRev
        {
            get => (Parameter)GetValue(PulseParRevProperty);
            set => SetValue(PulseParRevProperty, value);
        }

        /// <summary>
        /// The Denominator is one property, while the four numerators below are separate
        /// properties; this control only stores them, so any ratio between them is worked out by
        /// whatever binds to them.
        /// </summary>
        public static readonly DependencyProperty DenominatorProperty = DependencyProperty.Register(
            nameof(Denominator),
            typeof(Parameter),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter Denominator
        {
            get => (Parameter)GetValue(DenominatorProperty);
            set => SetValue(DenominatorProperty, value);
        }

        /// <summary>
        /// First of the four numerator properties, all registered identically; adding a fifth means
        /// repeating both the registration and the wrapper.
        /// </summary>
        public static readonly DependencyProperty FirstNumeratorProperty = DependencyProperty.Register(
            nameof(FirstNumerator),
            typeof(Parameter),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter FirstNumerator
        {
            get => (Parameter)GetValue(FirstNumeratorProperty);
            set => SetValue(FirstNumeratorProperty, value);
        }

        public static readonly DependencyProperty SecondNumeratorProperty = DependencyProperty.Register(
            nameof(SecondNumerator),
            typeof(Parameter),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter SecondNumerator
        {
            get => (Parameter)GetValue(SecondNumeratorProperty);
            set => SetValue(SecondNumeratorProperty, value);
        }

        public static readonly DependencyProperty ThirdNumeratorProperty = DependencyProperty.Register(
            nameof(ThirdNumerator),
            typeof(Parameter),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ThirdNumerator
        {
            get => (Parameter)GetValue(ThirdNumeratorProperty);
            set => SetValue(ThirdNumeratorProperty, value);
        }

        public static readonly DependencyProperty FourthNumeratorProperty = DependencyProperty.Register(
            nameof(FourthNumerator),
            typeof(Parameter),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter FourthNumerator
        {
            get => (Parameter)GetValue(FourthNumeratorProperty);
            set => SetValue(FourthNumeratorProperty, value);
        }

        /// <summary>
        /// ControlMode is also a Parameter that binds two-way, unlike its one-way counterpart on
        /// the B-type control.
        /// </summary>
        public static readonly DependencyProperty ControlModeProperty = DependencyProperty.Register(
            nameof(ControlMode),
            typeof(Parameter),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ControlMode
        {
            get => (Parameter)GetValue(ControlModeProperty);
            set => SetValue(ControlModeProperty, value);
        }

        /// <summary>
        /// Unlike the Parameter properties, the bool flags carry no BindsTwoWayByDefault; this one
        /// starts true, so an unbound control reads as not full-close.
        /// </summary>
        public static readonly DependencyProperty IsNotFullCloseProperty = DependencyProperty.Register(
            nameof(IsNotFullClose),
            typeof(bool),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(true));
        public bool IsNotFullClose
        {
            get => (bool)GetValue(IsNotFullCloseProperty);
            set => SetValue(IsNotFullCloseProperty, value);
        }

        /// <summary>
        /// Defaults to false and binds one way unless the binding requests TwoWay.
        /// </summary>
        public static readonly DependencyProperty IsStypeProperty = DependencyProperty.Register(
            nameof(IsStype),
            typeof(bool),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(false));
        public bool IsStype
        {
            get => (bool)GetValue(IsStypeProperty);
            set => SetValue(IsStypeProperty, value);
        }

        /// <summary>
        /// Defaults to false, the same default as the B-type control's IsLinearAmp.
        /// </summary>
        public static readonly DependencyProperty IsLinearAmpProperty = DependencyProperty.Register(
            nameof(IsLinearAmp),
            typeof(bool),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(false));
        public bool IsLinearAmp
        {
            get => (bool)GetValue(IsLinearAmpProperty);
            set => SetValue(IsLinearAmpProperty, value);
        }
        /// <summary>
        /// List&lt;double&gt; raises no change notifications, so bindings update only when a whole
        /// new list is assigned; Add or Remove on the current instance goes unnoticed. The default
        /// is null.
        /// </summary>
        public static readonly DependencyProperty ResultValuesToNtypeProperty = DependencyProperty.Register(
            nameof(ResultValuesToNtype),
            typeof(List<double>),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public List<double> ResultValuesToNtype
        {
            get => (List<double>)GetValue(ResultValuesToNtypeProperty);
            set => SetValue(ResultValuesToNtypeProperty, value);
        }

        /// <summary>
        /// Follows the same pattern as the result list: two-way by default, null until assigned,
        /// and refreshed only when the whole list is replaced.
        /// </summary>
        public static readonly DependencyProperty ErrorStrToNtypeProperty = DependencyProperty.Register(
            nameof(ErrorStrToNtype),
            typeof(List<string>),
            typeof(ElectronicGearNtype), new
            FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public List<string> ErrorStrToNtype
        {
            get => (List<string>)GetValue(ErrorStrToNtypeProperty);
            set => SetValue(ErrorStrToNtypeProperty, value);
        }
    }
}
