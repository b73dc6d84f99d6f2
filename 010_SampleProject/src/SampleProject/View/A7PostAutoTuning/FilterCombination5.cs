using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.View.A7PostAutoTuning;

/// <summary>
/// FilterCombination5.xaml の相互作用ロジック
/// </summary>
public class FilterCombination5 : UserControl, IComponentConnector
{
  private bool _contentLoaded;

  public FilterCombination5()
  {
    InitializeComponent();
  }

  public Parameter DampingFilter1Frequency
  {
    get => (Parameter)GetValue(DampingFilter1FrequencyProperty);
    set => SetValue(DampingFilter1FrequencyProperty, value);
  }

  public Parameter DampingFilter1Filter
  {
    get => (Parameter)GetValue(DampingFilter1FilterProperty);
    set => SetValue(DampingFilter1FilterProperty, value);
  }

  public Parameter DampingFilter1Width
  {
    get => (Parameter)GetValue(DampingFilter1WidthProperty);
    set => SetValue(DampingFilter1WidthProperty, value);
  }

  public Parameter DampingFilter1Depth
  {
    get => (Parameter)GetValue(DampingFilter1DepthProperty);
    set => SetValue(DampingFilter1DepthProperty, value);
  }

  public Parameter DampingFilter2Frequency
  {
    get => (Parameter)GetValue(DampingFilter2FrequencyProperty);
    set => SetValue(DampingFilter2FrequencyProperty, value);
  }

  public Parameter DampingFilter2Filter
  {
    get => (Parameter)GetValue(DampingFilter2FilterProperty);
    set => SetValue(DampingFilter2FilterProperty, value);
  }

  public Parameter DampingFilter2Width
  {
    get => (Parameter)GetValue(DampingFilter2WidthProperty);
    set => SetValue(DampingFilter2WidthProperty, value);
  }

  public Parameter DampingFilter2Depth
  {
    get => (Parameter)GetValue(DampingFilter2DepthProperty);
    set => SetValue(DampingFilter2DepthProperty, value);
  }

  public Parameter DampingFilter3Frequency
  {
    get => (Parameter)GetValue(DampingFilter3FrequencyProperty);
    set => SetValue(DampingFilter3FrequencyProperty, value);
  }

  public Parameter DampingFilter3Filter
  {
    get => (Parameter)GetValue(DampingFilter3FilterProperty);
    set => SetValue(DampingFilter3FilterProperty, value);
  }

  public Parameter DampingFilter3Width
  {
    get => (Parameter)GetValue(DampingFilter3WidthProperty);
    set => SetValue(DampingFilter3WidthProperty, value);
  }

  public Parameter DampingFilter3Depth
  {
    get => (Parameter)GetValue(DampingFilter3DepthProperty);
    set => SetValue(DampingFilter3DepthProperty, value);
  }

  public static readonly DependencyProperty DampingFilter1FrequencyProperty =
    DependencyProperty.Register(nameof(DampingFilter1Frequency), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter1FilterProperty =
    DependencyProperty.Register(nameof(DampingFilter1Filter), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter1WidthProperty =
    DependencyProperty.Register(nameof(DampingFilter1Width), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter1DepthProperty =
    DependencyProperty.Register(nameof(DampingFilter1Depth), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter2FrequencyProperty =
    DependencyProperty.Register(nameof(DampingFilter2Frequency), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter2FilterProperty =
    DependencyProperty.Register(nameof(DampingFilter2Filter), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter2WidthProperty =
    DependencyProperty.Register(nameof(DampingFilter2Width), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter2DepthProperty =
    DependencyProperty.Register(nameof(DampingFilter2Depth), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter3FrequencyProperty =
    DependencyProperty.Register(nameof(DampingFilter3Frequency), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter3FilterProperty =
    DependencyProperty.Register(nameof(DampingFilter3Filter), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter3WidthProperty =
    DependencyProperty.Register(nameof(DampingFilter3Width), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty DampingFilter3DepthProperty =
    DependencyProperty.Register(nameof(DampingFilter3Depth), typeof(Parameter), typeof(FilterCombination5),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  /// <summary>
  /// InitializeComponent
  /// </summary>
  [EditorBrowsable(EditorBrowsableState.Never)]
  [GeneratedCode("PresentationBuildTasks", "4.0.0.0")]
  [DebuggerNonUserCode]
  public void InitializeComponent()
  {
    if (_contentLoaded)
    {
      return;
    }

    _contentLoaded = true;
    var resourceLocater =
      new System.Uri("/WELVAREX;component/view/a7postautotuning/filtercombination5.xaml", System.UriKind.Relative);
    Application.LoadComponent(this, resourceLocater);
  }

  /// <summary>
  /// _CreateDelegate
  /// </summary>
  [DebuggerNonUserCode]
  [GeneratedCode("PresentationBuildTasks", "4.0.0.0")]
  [EditorBrowsable(EditorBrowsableState.Never)]
  internal System.Delegate _CreateDelegate(global::System.Type delegateType, string handler)
  {
    return global::System.Delegate.CreateDelegate(delegateType, this, handler);
  }

  /// <summary>
  /// Connect
  /// </summary>
  [DebuggerNonUserCode]
  [GeneratedCode("PresentationBuildTasks", "4.0.0.0")]
  [EditorBrowsable(EditorBrowsableState.Never)]
  void IComponentConnector.Connect(int connectionId, object target)
  {
    _contentLoaded = true;
  }
}
