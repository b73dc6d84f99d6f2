/*
 * Gives one interface to a drive whatever the connection class behind it. Callers connect by USB
 * number or by a Device and read state through the properties. Reads and writes go through the
 * helper methods or through SendCommand with any A6CommandBase. The boolean methods report success
 * and return read results through out parameters.
 */
using System.Threading.Tasks;
using Minas6Tools.Common;
using Minas6Tools.Drivers.Commands;

namespace Minas6Tools.Drivers
{
    /// <summary>
    /// 通信インターフェース: one connection to one drive (A6Comm, A5B02Comm, MockComm).
    /// </summary>
    public interface IComm
    {
        bool IsConnected { get; }
        bool IsRunMode { get; }
        bool IsServoOn { get; }
        AlarmStateTypes AlarmState { get; }
        bool IsAtHome { get; }
        bool MagneticPolePosEs { get; }
        bool IsInteraxisCoordination { get; }
        double? Torque { get; }
        PolarityTypes? Polarity { get; }
        int? HomeOffset { get; }
        double GearRatio { get; }
        ulong GearRatioNumerator { get; }
        ulong GearRatioDenominator { get; }
        int PHASE { get; }
        int PDSState { get; }
        int EncResolution { get; }

        void GetGearRatio();
        /// <summary>
        /// Connect has two overloads: a bare USB number, or a Device, which carries UsbNo along
        /// with model and serial.
        /// </summary>
        ConnectResults Connect(int no);
        ConnectResults Connect(Device dev);
        bool DisConnect();
        /// <summary>
        /// SendCommand takes any A6CommandBase, so each Com class in Drivers.Commands can be sent
        /// through it directly.
        /// </summary>
        bool SendCommand(A6CommandBase command);
        bool SetObject(int assortment, int no, int value);
        bool GetObject(int assortment, int no, out int value);
        bool SetParameter(int assortment, int no, int value);
        bool GetParameter(int assortment, int no, out int value);
        bool GetAmpVersion(int main, int sub, out string version);
        bool GetMachineInfo(out string model, out string serial);
        bool GetAlarmValue(out int errorNo, out int warningNo);
        bool GetEncoderData(out int encoderID, out int encoderStatus, out int encoderSingleTurnData, out int encoderMultiTurnData);
        bool RunModeOn();
        bool RunModeOff();
        bool ReadGantryParameters(out GantryParameters param);
        bool WriteGantryAdjustmentDisable();
        bool WriteGantryParametersToRAM(GantryParameters param);
        bool WriteGantryParametersToEEPROM();
        bool WriteLaserGantryParametersToEEPROM();
        bool ReadGantryAxisControlParameter(int assort, int no, out int value);
        bool WriteGantryAxisControlParameter(int assort, int no, int value);
        /// <summary>
        /// ClearAlarm returns a Task, so callers await it rather than reading a bool directly.
        /// </summary>
        Task<bool> ClearAlarm();
        bool GetMotorType(out int value);
        bool GetControlMode(out int value);
    }
}
