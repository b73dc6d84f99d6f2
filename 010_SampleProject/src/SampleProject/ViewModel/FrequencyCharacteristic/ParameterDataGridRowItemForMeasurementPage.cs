/*
 * Row model for a measurement-page table that shows one parameter's name, classification, number
 * and unit with two LightParameter values side by side, and reports whether those two values
 * differ. Both constructors fill the same read-only properties; row visibility is the only state
 * that changes afterwards.
 */
using SolveRex.ViewModel;
using SampleProject.Model.WaveGraphic;
using System.Windows;

namespace SampleProject.ViewModel.FrequencyCharacteristic
{
    /// <summary>
    /// パラメータ変更画面の一覧表のアイテムdisplayrecord
    /// </summary>
    public class ParameterDataGridRowItemForMeasurementPage : ViewModelBase
    {
        /// <summary>
        /// The integer classification and number are turned into strings; ObjectIndex stays null
        /// with this constructor.
        /// </summary>
        public ParameterDataGridRowItemForMeasurementPage(string parameterName, int assortment, int no, string unit, WaveGraphicData.LightParameter first, WaveGraphicData.LightParameter second)
        {
            this.Name = parameterName;
            this.Assortment = assortment.ToString();
            this.No = no.ToString();
            this.Unit = unit;
            this.First = first;
            this.Second = second;
        }

        public ParameterDataGridRowItemForMeasurementPage(string parameterName, string assortment, string no, string objectIndex, string unit, WaveGraphicData.LightParameter first, WaveGraphicData.LightParameter second)
        {
            this.Name = parameterName;
            this.Assortment = assortment;
            this.No = no;
            this.ObjectIndex = objectIndex;
            this.Unit = unit;
            this.First = first;
            this.Second = second;
        }


        public string Name { get; }

        public string Assortment { get; }

        public string No { get; }

        public string ObjectIndex { get; }

        public string Unit { get; }

        public WaveGraphicData.LightParameter First { get; }

        public WaveGraphicData.LightParameter Second { get; }
        /// <summary>
        /// False whenever either side is dummy data or has an empty display text, so such rows
        /// never count as different; otherwise the two Value properties are compared with their
        /// type's != operator.
        /// </summary>
        public bool ExistDiff
        {
            get
            {
                // ダミータイプ
                if (this.First.IsDummyData == true || this.Second.IsDummyData == true)
                {
                    return false;
                }

                if (this.First.DisplayValue == string.Empty || this.Second.DisplayValue == string.Empty)
                {
                    return false;
                }

                return this.First.Value != this.Second.Value;
            }
        }

        /// <summary>
        /// Holds Visibility.Visible, the enum's zero value, until SetVisibility is called.
        /// </summary>
        private Visibility rowVisibility;

        public Visibility RowVisibility
        {
            get { return this.rowVisibility; }
        }

        /// <summary>
        /// Raises no property-change notification, so a bound view picks up the new value only when
        /// it reads RowVisibility again.
        /// </summary>
        public void SetVisibility(Visibility visibility)
        {
            this.rowVisibility = visibility;
        }
    }
}
