using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.View.A7PostAutoTuning;

/// <summary>
/// FilterCombination6.xaml の相互作用ロジック
/// </summary>
public class FilterCombination6 : UserControl, IComponentConnector
{
  internal StackPanel MainPanel;

  private bool _contentLoaded;

  public FilterCombination6()
  {
    InitializeComponent();
  }

  public Parameter ModelTypeFilter1ResonanceFrequency
  {
    get => (Parameter)GetValue(ModelTypeFilter1ResonanceFrequencyProperty);
    set => SetValue(ModelTypeFilter1ResonanceFrequencyProperty, value);
  }

  public Parameter ModelTypeFilter1ResonanceDampingRatio
  {
    get => (Parameter)GetValue(ModelTypeFilter1ResonanceDampingRatioProperty);
    set => SetValue(ModelTypeFilter1ResonanceDampingRatioProperty, value);
  }

  public Parameter ModelTypeFilter1AntiResonanceFrequency
  {
    get => (Parameter)GetValue(ModelTypeFilter1AntiResonanceFrequencyProperty);
    set => SetValue(ModelTypeFilter1AntiResonanceFrequencyProperty, value);
  }

  public Parameter ModelTypeFilter1AntiResonanceDampingRatio
  {
    get => (Parameter)GetValue(ModelTypeFilter1AntiResonanceDampingRatioProperty);
    set => SetValue(ModelTypeFilter1AntiResonanceDampingRatioProperty, value);
  }

  public Parameter ModelTypeFilter1ResponseFrequency
  {
    get => (Parameter)GetValue(ModelTypeFilter1ResponseFrequencyProperty);
    set => SetValue(ModelTypeFilter1ResponseFrequencyProperty, value);
  }

  public Parameter ModelTypeFilter2ResonanceFrequency
  {
    get => (Parameter)GetValue(ModelTypeFilter2ResonanceFrequencyProperty);
    set => SetValue(ModelTypeFilter2ResonanceFrequencyProperty, value);
  }

  public Parameter ModelTypeFilter2ResonanceDampingRatio
  {
    get => (Parameter)GetValue(ModelTypeFilter2ResonanceDampingRatioProperty);
    set => SetValue(ModelTypeFilter2ResonanceDampingRatioProperty, value);
  }

  public Parameter ModelTypeFilter2AntiResonanceFrequency
  {
    get => (Parameter)GetValue(ModelTypeFilter2AntiResonanceFrequencyProperty);
    set => SetValue(ModelTypeFilter2AntiResonanceFrequencyProperty, value);
  }

  public Parameter ModelTypeFilter2AntiResonanceDampingRatio
  {
    get => (Parameter)GetValue(ModelTypeFilter2AntiResonanceDampingRatioProperty);
    set => SetValue(ModelTypeFilter2AntiResonanceDampingRatioProperty, value);
  }

  public Parameter ModelTypeFilter2ResponseFrequency
  {
    get => (Parameter)GetValue(ModelTypeFilter2ResponseFrequencyProperty);
    set => SetValue(ModelTypeFilter2ResponseFrequencyProperty, value);
  }

  public static readonly DependencyProperty ModelTypeFilter1ResonanceFrequencyProperty = DependencyProperty.Register(
    nameof(ModelTypeFilter1ResonanceFrequency), typeof(Parameter), typeof(FilterCombination6),
    new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty ModelTypeFilter1ResonanceDampingRatioProperty = DependencyProperty.Register(
    nameof(ModelTypeFilter1ResonanceDampingRatio), typeof(Parameter), typeof(FilterCombination6),
    new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty ModelTypeFilter1AntiResonanceFrequencyProperty =
    DependencyProperty.Register(nameof(ModelTypeFilter1AntiResonanceFrequency), typeof(Parameter),
      typeof(FilterCombination6),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty ModelTypeFilter1AntiResonanceDampingRatioProperty =
    DependencyProperty.Register(nameof(ModelTypeFilter1AntiResonanceDampingRatio), typeof(Parameter),
      typeof(FilterCombination6),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty ModelTypeFilter1ResponseFrequencyProperty = DependencyProperty.Register(
    nameof(ModelTypeFilter1ResponseFrequency), typeof(Parameter), typeof(FilterCombination6),
    new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty ModelTypeFilter2ResonanceFrequencyProperty = DependencyProperty.Register(
    nameof(ModelTypeFilter2ResonanceFrequency), typeof(Parameter), typeof(FilterCombination6),
    new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty ModelTypeFilter2ResonanceDampingRatioProperty = DependencyProperty.Register(
    nameof(ModelTypeFilter2ResonanceDampingRatio), typeof(Parameter), typeof(FilterCombination6),
    new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty ModelTypeFilter2AntiResonanceFrequencyProperty =
    DependencyProperty.Register(nameof(ModelTypeFilter2AntiResonanceFrequency), typeof(Parameter),
      typeof(FilterCombination6),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty ModelTypeFilter2AntiResonanceDampingRatioProperty =
    DependencyProperty.Register(nameof(ModelTypeFilter2AntiResonanceDampingRatio), typeof(Parameter),
      typeof(FilterCombination6),
      new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  public static readonly DependencyProperty ModelTypeFilter2ResponseFrequencyProperty = DependencyProperty.Register(
    nameof(ModelTypeFilter2ResponseFrequency), typeof(Parameter), typeof(FilterCombination6),
    new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

  /// <summary>
  /// InitializeComponent
  /// </summary>
  [GeneratedCode("PresentationBuildTasks", "4.0.0.0")]
  [EditorBrowsable(EditorBrowsableState.Never)]
  [DebuggerNonUserCode]
  public void InitializeComponent()
  {
    if (_contentLoaded)
    {
      return;
    }

    _contentLoaded = true;
    var resourceLocater =
      new global::System.Uri("/WELVAREX;component/view/a7postautotuning/filtercombination6.xaml",
        global::System.UriKind.Relative);
    global::System.Windows.Application.LoadComponent(this, resourceLocater);
  }

  /// <summary>
  /// _CreateDelegate
  /// </summary>
  [DebuggerNonUserCode]
  [GeneratedCode("PresentationBuildTasks", "4.0.0.0")]
  [EditorBrowsable(EditorBrowsableState.Never)]
  internal global::System.Delegate _CreateDelegate(global::System.Type delegateType, string handler)
  {
    return global::System.Delegate.CreateDelegate(delegateType, this, handler);
  }

  /// <summary>
  /// Connect
  /// </summary>
  [GeneratedCode("PresentationBuildTasks", "4.0.0.0")]
  [DebuggerNonUserCode]
  [EditorBrowsable(EditorBrowsableState.Never)]
  void IComponentConnector.Connect(int connectionId, object target)
  {
    switch (connectionId)
    {
      case 1:
        MainPanel = (StackPanel)target;
        break;
      default:
        _contentLoaded = true;
        break;
    }
  }
}
