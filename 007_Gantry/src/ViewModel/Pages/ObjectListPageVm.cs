/*
 * Builds the object difference page's rows once, at construction, from GantryManager's object
 * dictionary. It keeps only comparable objects whose two values differ, sorted by main number and
 * then sub number.
 */
using Gantry.Model;
using System.Collections.ObjectModel;
using System.Linq;

namespace Gantry.ViewModel.Pages
{
    /// <summary>
    /// オブジェクト差分画面ページVM
    /// </summary>
    public class ObjectListPageVm : PageVMBase
    {
        public ObjectListPageVm()
        {
            // Numbers render as uppercase hex with an h suffix, so main 0x1A becomes "001Ah" and
            // sub 1 becomes "01h"; a null or empty unit shows "-".
            this.DifferentObjects = new ObservableCollection<object>(
                /// リストの作成
                from pair in GantryManager.Instance.Objects.ObjectsDic
                let obj = pair.Value
                let config = obj.Config
                where config.ShouldCompare && obj.Values[0] != obj.Values[1]   //自動比較対象かつ不一致のデータのみをピックアップ
                orderby config.ObjectMainNo, config.ObjectSubNo //オブジェクト番号、オブジェクトサブ番号順にソート
                select new { ObjMainNo = $"{config.ObjectMainNo:X04}h", ObjSubNo = $"{config.ObjectSubNo:X02}h", config.ObjectName, Unit = string.IsNullOrEmpty(config.Unit) ? "-" : config.Unit, Axis1 = obj.Axis1DisplayValue, Axis2 = obj.Axis2DisplayValue });

        }
        /// <summary>
        /// オブジェクト一覧
        /// </summary>
        public ObservableCollection<object> DifferentObjects { get; }

        /// <summary>
        /// 表示内容変更時処理（表示先 → VMの通知受け取り）
        /// </summary>
        public override void ParameterChanged()
        {
            // Does not rebuild DifferentObjects; the rows stay as captured in the constructor.
            this.RaiseAllPropertyChanged();
        }
    }
}
