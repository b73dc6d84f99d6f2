/*
 * Gives the hosting view ten two-way bindable Parameter slots, five for Filter1 and five for
 * Filter2, covering resonance and anti-resonance frequency and damping ratio plus response
 * frequency. Data enters when a parent binds Parameter objects to these properties and leaves
 * again through the same bindings, since every registration uses BindsTwoWayByDefault. Each public
 * property is a thin wrapper over GetValue or SetValue on its static identifier, with storage held
 * per instance by the WPF property system. The member set and metadata match FilterCombination7,
 * but the identifiers are separate registrations owned by this type.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.View.A7PostAutoTuning
{
    /// <summary>
    /// FilterCombination8.xaml の相互作用ロジック
    /// </summary>
    public partial class FilterCombination8 : System.Windows.Controls.UserControl
    {

        /// <summary>
        /// The XAML tree, including elements that refer to these properties, exists only after this
        /// call.
        /// </summary>
        public FilterCombination8()
        {
            InitializeComponent();
        }

        #region DependencyProperty

        /// <summary>
        /// Static readonly identifier created during type initialization, before any instance
        /// exists; the null metadata default leaves the property empty until bound.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter1ResonanceFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter1ResonanceFrequency", typeof(Parameter),
            typeof(FilterCombination8), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// Keep the wrapper to GetValue and SetValue only: bindings and XAML set the value through
        /// the identifier and skip this accessor.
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
        /// Register's first argument is the lookup name used by XAML and bindings, and it has to
        /// equal the wrapper's name.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter1ResonanceDampingRatioProperty =
            DependencyProperty.Register(
            "ModelTypeFilter1ResonanceDampingRatio", typeof(Parameter),
            typeof(FilterCombination8), new FrameworkPropertyMetadata(null,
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
        /// Only Parameter instances or null can be stored; SetValue with another type fails with
        /// ArgumentException.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter1AntiResonanceFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter1AntiResonanceFrequency", typeof(Parameter),
            typeof(FilterCombination8), new FrameworkPropertyMetadata(null,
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
        /// No change callback is attached, so the control itself does not react when the bound
        /// Parameter is replaced.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter1AntiResonanceDampingRatioProperty =
            DependencyProperty.Register(
            "ModelTypeFilter1AntiResonanceDampingRatio", typeof(Parameter),
            typeof(FilterCombination8), new FrameworkPropertyMetadata(null,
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
        /// Two-way by default means a binding written without Mode still writes changes back; an
        /// explicit Mode on the binding wins.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter1ResponseFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter1ResponseFrequency", typeof(Parameter),
            typeof(FilterCombination8), new FrameworkPropertyMetadata(null,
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
        /// Second filter group, stored under identifiers distinct from Filter1, so setting one
        /// never affects its Filter1 counterpart.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter2ResonanceFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter2ResonanceFrequency", typeof(Parameter),
            typeof(FilterCombination8), new FrameworkPropertyMetadata(null,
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
        /// Values are held per control instance, so several FilterCombination8 controls on one page
        /// keep separate Parameter references.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter2ResonanceDampingRatioProperty =
            DependencyProperty.Register(
            "ModelTypeFilter2ResonanceDampingRatio", typeof(Parameter),
            typeof(FilterCombination8), new FrameworkPropertyMetadata(null,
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
            typeof(FilterCombination8), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter2AntiResonanceFrequency
        {
            get
            {
                // Null casts cleanly to Parameter, so an unbound property reads as null instead of
                // throwing.
                return (Parameter)GetValue(ModelTypeFilter2AntiResonanceFrequencyProperty);
            }
            set
            {
                SetValue(ModelTypeFilter2AntiResonanceFrequencyProperty, value);
            }
        }

        /// <summary>
        /// SetValue through the wrapper triggers the property system's change notification,
        /// updating bound targets.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter2AntiResonanceDampingRatioProperty =
            DependencyProperty.Register(
            "ModelTypeFilter2AntiResonanceDampingRatio", typeof(Parameter),
            typeof(FilterCombination8), new FrameworkPropertyMetadata(null,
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
        /// Same name as FilterCombination7's property, which is allowed because registration is
        /// keyed by name and owner type together.
        /// </summary>
        public static readonly DependencyProperty ModelTypeFilter2ResponseFrequencyProperty =
            DependencyProperty.Register(
            "ModelTypeFilter2ResponseFrequency", typeof(Parameter),
            typeof(FilterCombination8), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public Parameter ModelTypeFilter2ResponseFrequency
        {
            get
            {
                return (Parameter)GetValue(ModelTypeFilter2ResponseFrequencyProperty);
            }
            set
            {
                // No validation happens in this setter; whatever Parameter reference arrives is
                // stored as is.
                SetValue(ModelTypeFilter2ResponseFrequencyProperty, value);
            }
        }

        #endregion
    }
}
