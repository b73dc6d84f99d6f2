/*
 * Creates block-editor pin configurations in two ways. The first uses a monitored pin and its
 * signal and sets the mask to that pin's logical signal bit. The second uses a pin parameter,
 * whose low byte chooses both the signal and the contact text. The second way returns null when no
 * signal matches that byte.
 */
using System.Collections.Generic;
using System.Linq;
using BlockEditor2.Model;
using SampleProject.Model.IOSetting;
using SampleProject.Model.Monitor;
using SampleProject.Model.ParameterSettings;
using Parameter = SampleProject.Model.ParameterSettings.Parameter;
using SampleProject.Utility;
using System;

namespace SampleProject.Model.BlockEditor
{
    public static class BlockEditorPinsConfigAdapter
    {
        public static PinsConfig Convert(MonitorPinInfo monitorPin, PinSignalInfo signal)
        {
            return new PinsConfig()
            {
                Symbol = signal.SignalName,
                Name = signal.SignalCode,
                Mask = (uint)Math.Pow(2, monitorPin.Command33LogicalSignalBit),
                Type = signal.IsInput ? PinsConfig.PinTypes.Input : PinsConfig.PinTypes.Output,

            };
        }
        public static PinsConfig Convert(PinParamInfo pin, List<PinSignalInfo> signals , List<Parameter> parameters)
        {
            // When no parameter has the pin's id, or its value is null, the value is 0.
            var paramVal = (parameters.FirstOrDefault(p => p.Id == pin.ParamId)?.Value ?? 0);

            // Only the low byte is used, so 0x1A3 gives 0xA3.
            var pinSettingPositionVal = paramVal & 0xff;

            // When bit 7 of that byte is clear, the A-contact text is used; when it is set, the
            // B-contact text is used. For example, 0xA3 has bit 7 set, so it gets B.
            var isNormalClose = (pinSettingPositionVal & 0x80) == 0x00;  // 0接常開  1接常閉
            var normalCloseSignalText = isNormalClose ?
                Properties.Resources.AContact : Properties.Resources.BContact; //A接点 B接点

            // The whole byte, including bit 7, is compared against both ValueA and ValueB of each
            // signal, and the first signal that matches either value is used.
            var targetSignal = signals.FirstOrDefault(s => s.ValueA == pinSettingPositionVal || s.ValueB == pinSettingPositionVal);

            if(targetSignal == null)  // 決められたパラメータでなければ追加しない
            {
                return null;
            }

            // Mask stays 0 for pins built this way. Name and Symbol also take the opposite signal
            // fields from those the other overload uses.
            return new PinsConfig()
            {
                Mask = 0,
                Name = targetSignal.SignalName,
                Symbol = targetSignal.SignalCode + "_" + normalCloseSignalText,
                Type = pin.IsInput ? PinsConfig.PinTypes.Input : PinsConfig.PinTypes.Output
            };
        }
    }
}
