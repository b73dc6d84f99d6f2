/*
 * Finds A7 servo amplifiers attached over USB by asking WMI for every Win32_PnPEntity and keeping
 * those whose PNPDeviceID contains one of the IDs in A7DeviceIds. For each match it takes the port
 * name from the device's Caption. It wraps that port in SerialOptions, then in an A7SerialCom, and
 * finally in an A7ServoAmp tagged as USB. Nothing is opened or sent; the caller receives
 * unconnected amplifier objects.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Management;
using System.Text.RegularExpressions;
using SampleProject.Model.AmpConnect;
using SampleProject.Model.Device;
using SampleProject.Types.Enums;

namespace SampleProject.Drivers
{
    public class DeviceManagerSearch
    {
        /// <summary>
        /// デバイスIDの一つ目の情報を持つ列挙型の要素
        /// </summary>
        private const byte A7BProductID1 = 0x2;

        /// <summary>
        /// デバイスIDの二つ目の情報を持つ列挙型の要素
        /// </summary>
        private const byte A7BProductID2 = 0x2;

        /// <summary>
        /// デバイスIDの三つ目の情報を持つ列挙型の要素
        /// </summary>
        private const byte A7BProductID3 = 0x0;

        /// <summary>
        /// A7デバイスIDリスト
        /// </summary>
        private static readonly List<string> A7DeviceIds = new List<string>
        {
            /* A7の製品ID */
            $@"VID_04DA&PID_3F01",
        };

        /// <summary>
        /// A6のデバイスクラスID
        /// </summary>
        private const string A6DeviceClassId = "Class_FF&SubClass_00";

        /// <summary>
        /// Returns an empty list when no entity matches. A matching device whose Caption has no
        /// parenthesised text is skipped silently, so the result can be shorter than the number of
        /// matching IDs.
        /// </summary>
        public IList<A7ServoAmp> GetDevices()
        {
            IList<A7ServoAmp> state = new List<A7ServoAmp>();

            using (var managementClass = new ManagementClass("Win32_PnPEntity"))
            {
                foreach (var device in managementClass.GetInstances())
                {
                    var deviceId = (string)device.GetPropertyValue("PNPDeviceID");

                    if (A7DeviceIds.Any(id => deviceId.Contains(id)))
                    {
                        var caption = (string)device.GetPropertyValue("Caption");
                        // The lazy group captures the shortest text inside the first pair of
                        // parentheses. For a caption such as "USB Serial Device (COM3)", group 1
                        // of the first match is "COM3", which becomes the serial port name.
                        var regex = new Regex(@"\((.*?)\)");
                        var matchPort = regex.Matches(caption);
                        if (matchPort.Count > 0)
                        {
                            var port = matchPort[0].Groups[1].Value;
                            var parts = deviceId.Split('\\')[1].Split('&');
                            var options = new SerialOptions()
                            {
                                Port = port,
                            };
                            var comm = new A7SerialCom(options);
                            // Each matching device gets its own SerialOptions and A7SerialCom
                            // instance, so no communication object is shared between the returned
                            // amplifiers.
                            var dm = new A7ServoAmp(comm)
                            {
                                ProtocolType = ProtocolTypes.Usb,
                            };
                            state.Add(dm);
                        }
                    }
                }
            }

            return state;
        }
    }
}
