/*
 * Exposes ten Parameter-typed dependency properties so a parent view can bind two filter
 * configurations into this control: Filter1 and Filter2, each with resonance frequency and damping
 * ratio, anti-resonance frequency and damping ratio, and response frequency. Each property pairs a
 * static DependencyProperty identifier with a CLR wrapper that only forwards to GetValue and
 * SetValue, so values live in the WPF property system rather than in fields. All are registered
 * with BindsTwoWayByDefault, so edits made inside the control flow back to the bound source
 * without the binding naming a mode. Nothing is computed here; the constructor only builds the
 * XAML tree.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.View.A7PostAutoTuning
{
    /// <summary>
    /// FilterCombination7.xaml の相互作用ロジック
    /// </summary>
    public partial class FilterCombination7 : System.Windows.Controls.UserControl
    {

        /// <summary>
        /// InitializeComponent must run first so the XAML elements, and any bindings they make to
        /// these properties, exist before use.
        /// </summary>
        public FilterCombination7()
        {
            InitializeComponent();
        }

        #region DependencyProperty

        /// <summary>
        /// Registered once per type in the static initializer; the default value null means the
        /// getter returns null until a binding or setter supplies a Parameter.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter1ResonanceFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter1ResonanceFrequency", typeof(Parameter),
            typeof(FilterCombination7), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// WPF bindings and XAML call SetValue on the identifier directly, bypassing this wrapper,
        /// so logic added to get or set here would not run on binding updates.
        /// </summary>
        public Parameter ModelTypeFilter1ResonanceFrequency
        {
            get
            {
                return (Parameter)GetValue(ModelTypeFilter1ResonanceFrequencyProperty);
            }
            set
            {
                SetValue(ModelTypeFilter1ResonanceFrequencyProperty, value);
            }
        }

        /// <summary>
        /// The name string passed to Register must match the wrapper property name exactly, or XAML
        /// and bindings cannot resolve it.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter1ResonanceDampingRatioProperty =
            DependencyProperty.Register(
            "ModelTypeFilter1ResonanceDampingRatio", typeof(Parameter),
            typeof(FilterCombination7), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter1ResonanceDampingRatio
        {
            get
            {
                return (Parameter)GetValue(ModelTypeFilter1ResonanceDampingRatioProperty);
            }
            set
            {
                SetValue(ModelTypeFilter1ResonanceDampingRatioProperty, value);
            }
        }

        /// <summary>
        /// Declared type typeof(Parameter) makes SetValue throw ArgumentException for a value of
        /// any other type; null is accepted because the type is a reference type.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter1AntiResonanceFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter1AntiResonanceFrequency", typeof(Parameter),
            typeof(FilterCombination7), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter1AntiResonanceFrequency
        {
            get
            {
                return (Parameter)GetValue(ModelTypeFilter1AntiResonanceFrequencyProperty);
            }
            set
            {
                SetValue(ModelTypeFilter1AntiResonanceFrequencyProperty, value);
            }
        }

        /// <summary>
        /// Like the others, the value is stored per instance in the property system, so two
        /// FilterCombination7 controls never share it.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter1AntiResonanceDampingRatioProperty =
            DependencyProperty.Register(
            "ModelTypeFilter1AntiResonanceDampingRatio", typeof(Parameter),
            typeof(FilterCombination7), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter1AntiResonanceDampingRatio
        {
            get
            {
                return (Parameter)GetValue(ModelTypeFilter1AntiResonanceDampingRatioProperty);
            }
            set
            {
                SetValue(ModelTypeFilter1AntiResonanceDampingRatioProperty, value);
            }
        }

        /// <summary>
        /// Last of the Filter1 group; BindsTwoWayByDefault only sets the default mode, so a binding
        /// that names OneWay still overrides it.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter1ResponseFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter1ResponseFrequency", typeof(Parameter),
            typeof(FilterCombination7), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter1ResponseFrequency
        {
            get
            {
                return (Parameter)GetValue(ModelTypeFilter1ResponseFrequencyProperty);
            }
            set
            {
                SetValue(ModelTypeFilter1ResponseFrequencyProperty, value);
            }
        }

        /// <summary>
        /// Filter2 properties mirror Filter1 one to one under their own identifiers, so each
        /// filter's values are bound and stored independently.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter2ResonanceFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter2ResonanceFrequency", typeof(Parameter),
            typeof(FilterCombination7), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter2ResonanceFrequency
        {
            get
            {
                return (Parameter)GetValue(ModelTypeFilter2ResonanceFrequencyProperty);
            }
            set
            {
                SetValue(ModelTypeFilter2ResonanceFrequencyProperty, value);
            }
        }

        /// <summary>
        /// No PropertyChangedCallback or coercion is registered, so the control is not notified
        /// when this value changes and accepts any Parameter unchanged.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter2ResonanceDampingRatioProperty =
            DependencyProperty.Register(
            "ModelTypeFilter2ResonanceDampingRatio", typeof(Parameter),
            typeof(FilterCombination7), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter2ResonanceDampingRatio
        {
            get
            {
                return (Parameter)GetValue(ModelTypeFilter2ResonanceDampingRatioProperty);
            }
            set
            {
                SetValue(ModelTypeFilter2ResonanceDampingRatioProperty, value);
            }
        }

        public static readonly DependencyProperty ModelTypeFilter2AntiResonanceFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter2AntiResonanceFrequency", typeof(Parameter),
            typeof(FilterCombination7), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter2AntiResonanceFrequency
        {
            get
            {
                // The cast succeeds for null and for any Parameter, since registration already
                // restricts what can be stored.
                return (Parameter)GetValue(ModelTypeFilter2AntiResonanceFrequencyProperty);
            }
            set
            {
                SetValue(ModelTypeFilter2AntiResonanceFrequencyProperty, value);
            }
        }

        /// <summary>
        /// Setting through the wrapper raises the property system's change notification, which
        /// updates targets bound to this property.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter2AntiResonanceDampingRatioProperty =
            DependencyProperty.Register(
            "ModelTypeFilter2AntiResonanceDampingRatio", typeof(Parameter),
            typeof(FilterCombination7), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter2AntiResonanceDampingRatio
        {
            get
            {
                return (Parameter)GetValue(ModelTypeFilter2AntiResonanceDampingRatioProperty);
            }
            set
            {
                SetValue(ModelTypeFilter2AntiResonanceDampingRatioProperty, value);
            }
        }

        /// <summary>
        /// Because this identifier is registered with FilterCombination7 as owner,
        /// FilterCombination8 can register the same name without conflict.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter2ResponseFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter2ResponseFrequency", typeof(Parameter),
            typeof(FilterCombination7), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter2ResponseFrequency
        {
            get
            {
                return (Parameter)GetValue(ModelTypeFilter2ResponseFrequencyProperty);
            }
            set
            {
                SetValue(ModelTypeFilter2ResponseFrequencyProperty, value);
            }
        }

        #endregion
    }
}
