/*
 * Turns a product entity into display-ready strings and groups those products under a series. The
 * entity constructor copies fields, takes the short series name from the display name, and drops a
 * trailing "A" from the maximum motor current; the view and sort properties then derive their
 * values from that stored string.
 */
using System;
using System.Collections.ObjectModel;

using SampleProject.Model.Entity.AmpConnect;

namespace SampleProject.ViewModel.AmpConnect
{
    /// <summary>
    /// 제품 정보 ViewModel
    /// </summary>
    public class AmpProductInfo
    {
        public AmpProductInfo()
        {

        }
        public AmpProductInfo(ProductInfoEntity entity)
        {
            Alias = entity.Alias;
            AmpSeriesViewName = entity.Series;
            ProductCode = entity.ProductNumber;
            AcVolt = entity.AcVolt;
            RegResistance = entity.RegResistance;
            // Only text before a first space at index 1 or later is kept, e.g. "VRA70 X" gives
            // "VRA70"; with no space, AmpSeriesName stays null.
            int idx = AmpSeriesViewName.IndexOf(' ');
            if (idx > 0)
            {
                AmpSeriesName = AmpSeriesViewName.Substring(0, idx);
            }

            // 마지막 글자가 A 면 삭제
            MotorAmMax = entity.MotorAmMax.EndsWith("A", StringComparison.Ordinal) ? entity.MotorAmMax.Substring(0, entity.MotorAmMax.Length - 1) : entity.MotorAmMax;
        }

        public string Alias { get; set; }   // 제품 명칭(example: VRA70VA22-AA40/BA10)
        public string AmpSeriesViewName { get; set; } // 시리즈(드라이버) 명
        public string ProductCode { get; set; }
        public string AcVolt { get; set; }
        public string RegResistance { get; set; }
        public string MotorAmMax { get; set; }       // example: 14.2
        public string MotorAmMaxView
        {
            get
            {
                // Only the exact string "0" is shown blank; "0.0" is displayed as is.
                if ( MotorAmMax=="0")
                {
                    return string.Empty;
                }
                return MotorAmMax;
            }
        }

        public double MotorAmMaxForSort
        {
            get
            {
                // Unparsable text sorts as 0, together with real zeros; parsing uses the current
                // culture.
                if (!double.TryParse(MotorAmMax, out var amax))
                {
                    return 0;
                }
                return amax;
            }
        }
        public string AmpSeriesName { get; set; }   // 시리즈 명 (예: VRA70)
    }

    /// <summary>
    /// 시리즈 정보(드라이버 모델 정보)
    /// </summary>
    public class AmpSeriesInfo
    {
        public string Alias { get; set; }
        public string AmpSeriesViewName { get; set; }
        /// <summary>
        /// Starts empty so products can be added without a null check.
        /// </summary>
        public ObservableCollection<AmpProductInfo> AmpProductInfoList { get; set; } = new ObservableCollection<AmpProductInfo>();


    }
}
