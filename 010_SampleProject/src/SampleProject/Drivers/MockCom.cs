/*
 * Simulates the device link without hardware, answering each command from a mock device looked up
 * in MockManager by product and serial number. SendCommand is the core path: it blocks some
 * commands in USB BP mode and gives a timeout when the mock device is absent or offline. Otherwise
 * it builds and logs the outgoing bytes, asks the command for a dummy reply, and feeds that reply
 * back into the command. Connect and DisConnect keep no state.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Drivers.PANATERM7;
using CyleVik;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Drivers.WELVAREX7;

namespace SampleProject.Drivers
{
    public class MockCom : ICom
    {
        #region constructor

        public MockCom(string productNo, string serialNo)
        {
            this.ProductNo = productNo;
            this.SerialNo = serialNo;
        }

        #endregion

        #region ICom interface

        public event Action<object, int> ConnectionChanged;

        public string ProductNo { get; private set; }
        public string SerialNo { get; private set; }
        public long ConnectionHandle { get; set; }

        public int TargetControllerId { get; set; } = 0x7fffffff;

        public bool IsUsbBP { get; set; } = false;

        /// <summary>
        /// ドライバパラメータ DPのMockデフォルト値
        /// </summary>
        public static void SetMockDebugParameterValue(Model.Device.ServoAmp amp, List<Model.ParameterSettings.Parameter> parameters)
        {
            // Parameters whose Id is not in the list are left untouched; only matching entries get
            // their value overwritten.
            var dp1 = parameters.FirstOrDefault(p => p.Id == 34055000);
            if (dp1 != null) { dp1.Value = 0x00800000; }//直結デューティーモード固定
            var dp2 = parameters.FirstOrDefault(p => p.Id == 34056000);
            if (dp2 != null) { dp2.Value = 1; }//トルク制御固定
            var dp3 = parameters.FirstOrDefault(p => p.Id == 16051000);
            if (dp3 != null) { dp3.Value = 6000; }//6000固定
        }

        /// <summary>
        /// Always reports success without touching a device; whether the device is reachable is
        /// only checked when SendCommand looks it up.
        /// </summary>
        public bool Connect()
        {
            return true;
        }

        public bool DisConnect()
        {
            return true;
        }

        public bool SendCommand(CommandBase command)
        {
            // In USB BP mode, commands rejected by UsbBPCommandHelper end here with result
            // Another, before any device lookup.
            if (IsUsbBP == true && !UsbBPCommandHelper.CanSendUsbBPCommand(command))
            {
                P7Log.Print(P7LogTypes.Communication, $"isSendUsbBPCommand is false command:{command.GetType().Name}", 1);
                command.Result = Enums.CommandResultTypes.Another;
                return false;
            }

            var device = MockManager.Instance.GetMockDevice(ProductNo, SerialNo);
            // A missing or offline mock device is reported as Timeout, as a silent real device
            // would be.
            if (device is null || device.IsOnline == false)
            {
                command.Result = Enums.CommandResultTypes.Timeout;
                return false;
            }

            //コマンド生成
            var dataSection = command.GetDataSection();
            // The assembled buffer is only logged; the reply below is not derived from it.
            var buffer = command.CreateCommandbuffer();
            if (dataSection != null)
            {
                buffer = buffer.Concat(dataSection).ToArray();
            }

            P7ComLog.Print(
                $"mockNo.{SerialNo} / Product:{ProductNo}",
                ComBounds.SEND,
                buffer,
                0,
                buffer.Length);

            // A null reply counts as success with no data handed back to the command.
            var reply = command.DummyResponse(ProductNo, SerialNo);
            if (reply != null)
            {
                // The last reply byte is the error code, and bit 7 marks an error: 0x85 & 128
                // gives 128, so ErrorResponse; 0x05 & 128 gives 0, so normal.
                command.ErrorResultCode = reply[reply.Length - 1];

                if ((command.ErrorResultCode & 128) == 128)
                {
                    command.Result = Enums.CommandResultTypes.ErrorResponse;
                    P7Log.Print(P7LogTypes.Communication, $"SendComamnd Error ErrorCode[{command.ErrorResultCode}]", 1);

                    P7ComLog.Print(
                        $"mockNo.{SerialNo} / Product:{ProductNo}",
                        ComBounds.RECV,
                        reply,
                        0,
                        reply.Length, true);
                }
                else
                {
                    P7ComLog.Print(
                        $"mockNo.{SerialNo} / Product:{ProductNo}",
                        ComBounds.RECV,
                        reply,
                        0,
                        reply.Length);
                }

                // Strips the header and hands the rest to the command: a 10-byte reply with
                // HeaderSize 6 yields 4 bytes. The reply must be at least HeaderSize bytes long.
                var result = new byte[reply.Length - command.HeaderSize];
                System.Buffer.BlockCopy(reply, (int)command.HeaderSize, result, 0, result.Length);

                // A failed parse overrides the result to ErrorResponse; otherwise OkResponse is
                // set only when bit 7 is clear, so an error flagged above is kept.
                if (command.SetDataSection(result) == false)
                {
                    command.Result = Enums.CommandResultTypes.ErrorResponse;
                }
                else if ((command.ErrorResultCode & 128) != 128)
                {
                    command.Result = Enums.CommandResultTypes.OkResponse;
                }
            }
            else
            {
                command.Result = Enums.CommandResultTypes.OkResponse;
            }

            // True means a reply was simulated, even one with ErrorResponse; false is returned
            // only for the USB BP block or an unreachable device.
            return true;
        }

        /// <summary>
        /// The mock handles motor-error queries exactly like any other command.
        /// </summary>
        public bool SendCommandForGetMotorError(CommandBase command)
        {
            return SendCommand(command);
        }
        #endregion

        
        /// <summary>
        /// Raises ConnectionChanged with this instance as sender and 0 as the value.
        /// </summary>
        private void OnConnectionChanged()
        {
            if (ConnectionChanged != null)
                ConnectionChanged(this, 0);
        }

    }
}
