using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using static SampleProject.Model.Device.Motor;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// 波形グラフ画面を表すViewModel
    /// </summary>
    public class WaveGraphVm : WaveGraphCoreVm
    {
        /// <summary>
        /// インスタンス生成
        /// </summary>
        public WaveGraphVm(WaveGraphMode mode = WaveGraphMode.General) : base(mode)
        {
        }
    }
}
