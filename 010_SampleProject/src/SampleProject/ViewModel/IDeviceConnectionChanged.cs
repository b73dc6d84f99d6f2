using System.Collections.Generic;

namespace SampleProject.ViewModel
{
    using SampleProject.Drivers;
    using SampleProject.Model.Device;

    /// <summary>
    /// Drivers.ICom に Connecting Event通知を行うインターフェース
    /// 接続状態を扱うクラスに対して継承させる事を目的とする
    /// </summary>
    public interface IDeviceConnectionChanged
    {
        /// <summary>
        /// Drivers.ICom の Connecting Event を受信する
        /// </summary>
        /// <param name="devs">Connecting Eventを受信したDeviceModelの
        /// Childのリスト</param>
        void DeviceConnectionChanged(List<ServoAmp> devs);
    }
}
