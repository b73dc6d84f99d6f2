/*
 * Holds encoder data read through the A6 command set. Update clears the four read values, gets a
 * connection from the supplied factory and sends one encoder-info read command. On success it
 * copies the command's fields and looks up a resolution in the encoder table by matching each
 * row's Code to EncoderId. Resolution and IsHaveData are derived from the stored values, and
 * SetResolutionNum lets callers set the resolution directly.
 */
using System;
using System.Linq;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;


namespace SampleProject.Model.DeviceInformation.EncoderInfo
{
    public class A6EncoderInfo : IEncoderInfo
    {
        private readonly Func<ICom> getCom = null;

        public A6EncoderInfo(Func<ICom> getComFunc)
        {
            this.getCom = getComFunc;
        }

        public int EncoderId { get; set; } = 0;
        public int Status { get; set; } = 0;
        public int SingleTurn { get; set; } = 0;
        public int MultiTurn { get; set; } = 0;
        public int ResolutionNum { get; set; } = 0;

        public string Resolution => this.ResolutionNum != 0 ? this.ResolutionNum.ToString() : "---";
        public bool IsHaveData => this.EncoderId != 0 || this.Status != 0 || this.SingleTurn != 0 || this.MultiTurn != 0;

        public void Update()
        {
            // ResolutionNum is not cleared here. When the connection is missing or the command
            // fails, it keeps its last value while the other four read back as zero.
            this.EncoderId = 0;
            this.Status = 0;
            this.SingleTurn = 0;
            this.MultiTurn = 0;
            if (this.getCom == null) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, "getCom is null"); return; }

            ICom com = this.getCom.Invoke();
            if (com == null) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, "com is null"); return; }

            ComReadEncoderInfo command = new ComReadEncoderInfo();
            bool result = com.SendCommand(command);

            if (com != null && result)
            {
                this.EncoderId = command.EncoderId;
                this.Status = command.Status;
                this.SingleTurn = command.SingleTurn;
                this.MultiTurn = command.MultiTurn;

                var encoder = PanatermManager.Instance.GetEncoderDB()
                                             .FirstOrDefault(v => v.Code == this.EncoderId);
                // If no table row has a matching Code, the value is 0, which Resolution shows as
                // "---".
                this.ResolutionNum = encoder != null ? encoder.SingleTurn : 0;
            }
        }

        public void SetResolutionNum(int resolutionNum)
        {
            this.ResolutionNum = resolutionNum;
        }
    }
}
