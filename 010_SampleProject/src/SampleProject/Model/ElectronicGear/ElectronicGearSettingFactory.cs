/*
 * Chooses the electronic gear setting variant for a servo amp from its product number:
 * EtherCAT-type amps get the B-type calculator and all others the N-type one. GetType reports B, S
 * or N for the same amp. GetBitCount supplies the exponent for the B-type substitute value.
 */
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Types.Enums;

namespace SampleProject.Model.ElectronicGear
{
    public class ElectronicGearSettingFactory
    {
        public static IElectronicGearSetting Create(ServoAmp amp)
        {
            // Example: an A6 amp gives 1 << 23 = 8388608, and only the B-type constructor receives
            // it.
            int bitCount = 1 << GetBitCount(amp);

            // Ntype
            if (!SeriesInfo.Instance.IsEtherCATTypeServoAmp(amp?.ProductNo))
            {
                return new ElectronicGearNtypeSetting(amp.IsA6, amp.ProductNo, amp.VersionInfo);
            }

            // Btype
            return new ElectronicGearBtypeSetting(amp.IsA6, amp.ProductNo, amp.VersionInfo, bitCount);
        }

        /// <summary>
        /// 電子ギヤ設定形態を取得する
        /// </summary>
        public static ElectronicGearSettingType GetType(ServoAmp amp)
        {
            if (amp == null)
            {
                P7Log.Print(P7LogTypes.Exception, "amp is null");
                return ElectronicGearSettingType.N;
            }

            var isBType = SeriesInfo.Instance.IsEtherCATTypeServoAmp(amp.ProductNo);
            if (isBType)
            {
                return ElectronicGearSettingType.B;
            }

            // S is reported only for analog-type amps not already classified as B.
            var isSType = SeriesInfo.Instance.IsAnalogTypeServoAmp(amp.ProductNo);
            if (!isBType && isSType)
            {
                return ElectronicGearSettingType.S;
            }

            return ElectronicGearSettingType.N;
        }

        /// <summary>
        /// A null amp is logged and returns 27. Otherwise the checks run in order: A6 gives 23, the
        /// E7 family 20, the C7 family 23, and anything else the default 27.
        /// </summary>
        private static int GetBitCount(ServoAmp amp)
        {
            if (amp == null)
            {
                P7Log.Print(P7LogTypes.Exception, "amp is null");
                return 27;
            }

            if (amp.IsA6)
            {
                return 23;
            }

            if (SeriesInfo.Instance.IsFamilyE7(amp.ProductNo))
            {
                return 20;
            }
            
            if (SeriesInfo.Instance.IsFamilyC7(amp.ProductNo))
            {
                return 23;
            }

            return 27;
        }
    }
}
