/*
 * Drives linear-motor setup operations on the servo amplifier as a polled state machine. Each call
 * advances NowStatus by at most one exchange through ServoAmp.ExeLinearAutoSetup, so the caller
 * repeats the call until Success or Error. From None, the amplifier is polled until it reports
 * idle; then a fresh LinearAutoSetupData receives the operation's parameters and the state becomes
 * Waiting. Waiting and Execute then follow the amplifier's reported status. Success and Error are
 * terminal: the methods do nothing in them until NowStatus is set back to None.
 */
namespace MotorAutoSetup.Model
{
    public class LinearAutoSetup
    {
        /// <summary>
        /// Every exchange treats an error code of 128 or above, meaning any byte with its top bit
        /// set, as a failure.
        /// </summary>
        private const int BitError = 128;
        /// <summary>
        /// Replaced by a new instance whenever initialization sees the amplifier idle, so the
        /// properties below read whichever object is current.
        /// </summary>
        private LinearAutoSetupData linearAutoSetupData;

        public LinearAutoSetup()
        {
            linearAutoSetupData = new LinearAutoSetupData();
            NowStatus = Status.None;
            StopPulseError = false;
        }

        public enum Status
        {
            None,
            Initialize,
            Waiting,
            Execute,
            Success,
            Error
        }
        public Status NowStatus { get; set; }
        /// <summary>
        /// StopPulseError is cleared only by the constructor, and MechanicalEndError is never
        /// cleared in this class. Once set, both stay set across later runs on the same instance.
        /// </summary>
        public bool StopPulseError { get; set; }
        public bool MechanicalEndError { get; set; }
        public byte SendMode
        {
            get { return (byte)linearAutoSetupData.SendMode; }
        }
        public byte RecvErrorCode
        {
            get { return linearAutoSetupData.ErrCode; }
        }
        public byte RecvInformation
        {
            get { return linearAutoSetupData.InfomationData; }
        }
        public int GetQvoltage()
        {
            return linearAutoSetupData.GetQvoltage();
        }
        /// <summary>
        /// One step per call. The first call resets the data and tries initialization. If the
        /// amplifier is not yet idle, the state stays Initialize and the next call retries; after
        /// that, calls only exchange the loaded data.
        /// </summary>
        public void TwoPhaseLock(LinearAutoSetupParameter linearAutoSetupParameter)
        {
            switch (NowStatus)
            {
                case Status.None:
                    //通信データクラスの初期化
                    linearAutoSetupData.SetInitial();
                    NowStatus = Status.Initialize;
                    NowStatus = InitLinearAutoSetup();
                    // Parameters are loaded only after Waiting is reached, because initialization
                    // has just replaced linearAutoSetupData with a new object. Loading them
                    // earlier would put them on the discarded one.
                    if (NowStatus == Status.Waiting)
                    {
                        //送信パラメータ初期化
                        linearAutoSetupData.SetTwoPhaseLock(linearAutoSetupParameter);
                    }
                    break;
                case Status.Initialize:
                    NowStatus = InitLinearAutoSetup();
                    if (NowStatus == Status.Waiting)
                    {
                        //送信パラメータ初期化
                        linearAutoSetupData.SetTwoPhaseLock(linearAutoSetupParameter);
                    }
                    break;
                case Status.Waiting:
                case Status.Execute:
                    NowStatus = RunLinearAutoSetup();
                    // The error is classified from the last received info, even when Error came
                    // from a failed exchange or an error code. Stop-pulse cases set StopPulseError
                    // and mechanical-end cases set MechanicalEndError; any other value leaves both
                    // flags as they were.
                    if (NowStatus == Status.Error)
                    {
                        switch (linearAutoSetupData.GetTwoPhaseLockInfo())
                        {
                            case LinearAutoSetupData.TwoPhaseLockInfo.StopNinety:
                            case LinearAutoSetupData.TwoPhaseLockInfo.StopZero:
                            case LinearAutoSetupData.TwoPhaseLockInfo.StopScaleDirection:
                            case LinearAutoSetupData.TwoPhaseLockInfo.StopStartPosition:
                                StopPulseError = true;
                                break;
                            // リニアスケール無しモードでのZパルス無しのエラー判定を追加
                            case LinearAutoSetupData.TwoPhaseLockInfo.MechanicalEndZero:
                            case LinearAutoSetupData.TwoPhaseLockInfo.MechanicalEndOpenControl:
                                MechanicalEndError = true;
                                break;
                            default:
                                break;
                        }
                    }
                    break;
                default:
                    break;
            }
        }
        /// <summary>
        /// Same step pattern as TwoPhaseLock, with the scale-direction parameters. On error, only
        /// the stop-pulse cases raise a flag.
        /// </summary>
        public void ScaleDirection(LinearAutoSetupParameter linearAutoSetupParameter)
        {
            switch (NowStatus)
            {
                case Status.None:
                    //通信データクラスの初期化
                    linearAutoSetupData.SetInitial();
                    NowStatus = Status.Initialize;
                    NowStatus = InitLinearAutoSetup();
                    if (NowStatus == Status.Waiting)
                    {
                        //送信パラメータ初期化
                        linearAutoSetupData.SetScaleDirection(linearAutoSetupParameter);
                    }
                    break;
                case Status.Initialize:
                    NowStatus = InitLinearAutoSetup();
                    if (NowStatus == Status.Waiting)
                    {
                        //送信パラメータ初期化
                        linearAutoSetupData.SetScaleDirection(linearAutoSetupParameter);
                    }
                    break;
                case Status.Waiting:
                case Status.Execute:
                    NowStatus = RunLinearAutoSetup();
                    if (NowStatus == Status.Error)
                    {
                        switch (linearAutoSetupData.GetScaleDirectionInfo())
                        {
                            case LinearAutoSetupData.ScaleDirectionInfo.StopNinety:
                            case LinearAutoSetupData.ScaleDirectionInfo.StopZero:
                            case LinearAutoSetupData.ScaleDirectionInfo.StopScaleDirection:
                            case LinearAutoSetupData.ScaleDirectionInfo.StopStartPosition:
                                StopPulseError = true;
                                break;
                            default:
                                break;
                        }
                    }
                    break;
                default:
                    break;
            }
        }
        /// <summary>
        /// Same step pattern with no error classification. GetQvoltage reads its value from the
        /// current data object.
        /// </summary>
        public void DetectQvoltage(LinearAutoSetupParameter linearAutoSetupParameter)
        {
            switch (NowStatus)
            {
                case Status.None:
                    //通信データクラスの初期化
                    linearAutoSetupData.SetInitial();
                    NowStatus = Status.Initialize;
                    NowStatus = InitLinearAutoSetup();
                    if (NowStatus == Status.Waiting)
                    {
                        //送信パラメータ初期化
                        linearAutoSetupData.SetDetectQvoltage(linearAutoSetupParameter);
                    }
                    break;
                case Status.Initialize:
                    NowStatus = InitLinearAutoSetup();
                    if (NowStatus == Status.Waiting)
                    {
                        //送信パラメータ初期化
                        linearAutoSetupData.SetDetectQvoltage(linearAutoSetupParameter);
                    }
                    break;
                case Status.Waiting:
                case Status.Execute:
                    NowStatus = RunLinearAutoSetup();
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Identical to DetectQvoltage except for the parameter loader.
        /// </summary>
        public void DetectQvoltageVCM(LinearAutoSetupParameter linearAutoSetupParameter)
        {
            switch (NowStatus)
            {
                case Status.None:
                    //通信データクラスの初期化
                    linearAutoSetupData.SetInitial();
                    NowStatus = Status.Initialize;
                    NowStatus = InitLinearAutoSetup();
                    if (NowStatus == Status.Waiting)
                    {
                        //送信パラメータ初期化
                        linearAutoSetupData.SetDetectQvoltageVCM(linearAutoSetupParameter);
                    }
                    break;
                case Status.Initialize:
                    NowStatus = InitLinearAutoSetup();
                    if (NowStatus == Status.Waiting)
                    {
                        //送信パラメータ初期化
                        linearAutoSetupData.SetDetectQvoltageVCM(linearAutoSetupParameter);
                    }
                    break;
                case Status.Waiting:
                case Status.Execute:
                    NowStatus = RunLinearAutoSetup();
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Ends once initialization reaches Waiting, turning it straight into Success without
        /// loading any operation parameters. In Waiting, Execute, Success or Error it makes no
        /// exchange and returns NowStatus unchanged.
        /// </summary>
        public Status StopLinearAutoSetup()
        {
            switch (NowStatus)
            {
                case Status.None:
                    //通信データクラスの初期化
                    linearAutoSetupData.SetInitial();
                    NowStatus = Status.Initialize;
                    NowStatus = InitLinearAutoSetup();
                    if (NowStatus == Status.Waiting)
                    {
                        NowStatus = Status.Success;
                    }
                    break;
                case Status.Initialize:
                    NowStatus = InitLinearAutoSetup();
                    if (NowStatus == Status.Waiting)
                    {
                        NowStatus = Status.Success;
                    }
                    break;
                default:
                    break;
            }
            return NowStatus;
        }
        /// <summary>
        /// One-shot check outside the state machine: resets the data object, makes one exchange,
        /// and returns true only if the exchange succeeds and the error code is below 128.
        /// NowStatus is not touched, but the reset clears the shared data object used by any run in
        /// progress.
        /// </summary>
        public bool AmpCheckLinearAutoSetup()
        {
            linearAutoSetupData.SetInitial();

            if (!MotorAutoSetupManager.Instance.ServoAmp.ExeLinearAutoSetup(linearAutoSetupData))
            {
                return false;
            }
            if (RecvErrorCode >= BitError)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Maps the amplifier's status onto NowStatus. In Waiting, an amplifier status of None or
        /// any unlisted value keeps Waiting. In Execute, a None reply becomes Error, so a return to
        /// None after execution was seen ends the run; other unlisted values keep Execute.
        /// </summary>
        private Status RunLinearAutoSetup()
        {
            if (!MotorAutoSetupManager.Instance.ServoAmp.ExeLinearAutoSetup(linearAutoSetupData))
            {
                NowStatus = Status.Error;
            }
            else if (RecvErrorCode >= BitError)
            {
                NowStatus = Status.Error;
            }
            else
            {
                switch (NowStatus)
                {
                    case Status.Waiting:
                        switch (linearAutoSetupData.GetStatus())
                        {
                            case LinearAutoSetupData.Status.Execute:
                                NowStatus = Status.Execute;
                                break;
                            case LinearAutoSetupData.Status.Success:
                                NowStatus = Status.Success;
                                break;
                            case LinearAutoSetupData.Status.Error:
                                NowStatus = Status.Error;
                                break;
                            default:
                                break;
                        }
                        break;
                    default:
                        switch (linearAutoSetupData.GetStatus())
                        {
                            case LinearAutoSetupData.Status.None:
                            case LinearAutoSetupData.Status.Error:
                                NowStatus = Status.Error;
                                break;
                            case LinearAutoSetupData.Status.Success:
                                NowStatus = Status.Success;
                                break;
                            default:
                                break;
                        }
                        break;
                }
            }
            return NowStatus;
        }
        /// <summary>
        /// Succeeds only when the amplifier reports None: the data object is then replaced with a
        /// new default instance and Waiting is returned. Any other reported status returns
        /// Initialize, so the caller retries on its next call. A failed exchange or an error code
        /// of 128 or more gives Error.
        /// </summary>
        private Status InitLinearAutoSetup()
        {
            if (!MotorAutoSetupManager.Instance.ServoAmp.ExeLinearAutoSetup(linearAutoSetupData))
            {
                NowStatus = Status.Error;
            }
            else if (RecvErrorCode >= BitError)
            {
                NowStatus = Status.Error;
            }
            else
            {
                switch(linearAutoSetupData.GetStatus())
                {
                    case LinearAutoSetupData.Status.None:
                        linearAutoSetupData = new LinearAutoSetupData();
                        NowStatus = Status.Waiting;
                        break;
                    default:
                        NowStatus = Status.Initialize;
                        break;
                }
            }
            return NowStatus;
        }
    }
}
