#region Using Directives

using SampleProject.ViewModel.Pages;

#endregion



namespace SampleProject.ViewModel.DeteriorationDiagnosis
{
	/// <summary>
	/// 劣化診断モード（劣化診断モニタ）Ａ７ビューモデルクラス
	/// </summary>
	public class DiagnosisPageA7Vm : PageVmBase
	{
		/// <summary>
		/// コンストラクタ
		/// </summary>
		public DiagnosisPageA7Vm()
		{
			
		}
	}
}
