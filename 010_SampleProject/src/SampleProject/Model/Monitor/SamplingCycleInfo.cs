/*
 * Pairs a sampling name with its cycle value. The parameterless constructor leaves Name null and
 * Cycle at 0 until they are assigned.
 */
namespace SampleProject.Model.Monitor
{
    /// <summary>
    /// サンプリング時間情報
    /// </summary>
    public class SamplingCycleInfo
    {
        public SamplingCycleInfo()
        {

        }

        public SamplingCycleInfo(string name, int cycle)
        {
            this.Name = name;
            this.Cycle = cycle;
        }

        /// <summary>
        /// サンプリング名
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// サンプリング時間
        /// </summary>
        public int Cycle { get; set; }
    }
}
