/*
 * Gives a user control eight bindable Parameter slots, four for each of two damping filters:
 * frequency, filter selection, width and depth. Each slot is a dependency property registered on
 * this control with a null default and two-way binding by default, so a host can bind its
 * Parameter objects to the control and receive new values back. The CLR properties only forward to
 * GetValue and SetValue, and no other logic runs. The constructor must call InitializeComponent
 * for the XAML content of this partial class to exist.
 */
namespace SampleProject.View.A7PostAutoTuning
{
    using System.Windows;
    using System.Windows.Controls;
    using SampleProject.Model;
    using SampleProject.Model.ParameterSettings;

    /// <summary>
    /// FilterCombination1.xaml の相互作用ロジック
    /// </summary>
    public partial class FilterCombination1 : UserControl
    {
        /// <summary>
        /// Every field below follows this pattern. The name given through nameof must stay
        /// identical to the CLR property, because XAML and bindings find the dependency property by
        /// that name. With a null default, the getter returns null until a value is set or bound.
        /// </summary>
        public static readonly DependencyProperty DampingFilter1FrequencyProperty =
            DependencyProperty.Register(
                nameof(DampingFilter1Frequency),
                typeof(Parameter),
                typeof(FilterCombination1),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// BindsTwoWayByDefault means a binding on this property written without an explicit Mode
        /// is two-way. A value assigned to the property is therefore pushed back to the binding
        /// source.
        /// </summary>
        public static readonly DependencyProperty DampingFilter1FilterProperty =
            DependencyProperty.Register(
                nameof(DampingFilter1Filter),
                typeof(Parameter),
                typeof(FilterCombination1),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter1WidthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter1Width),
                typeof(Parameter),
                typeof(FilterCombination1),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter1DepthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter1Depth),
                typeof(Parameter),
                typeof(FilterCombination1),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// The filter 2 group copies the four filter 1 registrations field for field. A new aspect
        /// for one filter needs both a registration and a wrapper in each group.
        /// </summary>
        public static readonly DependencyProperty DampingFilter2FrequencyProperty =
            DependencyProperty.Register(
                nameof(DampingFilter2Frequency),
                typeof(Parameter),
                typeof(FilterCombination1),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter2FilterProperty =
            DependencyProperty.Register(
                nameof(DampingFilter2Filter),
                typeof(Parameter),
                typeof(FilterCombination1),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter2WidthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter2Width),
                typeof(Parameter),
                typeof(FilterCombination1),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter2DepthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter2Depth),
                typeof(Parameter),
                typeof(FilterCombination1),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public FilterCombination1()
        {
            // Loads the XAML markup belonging to this partial class. Without this call the control
            // would show none of its declared content.
            this.InitializeComponent();
        }

        /// <summary>
        /// フィルタ１周波数
        /// </summary>
        public Parameter DampingFilter1Frequency
        {
            // WPF skips this wrapper when XAML or a binding sets the value and calls SetValue
            // directly. Logic added to a setter would therefore not run for bound updates. A
            // property-changed callback in the registration metadata is where such logic runs on
            // every change.
            get => (Parameter)this.GetValue(DampingFilter1FrequencyProperty);
            set => this.SetValue(DampingFilter1FrequencyProperty, value);
        }

        /// <summary>
        /// フィルタ１選択
        /// </summary>
        public Parameter DampingFilter1Filter
        {
            get => (Parameter)this.GetValue(DampingFilter1FilterProperty);
            set => this.SetValue(DampingFilter1FilterProperty, value);
        }

        /// <summary>
        /// フィルタ１幅
        /// </summary>
        public Parameter DampingFilter1Width
        {
            get => (Parameter)this.GetValue(DampingFilter1WidthProperty);
            set => this.SetValue(DampingFilter1WidthProperty, value);
        }

        /// <summary>
        /// フィルタ１深さ
        /// </summary>
        public Parameter DampingFilter1Depth
        {
            get => (Parameter)this.GetValue(DampingFilter1DepthProperty);
            set => this.SetValue(DampingFilter1DepthProperty, value);
        }

        /// <summary>
        /// フィルタ２周波数
        /// </summary>
        public Parameter DampingFilter2Frequency
        {
            // The cast cannot fail on a non-null value, because registering with typeof(Parameter)
            // makes SetValue throw for a value of any other type. A null value passes through the
            // cast unchanged.
            get => (Parameter)this.GetValue(DampingFilter2FrequencyProperty);
            set => this.SetValue(DampingFilter2FrequencyProperty, value);
        }

        /// <summary>
        /// フィルタ２選択
        /// </summary>
        public Parameter DampingFilter2Filter
        {
            get => (Parameter)this.GetValue(DampingFilter2FilterProperty);
            set => this.SetValue(DampingFilter2FilterProperty, value);
        }

        /// <summary>
        /// フィルタ２幅
        /// </summary>
        public Parameter DampingFilter2Width
        {
            get => (Parameter)this.GetValue(DampingFilter2WidthProperty);
            set => this.SetValue(DampingFilter2WidthProperty, value);
        }

        /// <summary>
        /// フィルタ２深さ
        /// </summary>
        public Parameter DampingFilter2Depth
        {
            // This is the last of the eight wrappers. Like the others, it returns null while
            // nothing has been assigned or bound.
            get => (Parameter)this.GetValue(DampingFilter2DepthProperty);
            set => this.SetValue(DampingFilter2DepthProperty, value);
        }
    }
}
