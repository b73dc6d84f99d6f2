/*
 * Defines a WPF user control whose public surface is sixteen Parameter-typed dependency
 * properties, four per numbered damping filter, covering frequency, filter, width and depth. A
 * containing view binds them to model parameters, and the control's own markup binds its elements
 * to them. Registration happens in static fields keyed to FilterCombination4, and each wrapper
 * property only forwards to the dependency property store. The constructor loads the markup, and
 * with no callbacks registered the class adds no behaviour beyond carrying values.
 */
using SampleProject.Model.ParameterSettings;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.A7PostAutoTuning
{
    /// <summary>
    /// FilterCombination4.xaml の相互作用ロジック
    /// </summary>
    public partial class FilterCombination4 : UserControl
    {
        /// <summary>
        /// Metadata gives a null default and makes bindings two-way unless they state otherwise, so
        /// edits inside the control flow out to whatever the host bound. The name passed to
        /// Register has to match the wrapper name exactly for XAML to resolve the property.
        /// </summary>
        public static readonly DependencyProperty DampingFilter1FrequencyProperty =
			DependencyProperty.Register("DampingFilter1Frequency", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		/// <summary>
		/// Bindings and markup bypass this accessor and call SetValue on the field directly. Code
		/// placed in the getter or setter would run only for direct code access, so the accessor is
		/// kept as pure forwarding.
		/// </summary>
		public Parameter DampingFilter1Frequency
		{
			// Before any binding or assignment, this yields null from the metadata default. The
			// cast accepts null, so consumers have to expect it.
			get { return (Parameter) GetValue(DampingFilter1FrequencyProperty); }
			// No coercion or validation is registered, so any Parameter or null is stored as
			// given. Mutating fields of the stored Parameter object bypasses this setter and
			// raises no dependency property change.
			set { SetValue(DampingFilter1FrequencyProperty, value); }
		}
		/// <summary>
		/// Because registration is keyed by owner type, this control can reuse property names that
		/// other controls also register.
		/// </summary>
		public static readonly DependencyProperty DampingFilter1FilterProperty =
			DependencyProperty.Register("DampingFilter1Filter", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter1Filter
		{
			get { return (Parameter) GetValue(DampingFilter1FilterProperty); }
			set { SetValue(DampingFilter1FilterProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter1WidthProperty =
			DependencyProperty.Register("DampingFilter1Width", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter1Width
		{
			get { return (Parameter) GetValue(DampingFilter1WidthProperty); }
			set { SetValue(DampingFilter1WidthProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter1DepthProperty =
			DependencyProperty.Register("DampingFilter1Depth", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter1Depth
		{
			get { return (Parameter) GetValue(DampingFilter1DepthProperty); }
			set { SetValue(DampingFilter1DepthProperty, value); }
		}
		
		/// <summary>
		/// Filter 2's properties mirror filter 1's registration with only the index in the names
		/// changed. The class imposes no relationship or ordering between the numbered groups.
		/// </summary>
		public static readonly DependencyProperty DampingFilter2FrequencyProperty =
			DependencyProperty.Register("DampingFilter2Frequency", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter2Frequency
		{
			get { return (Parameter) GetValue(DampingFilter2FrequencyProperty); }
			set { SetValue(DampingFilter2FrequencyProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter2FilterProperty =
			DependencyProperty.Register("DampingFilter2Filter", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter2Filter
		{
			get { return (Parameter) GetValue(DampingFilter2FilterProperty); }
			set { SetValue(DampingFilter2FilterProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter2WidthProperty =
			DependencyProperty.Register("DampingFilter2Width", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter2Width
		{
			get { return (Parameter) GetValue(DampingFilter2WidthProperty); }
			set { SetValue(DampingFilter2WidthProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter2DepthProperty =
			DependencyProperty.Register("DampingFilter2Depth", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter2Depth
		{
			get { return (Parameter) GetValue(DampingFilter2DepthProperty); }
			set { SetValue(DampingFilter2DepthProperty, value); }
		}
		
		public static readonly DependencyProperty DampingFilter3FrequencyProperty =
			DependencyProperty.Register("DampingFilter3Frequency", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter3Frequency
		{
			get { return (Parameter) GetValue(DampingFilter3FrequencyProperty); }
			set { SetValue(DampingFilter3FrequencyProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter3FilterProperty =
			DependencyProperty.Register("DampingFilter3Filter", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter3Filter
		{
			get { return (Parameter) GetValue(DampingFilter3FilterProperty); }
			set { SetValue(DampingFilter3FilterProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter3WidthProperty =
			DependencyProperty.Register("DampingFilter3Width", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter3Width
		{
			get { return (Parameter) GetValue(DampingFilter3WidthProperty); }
			set { SetValue(DampingFilter3WidthProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter3DepthProperty =
			DependencyProperty.Register("DampingFilter3Depth", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter3Depth
		{
			get { return (Parameter) GetValue(DampingFilter3DepthProperty); }
			set { SetValue(DampingFilter3DepthProperty, value); }
		}
		
		/// <summary>
		/// Filter 4 closes the set at sixteen properties. Each group needs its field and wrapper
		/// kept in step, along with the matching bindings in the markup.
		/// </summary>
		public static readonly DependencyProperty DampingFilter4FrequencyProperty =
			DependencyProperty.Register("DampingFilter4Frequency", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter4Frequency
		{
			get { return (Parameter) GetValue(DampingFilter4FrequencyProperty); }
			set { SetValue(DampingFilter4FrequencyProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter4FilterProperty =
			DependencyProperty.Register("DampingFilter4Filter", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter4Filter
		{
			get { return (Parameter) GetValue(DampingFilter4FilterProperty); }
			set { SetValue(DampingFilter4FilterProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter4WidthProperty =
			DependencyProperty.Register("DampingFilter4Width", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter4Width
		{
			get { return (Parameter) GetValue(DampingFilter4WidthProperty); }
			set { SetValue(DampingFilter4WidthProperty, value); }
		}
		public static readonly DependencyProperty DampingFilter4DepthProperty =
			DependencyProperty.Register("DampingFilter4Depth", typeof(Parameter), typeof(FilterCombination4),
				new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null));
		public Parameter DampingFilter4Depth
		{
			get { return (Parameter) GetValue(DampingFilter4DepthProperty); }
			set { SetValue(DampingFilter4DepthProperty, value); }
		}

        /// <summary>
        /// Static field initializers complete before any instance exists, so all registrations are
        /// in place by the time InitializeComponent parses bindings that refer to them.
        /// </summary>
        public FilterCombination4()
        {
            // Parses the XAML and hooks up named elements. Inner bindings to these properties
            // start from null and update once the host binds or assigns values.
            InitializeComponent();
        }
    }
}
