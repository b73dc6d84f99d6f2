/*
 * Converts between a motor-type byte and the product id text written to files. Defined
 * Motor.MotorType values map to their enum names and back, a byte with no member is written as its
 * decimal digits, and unknown text reads back as Basic.
 */
using System;
using SampleProject.Model.Device;

namespace SampleProject.Utility
{
    /// <summary>
    /// ファイルに書くモータのプロダクトIDとモータ種別の換算（プロダクトIDはモータ種別の名前）
    /// </summary>
    public static class MotorProductIdConverter
    {
        /// <summary>モータ種別の値からプロダクトIDを作る</summary>
        public static string GetMotorProductId(byte motorType)
        {
            return Enum.IsDefined(typeof(Motor.MotorType), (int)motorType) ? ((Motor.MotorType)motorType).ToString() : motorType.ToString();
        }

        /// <summary>プロダクトIDからモータ種別を得る（分からなければ標準）</summary>
        public static Motor.MotorType GetMotorTypeValue(string motorProductId)
        {
            // Enum.TryParse also accepts numeric text and can yield a value with no member, so
            // IsDefined is what sends such ids, including digit ids written by GetMotorProductId,
            // to Basic.
            if (Enum.TryParse(motorProductId, out Motor.MotorType type) && Enum.IsDefined(typeof(Motor.MotorType), type))
            {
                return type;
            }

            return Motor.MotorType.Basic;
        }
    }
}
