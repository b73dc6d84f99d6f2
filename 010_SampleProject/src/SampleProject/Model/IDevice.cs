using System.Collections.Generic;

namespace SampleProject.Model
{
    using SampleProject.Drivers;
    using SampleProject.Types.Enums;

    #region ==================== IDevice ====================

    /// <summary>
    /// This is the Interface of model of device.
    /// </summary>
    public interface IDevice
    {
        #region ==================== Properties ====================
        /// <summary>
        /// Get Driver instance to communicate with device.
        /// </summary>
        ICom Comm { get; }

        /// <summary>
        /// Get the status whether the device is online state or not.
        /// </summary>
        bool IsOnline { get; set; }

        /// <summary>
        /// Get Product number.
        /// </summary>
        string ProductNo { get; }

        /// <summary>
        /// Get Serial number.
        /// </summary>
        string SerialNo { get; }

        /// <summary>
        /// Get NickName.User can freely name it.
        /// </summary>
        string NickName { get; set; }

        /// <summary>
        /// State value of device to connect.
        /// </summary>
        ConnectionStatus ConnectionState { get; set; }

        /// <summary>
        /// List of AmpController.
        /// </summary>
        List<IDevice> Childs { get; set; }
        #endregion

        #region==================== Methods ====================
        /// <summary>
        /// This Method is used when going to online.
        /// </summary>
        /// <returns>Result value of success and failure.</returns>
        bool UpdateForOnline();

        /// <summary>
        /// This Method is used when going to offline.
        /// </summary>
        /// <param name="productNo">Product Number</param>
        /// <param name="serialNo">Serial Number</param>
        /// <param name="nickName">NickName</param>
        /// <returns>Result value of success and failure.</returns>
        bool UpdateForOffline(string productNo, string serialNo, string nickName);

        /// <summary>
        /// This Method is used when connected.
        /// </summary>
        /// <returns>Result value of success and failure.</returns>
        bool Connected();

        /// <summary>
        /// This Method is used when disconnected,
        /// </summary>
        /// <returns>Result value of success and failure.</returns>
        bool DisConnected();

        /// <summary>
        /// This Method is used when deleted.
        /// </summary>
        /// <returns>Result value of success and failure.</returns>
        bool Remove();
        #endregion
    }
    #endregion
}
