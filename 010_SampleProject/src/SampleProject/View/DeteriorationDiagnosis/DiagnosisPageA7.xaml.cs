/*
 * Code-behind for the A7 diagnosis page; the constructor only loads the XAML-defined content
 * through InitializeComponent.
 */
#region Using Directives

using System.Windows.Controls;

#endregion



namespace SampleProject.View.DeteriorationDiagnosis
{
	/// <summary>
	/// DiagnosisPageA7.xaml の相互作用ロジック
	/// </summary>
	public partial class DiagnosisPageA7 : Page
	{
		// コンストラクタ
		public DiagnosisPageA7()
		{
			this.InitializeComponent();
		}
	}
}
