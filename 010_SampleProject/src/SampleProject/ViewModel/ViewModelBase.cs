namespace SampleProject.ViewModel
{
    /// <summary>
    /// ViewModelの基底クラス（SolveRexの実装をこのプログラムの名前で使う）
    /// </summary>
    public class ViewModelBase : SolveRex.ViewModel.ViewModelBase
    {
    }
}
