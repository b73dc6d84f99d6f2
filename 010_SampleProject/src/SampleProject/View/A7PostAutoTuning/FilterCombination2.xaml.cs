/*
 * Gives a user control sixteen bindable Parameter slots, four for each of four damping filters:
 * frequency, filter selection, width and depth. Each slot is a dependency property registered with
 * this control as owner, a null default and two-way binding by default. A host binding its
 * Parameter objects to the control therefore gets assignments made inside the control written back
 * without stating a binding Mode. The CLR properties only wrap GetValue and SetValue, so all
 * storage, change notification and binding is handled by the dependency property system. Filters 1
 * and 2 use the same property names as in the two-filter control, but each registration belongs to
 * this class alone.
 */
namespace SampleProject.View.A7PostAutoTuning
{
    using System.Windows;
    using System.Windows.Controls;
    using SampleProject.Model.ParameterSettings;

    /// <summary>
    /// FilterCombination2.xaml の相互作用ロジック
    /// </summary>
    public partial class FilterCombination2 : UserControl
    {
        /// <summary>
        /// Registration is keyed by name and owner type. The nameof argument must match the CLR
        /// property below, or XAML and bindings would not find it. Registering a second property
        /// with the same name on this owner would throw when the class is initialized.
        /// </summary>
        public static readonly DependencyProperty DampingFilter1FrequencyProperty =
            DependencyProperty.Register(
                nameof(DampingFilter1Frequency),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// A null default means a filter selection that is never bound reads as null. Code that
        /// consumes this property has to allow for that case.
        /// </summary>
        public static readonly DependencyProperty DampingFilter1FilterProperty =
            DependencyProperty.Register(
                nameof(DampingFilter1Filter),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// The width slot for filter 1. Like every field here, BindsTwoWayByDefault makes a binding
        /// without an explicit Mode two-way.
        /// </summary>
        public static readonly DependencyProperty DampingFilter1WidthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter1Width),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// The registration is public static readonly, as WPF expects, so styles, triggers and code
        /// outside the class can refer to the property through this field.
        /// </summary>
        public static readonly DependencyProperty DampingFilter1DepthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter1Depth),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// The filter 2 registrations have the same shape as filter 1. Only the name and the
        /// matching wrapper differ.
        /// </summary>
        public static readonly DependencyProperty DampingFilter2FrequencyProperty =
            DependencyProperty.Register(
                nameof(DampingFilter2Frequency),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter2FilterProperty =
            DependencyProperty.Register(
                nameof(DampingFilter2Filter),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter2WidthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter2Width),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter2DepthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter2Depth),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// The filter 3 group appears only in this control. A host that binds to these names only
        /// works when it uses this control.
        /// </summary>
        public static readonly DependencyProperty DampingFilter3FrequencyProperty =
            DependencyProperty.Register(
                nameof(DampingFilter3Frequency),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter3FilterProperty =
            DependencyProperty.Register(
                nameof(DampingFilter3Filter),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter3WidthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter3Width),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter3DepthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter3Depth),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// The filter 4 group ends the sixteen registrations. Adding a fifth filter would need four
        /// more fields of this form and four matching wrappers.
        /// </summary>
        public static readonly DependencyProperty DampingFilter4FrequencyProperty =
            DependencyProperty.Register(
                nameof(DampingFilter4Frequency),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter4FilterProperty =
            DependencyProperty.Register(
                nameof(DampingFilter4Filter),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty DampingFilter4WidthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter4Width),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// The owner type must be FilterCombination2 here. With a different owner, the property
        /// would belong to another class, and GetValue on this control would not find it as a
        /// member of this type.
        /// </summary>
        public static readonly DependencyProperty DampingFilter4DepthProperty =
            DependencyProperty.Register(
                nameof(DampingFilter4Depth),
                typeof(Parameter),
                typeof(FilterCombination2),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public FilterCombination2()
        {
            // Loads the XAML markup belonging to this partial class. Without this call the control
            // would show none of its declared content. Bindings set on the control from outside
            // are stored by the dependency property system whether or not this call has run.
            this.InitializeComponent();
        }

        /// <summary>
        /// フィルタ１周波数
        /// </summary>
        public Parameter DampingFilter1Frequency
        {
            // When XAML or a binding sets the value, WPF calls SetValue directly and skips this
            // wrapper. Logic added to the setter would miss bound updates, while a
            // property-changed callback in the metadata would see every change.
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
            get => (Parameter)this.GetValue(DampingFilter2FrequencyProperty);
            set => this.SetValue(DampingFilter2FrequencyProperty, value);
        }

        /// <summary>
        /// フィルタ２選択
        /// </summary>
        public Parameter DampingFilter2Filter
        {
            // The cast cannot fail on a non-null value, because registering with typeof(Parameter)
            // makes SetValue reject values of other types with an exception. A null value passes
            // through the cast unchanged.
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
            get => (Parameter)this.GetValue(DampingFilter2DepthProperty);
            set => this.SetValue(DampingFilter2DepthProperty, value);
        }

        /// <summary>
        /// フィルタ３周波数
        /// </summary>
        public Parameter DampingFilter3Frequency
        {
            // The filter 3 frequency is read from its own registration. Values for different
            // filters never share storage, even when a host binds them to the same Parameter
            // object.
            get => (Parameter)this.GetValue(DampingFilter3FrequencyProperty);
            set => this.SetValue(DampingFilter3FrequencyProperty, value);
        }

        /// <summary>
        /// フィルタ３選択
        /// </summary>
        public Parameter DampingFilter3Filter
        {
            get => (Parameter)this.GetValue(DampingFilter3FilterProperty);
            set => this.SetValue(DampingFilter3FilterProperty, value);
        }

        /// <summary>
        /// フィルタ３幅
        /// </summary>
        public Parameter DampingFilter3Width
        {
            get => (Parameter)this.GetValue(DampingFilter3WidthProperty);
            set => this.SetValue(DampingFilter3WidthProperty, value);
        }

        /// <summary>
        /// フィルタ３深さ
        /// </summary>
        public Parameter DampingFilter3Depth
        {
            get => (Parameter)this.GetValue(DampingFilter3DepthProperty);
            set => this.SetValue(DampingFilter3DepthProperty, value);
        }

        /// <summary>
        /// フィルタ４周波数
        /// </summary>
        public Parameter DampingFilter4Frequency
        {
            // Assigning a Parameter here raises a dependency property change. Through the two-way
            // default, a binding source attached to this slot gets the new object as well.
            get => (Parameter)this.GetValue(DampingFilter4FrequencyProperty);
            set => this.SetValue(DampingFilter4FrequencyProperty, value);
        }

        /// <summary>
        /// フィルタ４選択
        /// </summary>
        public Parameter DampingFilter4Filter
        {
            get => (Parameter)this.GetValue(DampingFilter4FilterProperty);
            set => this.SetValue(DampingFilter4FilterProperty, value);
        }

        /// <summary>
        /// フィルタ４幅
        /// </summary>
        public Parameter DampingFilter4Width
        {
            get => (Parameter)this.GetValue(DampingFilter4WidthProperty);
            set => this.SetValue(DampingFilter4WidthProperty, value);
        }

        /// <summary>
        /// フィルタ４深さ
        /// </summary>
        public Parameter DampingFilter4Depth
        {
            // This is the last of the sixteen wrappers. Like the others, it returns null while
            // nothing has been assigned or bound.
            get => (Parameter)this.GetValue(DampingFilter4DepthProperty);
            set => this.SetValue(DampingFilter4DepthProperty, value);
        }
    }
}
