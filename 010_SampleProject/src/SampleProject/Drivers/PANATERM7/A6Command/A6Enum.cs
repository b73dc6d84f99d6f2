namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// Expansion 1 Function classification
    /// </summary>
    public enum Expansion1Classification
    {
        /// <summary>
        /// A7 command common
        /// </summary>
        NONE = -1,

        /// <summary>
        /// PC software parameter operation
        /// </summary>
        LOAD_DATA = 0x0001,

        /// <summary>
        /// General parameter
        /// </summary>
        GENERAL_PARAMETERS = 0x0002,

        /// <summary>
        /// During initializing EEPROM
        /// </summary>
        EEPROM_INIT_REGION_STATE = 0x0004,

        /// <summary>
        /// Accessing Modbus Data
        /// </summary>
        MODBUS_DATA = 0x0006,

        /// <summary>
        /// Waveform Graphic Function
        /// </summary>
        WAVEGRAPHIC_DATA = 0x0008,

        /// <summary>
        /// Deterioration diagnosis function 
        /// </summary>
        DETERIORATION_DIAGNOSIS = 0x0009,
    }

    /// <summary>
    /// Operated function No. classification
    /// </summary>
    public enum FuncNoClassification : byte
    {
        /// <summary>
        /// RTEX cycle average value
        /// </summary>
        RTEX_CYCLE_AVERAGE = 0x01,

        /// <summary>
        /// RTEX cycle max value
        /// </summary>
        RTEX_CYCLE_MAX = 0x02,

        /// <summary>
        /// RTEX cycle min value
        /// </summary>
        RTEX_CYCLE_MIN = 0x03,

        /// <summary>
        /// MechaFinishNotification command execute number for manufacture use
        /// </summary>
        MAKER_USED1 = 0x04,

        /// <summary>
        /// Delete inpodev file command execute number for manufacture use
        /// </summary>
        MAKER_USED2 = 0x05
    }

    /// <summary>
    /// Select main function classification of reading version information on sofware.
    /// </summary>
    public enum GetVersionAndRevisionSelectMain
    {
        /// <summary>
        /// CPU1 Main Version
        /// </summary>
        CPU1Main = 0x00,

        /// <summary>
        /// CPU1 Boot Version
        /// </summary>
        CPU1Boot = 0x01,

        /// <summary>
        /// CPU2 Main Version
        /// </summary>
        CPU2Main = 0x02,

        /// <summary>
        /// CPU2 Boot Version
        /// </summary>
        CPU2Boot = 0x03,

        /// <summary>
        /// FPGA Version
        /// </summary>
        FPGA = 0x04,

        /// <summary>
        /// CPU1 Common Version
        /// </summary>
        CPU1Common = 0x05,

        /// <summary>
        /// CPU2 Common Version
        /// </summary>
        CPU2Common = 0x06,

        /// <summary>
        /// Diag Version
        /// </summary>
        Diag = 0x07,

        /// <summary>
        /// Safety CPU1 Version
        /// </summary>
        SafetyCPU1 = 0x08,

        /// <summary>
        /// Safety CPU2 Version
        /// </summary>
        SafetyCPU2 = 0x09,

        /// <summary>
        /// Safety FPGA Version
        /// </summary>
        SafetyFPGA = 0x0A,

        /// <summary>
        /// Safety Boot Version
        /// </summary>
        SafetyBoot = 0x0B,
    }

    /// <summary>
    /// Select main function classification of reading version information on sofware for A7.
    /// </summary>
    public enum GetVersionAndRevisionSelectMainA7
    {
        /// <summary>
        /// CPU1 Boot Version
        /// </summary>
        CPU1Boot = 0x00,

        /// <summary>
        /// CPU1 Main Version
        /// </summary>
        CPU1Main = 0x01,

        /// <summary>
        /// F_Board=0000 Version
        /// </summary>
        FB000 = 0x02,

        /// <summary>
        /// F_Board=0200 Version
        /// </summary>
        FB200 = 0x03,

        /// <summary>
        /// F_Board=0201 Version
        /// </summary>
        FB201 = 0x04,

        /// <summary>
        /// F_Board=0202 Version
        /// </summary>
        FB202 = 0x05,

        /// <summary>
        /// F_Board=0203 Version
        /// </summary>
        FB203 = 0x06,

        /// <summary>
        /// F_Board=0204 Version
        /// </summary>
        FB204 = 0x07,

        /// <summary>
        /// F_Board=0205 Version
        /// </summary>
        FB205 = 0x08,

        /// <summary>
        /// F_Board=0300 Version
        /// </summary>
        FB300 = 0x09,

        /// <summary>
        /// F_Board=0301 Version
        /// </summary>
        FB301 = 0x0A,

        /// <summary>
        /// F_Board=0302 Version
        /// </summary>
        FB302 = 0x0B,

        /// <summary>
        /// F_Board=0303 Version
        /// </summary>
        FB303 = 0x0C,

        /// <summary>
        /// F_Board=0304 Version
        /// </summary>
        FB304 = 0x0D,

        /// <summary>
        /// F_Board=0305 Version
        /// </summary>
        FB305 = 0x0E,

        /// <summary>
        /// F_Board=0001 Version
        /// </summary>
        FB001 = 0x0F,

        /// <summary>
        /// F_Board=0002 Version
        /// </summary>
        FB002 = 0x10,

        /// <summary>
        /// F_Board=0003 Version
        /// </summary>
        FB003 = 0x11,

        /// <summary>
        /// F_Board=0100 Version
        /// </summary>
        FB100 = 0x12,

        /// <summary>
        /// F_Board=0101 Version
        /// </summary>
        FB101 = 0x13,

        /// <summary>
        /// F_Board=0400 Version
        /// </summary>
        FB400 = 0x14,

        /// <summary>
        /// CPU2 Main Version
        /// </summary>
        CPU2Main = 0x15,

        /// <summary>
        /// CPU2 Boot Version
        /// </summary>
        CPU2Boot = 0x16,

        /// <summary>
        /// FPGA Version
        /// </summary>
        FPGA = 0x17,

        /// <summary>
        /// CPU1 Boot2 Version
        /// </summary>
        CPU1Boot2 = 0x18,

        /// <summary>
        /// CPU2 Boot2 Version
        /// </summary>
        CPU2Boot2 = 0x19,
    }

    /// <summary>
    /// Reboot execution mode
    /// </summary>
    public enum RebootMode : byte
    {
        /// <summary>
        /// After executing IP switch, commpletion response before resetting
        /// </summary>
        Config = 0x00,

        /// <summary>
        /// Executing software reset between CPUs and FPGA
        /// </summary>
        SoftReset = 0x01,

        None = 0xFF
    }
}
