namespace SampleProject.Drivers
{
    using System;
    using PANATERM7;
    using SampleProject.Drivers.WELVAREX7;

    /// <summary>
    /// This is the common interface of Device Driver.
    /// 
    /// <para>This interface mounts the method to operate device.</para>
    /// </summary>
    public interface ICom
    {
        #region ==================== Events ====================
        /// <summary>
        /// This Event arises when Connection to device is changed.
        /// 
        /// <para>object:this</para>
        /// <para>int:Status 1:Success Connection 2:Failure Connection 3:Success DisConnection 4:Failure DisConnection 5:Device Power OFF</para>
        /// </summary>
        event Action<object, int> ConnectionChanged;
        #endregion

        #region ==================== Properties ====================
        /// <summary>
        /// Communication handle value acquisition of device.
        /// </summary>
        long ConnectionHandle { get; set; }

        /// <summary>
        /// Get target axis number.
        /// </summary>
        int TargetControllerId { get; set; }

        /// <summary>
        /// IsUSB-BP
        /// </summary>
        bool IsUsbBP { get; set; }
        #endregion

        #region ==================== Methods ====================
        /// <summary>
        /// This Method sends command to the device.
        /// </summary>
        /// <param name="command">Sending command value. CommandBase class.</param>
        /// <returns>When sending and receiving is successful, return true. When it is unsuccessful, returns false.</returns>
        bool SendCommand(CommandBase command);

        /// <summary>Get motor error sends commands to the device. In comparison with the usual SendCommand, you can get error code correctly because of a timing, in case of error motor.</summary>
        /// <param name="command">Sending command value. CommandBase class.</param>
        /// <returns>When sending and receiving is successful, return true. When it is unsuccessful, returns false.</returns>
        bool SendCommandForGetMotorError(CommandBase command);

        /// <summary>
        /// This Method is connection to the device.
        /// </summary>
        /// <returns>When connection is success, return TRUE. When connection is failed, return FALSE.</returns>
        bool Connect();

        /// <summary>
        /// This Method is DisConnection to the device.
        /// </summary>
        /// <returns>When disconnection is success, return TRUE. When disconnection is failed, return FALSE.</returns>
        bool DisConnect();
        #endregion
    }
}
