/*
 * Pairs a servo amplifier with one of its motors and builds the display name for that axis from
 * the amplifier's series name, its nickname and the motor's axis number.
 */
namespace SampleProject.Model
{
    public class AutoTuningA7DeviceItem
    { 
        /// <summary>
        /// ソフトバージョンアップ機能で使用するためのモデル
        /// </summary>
        public SampleProject.Model.Device.ServoAmp Device { get; private set; }

        /// <summary>
        /// ソフトバージョンアップ機能で使用するためのモデル
        /// </summary>
        public SampleProject.Model.Device.Motor Child { get; private set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public AutoTuningA7DeviceItem(SampleProject.Model.Device.ServoAmp device, SampleProject.Model.Device.Motor child)
        {
            this.Device = device;
            this.Child = child;
        }

        /// <summary>
        /// 機種情報　コネクト情報、機種名、軸No
        /// </summary>
        public string DeviceName
        {
            get
            {
                //機種名
                var modelName = SampleProject.Model.Device.SeriesInfo.Instance.GetSeriesName(Device.ProductNo);
                // A null or empty series name is replaced by the unknown-model resource text.
                modelName = string.IsNullOrEmpty(modelName) ? Properties.Resources.UnknownModel : modelName;

                // Parts are joined by single spaces, and AxisNo is shown plus one, so AxisNo 0
                // appears as 1 after the Axis text.
                return modelName + " " + Device.NickName + " " + Properties.Resources.Axis + (Child.AxisNo + 1).ToString();
            }
        }
    }
}
