/*
 * One grid row holds the same-id parameter from each device column, or null, and a parallel list
 * of flags marking the columns whose value differs from the first non-null one.
 */
using System.Collections.Generic;
using System.Linq;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.ViewModel.ParameterSettings
{
    /// <summary>
    /// EtherCATオブジェクト設定表の1行(同じオブジェクトの列ごとのパラメータ)
    /// </summary>
    public class EtherCATObjectDataGridRowItem : ViewModelBase
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="parameters">列ごとのパラメータ(その列にないオブジェクトはnull)</param>
        public EtherCATObjectDataGridRowItem(List<Parameter> parameters)
        {
            this.Parameters = parameters;
            // Flags are computed once here; later value edits need an explicit UpdateDifferFlags
            // call.
            this.UpdateDifferFlags();
        }

        /// <summary>
        /// 列ごとのパラメータ
        /// </summary>
        public List<Parameter> Parameters { get; }

        /// <summary>
        /// 先頭のパラメータ(行の名前・番号の表示に使う)
        /// </summary>
        public Parameter TopParameter => this.Parameters.FirstOrDefault(x => x != null);

        /// <summary>
        /// パラメータの表示番号(先頭のパラメータのもの)
        /// </summary>
        public string ParameterDisplayCode => this.TopParameter?.ParameterDisplayCode;

        /// <summary>
        /// 列ごとに先頭の列と値が違うか
        /// </summary>
        public List<bool> IsDifferFlags { get; private set; } = new List<bool>();

        /// <summary>
        /// 先頭の列との違いを更新する
        /// </summary>
        public void UpdateDifferFlags()
        {
            var top = this.TopParameter;
            // A column is flagged only when both it and the reference exist and their values
            // differ, so null columns and the reference itself are false; for example, values A,
            // null, B with A≠B give false, false, true.
            this.IsDifferFlags = this.Parameters.Select(x => x != null && top != null && x.Value != top.Value).ToList();
            // A new list replaces the old one, so bindings need this notification to pick it up.
            this.OnPropertyChanged(() => this.IsDifferFlags);
        }
    }
}
