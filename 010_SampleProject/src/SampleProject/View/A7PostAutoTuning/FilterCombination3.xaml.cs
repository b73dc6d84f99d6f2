/*
 * Exposes sixteen Parameter-typed dependency properties on a WPF user control. They form four
 * numbered damping filters, each with a frequency, filter, width and depth value, so the control's
 * markup can bind inner elements to them while a hosting view binds them to model data. Each
 * property pairs a static DependencyProperty field, registered against FilterCombination3, with a
 * CLR wrapper that only forwards to GetValue and SetValue. The constructor then loads the markup.
 * No change or validation callbacks are attached, so values move purely through the binding system
 * and this class never reads them itself.
 */
using SampleProject.Model.ParameterSettings;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.A7PostAutoTuning
{
    /// <summary>
    /// FilterCombination3.xaml の相互作用ロジック
    /// </summary>
    public partial class FilterCombination3 : UserControl
    {
        /// <summary>
        /// Registered with a null default and BindsTwoWayByDefault, so a binding declared without
        /// an explicit Mode also pushes changes made inside the control back to its source. The
        /// string name must stay identical to the wrapper property name, or XAML and code would
        /// address different things.
        /// </summary>
        public static readonly DependencyProperty DampingFilter1FrequencyProperty =
			DependencyProperty.Register("DampingFilter1Frequency", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		/// <summary>
		/// WPF does not call this wrapper when markup or a binding sets the value; those go
		/// straight through SetValue on the registered field. Any logic added here would therefore
		/// be skipped, so it should stay a plain pass-through.
		/// </summary>
		public Parameter DampingFilter1Frequency
		{
			// Returns null until something sets or binds the property, because the metadata
			// default is null. Casting a null object to Parameter succeeds, so callers must handle
			// null rather than expect an exception.
			get { return (Parameter) GetValue(DampingFilter1FrequencyProperty); }
			// Any Parameter instance or null is accepted, since no validation callback is
			// registered. Changing members inside the current Parameter object does not go through
			// SetValue, so it raises no property change and no two-way write-back.
			set { SetValue(DampingFilter1FrequencyProperty, value); }
		}
		/// <summary>
		/// The owner type argument scopes the registered name, so identically named properties
		/// registered by other controls do not clash with this one.
		/// </summary>
		public static readonly DependencyProperty DampingFilter1FilterProperty =
			DependencyProperty.Register("DampingFilter1Filter", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter1Filter
		{
			get { return (Parameter) GetValue(DampingFilter1FilterProperty); }
			set { SetValue(DampingFilter1FilterProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter1WidthProperty =
			DependencyProperty.Register("DampingFilter1Width", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter1Width
		{
			get { return (Parameter) GetValue(DampingFilter1WidthProperty); }
			set { SetValue(DampingFilter1WidthProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter1DepthProperty =
			DependencyProperty.Register("DampingFilter1Depth", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter1Depth
		{
			get { return (Parameter) GetValue(DampingFilter1DepthProperty); }
			set { SetValue(DampingFilter1DepthProperty, value); }
		}
		
		/// <summary>
		/// The second filter group repeats the first group's four properties under index 2. The
		/// index exists only in the names; nothing in this class links the groups, orders them or
		/// checks that they agree.
		/// </summary>
		public static readonly DependencyProperty DampingFilter2FrequencyProperty =
			DependencyProperty.Register("DampingFilter2Frequency", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter2Frequency
		{
			get { return (Parameter) GetValue(DampingFilter2FrequencyProperty); }
			set { SetValue(DampingFilter2FrequencyProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter2FilterProperty =
			DependencyProperty.Register("DampingFilter2Filter", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter2Filter
		{
			get { return (Parameter) GetValue(DampingFilter2FilterProperty); }
			set { SetValue(DampingFilter2FilterProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter2WidthProperty =
			DependencyProperty.Register("DampingFilter2Width", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter2Width
		{
			get { return (Parameter) GetValue(DampingFilter2WidthProperty); }
			set { SetValue(DampingFilter2WidthProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter2DepthProperty =
			DependencyProperty.Register("DampingFilter2Depth", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter2Depth
		{
			get { return (Parameter) GetValue(DampingFilter2DepthProperty); }
			set { SetValue(DampingFilter2DepthProperty, value); }
		}
		
		/// <summary>
		/// The third group again uses the same null-default, two-way registration. A host that
		/// leaves any of these unbound simply leaves the corresponding inner binding with a null
		/// source value.
		/// </summary>
		public static readonly DependencyProperty DampingFilter3FrequencyProperty =
			DependencyProperty.Register("DampingFilter3Frequency", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter3Frequency
		{
			get { return (Parameter) GetValue(DampingFilter3FrequencyProperty); }
			set { SetValue(DampingFilter3FrequencyProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter3FilterProperty =
			DependencyProperty.Register("DampingFilter3Filter", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter3Filter
		{
			get { return (Parameter) GetValue(DampingFilter3FilterProperty); }
			set { SetValue(DampingFilter3FilterProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter3WidthProperty =
			DependencyProperty.Register("DampingFilter3Width", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter3Width
		{
			get { return (Parameter) GetValue(DampingFilter3WidthProperty); }
			set { SetValue(DampingFilter3WidthProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter3DepthProperty =
			DependencyProperty.Register("DampingFilter3Depth", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter3Depth
		{
			get { return (Parameter) GetValue(DampingFilter3DepthProperty); }
			set { SetValue(DampingFilter3DepthProperty, value); }
		}
		
		/// <summary>
		/// The fourth and last group completes sixteen registrations in total. Adding a fifth group
		/// would need all four field-and-wrapper pairs plus matching bindings in the markup.
		/// </summary>
		public static readonly DependencyProperty DampingFilter4FrequencyProperty =
			DependencyProperty.Register("DampingFilter4Frequency", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter4Frequency
		{
			get { return (Parameter) GetValue(DampingFilter4FrequencyProperty); }
			set { SetValue(DampingFilter4FrequencyProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter4FilterProperty =
			DependencyProperty.Register("DampingFilter4Filter", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter4Filter
		{
			get { return (Parameter) GetValue(DampingFilter4FilterProperty); }
			set { SetValue(DampingFilter4FilterProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter4WidthProperty =
			DependencyProperty.Register("DampingFilter4Width", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter4Width
		{
			get { return (Parameter) GetValue(DampingFilter4WidthProperty); }
			set { SetValue(DampingFilter4WidthProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter4DepthProperty =
			DependencyProperty.Register("DampingFilter4Depth", typeof(Parameter), typeof(FilterCombination3),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter4Depth
		{
			get { return (Parameter) GetValue(DampingFilter4DepthProperty); }
			set { SetValue(DampingFilter4DepthProperty, value); }
		}

		/// <summary>
		/// The static registrations run once per type before the first instance is created, so
		/// every property already exists when the markup below is loaded.
		/// </summary>
		public FilterCombination3()
        {
            // Loads the control's XAML and connects its named elements. Bindings in that markup to
            // these properties see null until the host supplies values, then follow them as they
            // change.
            InitializeComponent();
        }
    }
}
