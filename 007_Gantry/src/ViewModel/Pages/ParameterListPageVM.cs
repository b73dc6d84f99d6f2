/*
 * Builds the parameter difference page's rows once, at construction, from GantryManager's
 * parameter configs. It keeps only those whose axis 1 and axis 2 values differ, sorted by Assort
 * and then No.
 */
using Gantry.Model;
using System.Collections.ObjectModel;
using System.Linq;

namespace Gantry.ViewModel.Pages
{
    /// <summary>
    /// パラメータ差分画面ページVM
    /// </summary>
    public class ParameterListPageVm : PageVMBase
    {
        public ParameterListPageVm()
        {
            // Rows are anonymous objects, so the view binds to them by property name; a null or
            // empty unit is shown as "-".
            this.DifferentParameters = new ObservableCollection<object>(
                /// リストの作成
                from config in GantryManager.Instance.ParametersConfigs
                where config.Axis1Value != config.Axis2Value    //軸1と軸2間で値が異なるもののみ
                orderby config.Assort, config.No    //分類番号、番号順にソートする
                select new { Assort = config.Assort, No = config.No, config.Name, Unit = string.IsNullOrEmpty(config.Unit) ? "-" : config.Unit, Axis1 = config.Axis1Value, Axis2 = config.Axis2Value });

        }
        /// <summary>
        /// パラメータ変更一覧
        /// </summary>
        public ObservableCollection<object> DifferentParameters { get; }

        /// <summary>
        /// 表示内容変更時処理（表示先 → VMの通知受け取り）
        /// </summary>
        public override void ParameterChanged()
        {
            this.RaiseAllPropertyChanged();
        }
    }
}
