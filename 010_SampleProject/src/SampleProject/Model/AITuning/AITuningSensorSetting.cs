/*
 * Holds the analog displacement sensor's distance and voltage ranges and converts a settling width
 * between volts and LSB counts. The scale k is the voltage span divided by the distance span, and
 * the settling width is divided by 1000 before k is applied. DistanceMax must differ from
 * DistanceMin, otherwise k is infinite.
 */
using System.Runtime.Serialization;

namespace SampleProject.Model.AITuning
{
	[DataContract]
	public class AITuningSensorSetting
	{
		[DataMember]
		public double DistanceMax { get; set; } = 1.0;

		[DataMember]
		public double DistanceMin { get; set; } = -1.0;

		[DataMember]
		public double VoltageMax { get; set; } = 10.5;

		[DataMember]
		public double VoltageMin { get; set; } = 0;

		public const double VoltageToLsb = 2666.6;

		[DataMember]
		public double SettlingWidth { get; set; } = 50.0;

		/// <summary>
		/// With the defaults, k = 10.5 / 2 = 5.25, so 50 → 0.05 × 5.25 = 0.2625 V → × 2666.6 ≈
		/// 699.98 → 700.
		/// </summary>
		public int SettlingWidthLSB => CalcSettlingWidthLSB(DistanceMax, DistanceMin, VoltageMax, VoltageMin, SettlingWidth);

		public double SettlingWidthV
		{
			get
			{
				// Truncates rather than rounds to three decimals: 0.2625 → 262 → 0.262. The
				// division by float gives the result only float precision.
				return ((int)(CalcSettlingWidthV(DistanceMax, DistanceMin, VoltageMax, VoltageMin, SettlingWidth) * 1000)) / (float)1000;
			}
		}

		public static int CalcSettlingWidthLSB(double distanceMax, double distanceMin, double voltageMax, double voltageMin, double settlingWidth)
		{
			var k = (voltageMax - voltageMin) / (distanceMax - distanceMin);
			return (int)System.Math.Round((settlingWidth / 1000) * k * VoltageToLsb);
		}

		public static double CalcSettlingWidthV(double distanceMax, double distanceMin, double voltageMax, double voltageMin, double settlingWidth)
		{
			var k = (voltageMax - voltageMin) / (distanceMax - distanceMin);
			// Multiplies in decimal so the product keeps decimal digits exactly; an infinite k
			// makes ToDecimal throw OverflowException.
			return System.Convert.ToDouble(System.Convert.ToDecimal(settlingWidth / 1000) * System.Convert.ToDecimal(k));
		}

		/// <summary>
		/// Inverse of the LSB scaling, e.g. 700 → about 0.2625 V.
		/// </summary>
		public static double CalcAnalogInputLSBToVoltage(double lsbValue)
		{
			return lsbValue / VoltageToLsb;
		}
	}
}
