/*
 * Represents one row of a parameter table. The constructors take one parameter ID, collect the
 * matching parameter from each column's list in column order, and hook each one's value-change
 * event. ValidTopParameter and IsDifferFlags are recomputed on every read from Parameters and
 * VisibleTopIndex, so they keep no state of their own. SetRowVisible applies the filters to the
 * top parameter and the columns. A value change refreshes the difference flags and then forwards
 * to the owner's callback.
 */
namespace SampleProject.ViewModel.ParameterSettings
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq;
    using SampleProject.Model.ParameterSettings;

    /// <summary>
    /// パラメータ表の1行：同じIDのパラメータを、列（アンプ・ファイルなど Headers の順）ごとに並べる。
    /// 列は Parameters[列番号] に結び付けられる。列にそのパラメータが無いときは null。
    /// </summary>
    public class ParameterDataGridRowItem : ViewModelBase
    {
        private bool isRowVisible = true;
        private bool isRowEnabled = true;
        private int visibleTopIndex;
        private bool isFavorite;

        /// <summary>変更通知を PropertyChanged の形で受け取る行（安全・FSoE の画面）</summary>
        /// <param name="param">行のパラメータ（IDで各列から探す）</param>
        /// <param name="datas">列の見出し → その列のパラメータ</param>
        /// <param name="parameterChanged">どれかの列の値が変わったとき（sender はそのパラメータ）</param>
        public ParameterDataGridRowItem(Parameter param, Dictionary<string, List<Parameter>> datas, PropertyChangedEventHandler parameterChanged)
            : this(param, datas)
        {
            // This runs after the private constructor has filled Parameters. The owner gets the
            // changed parameter as sender and an argument naming the Value property.
            this.Subscribe(p => parameterChanged?.Invoke(p, new PropertyChangedEventArgs(nameof(Parameter.Value))));
        }

        /// <summary>変更通知を sender だけで受け取る行（ユーザーパラメータの画面）</summary>
        public ParameterDataGridRowItem(Parameter param, Dictionary<string, List<Parameter>> datas, Action<object> parameterChanged)
            : this(param, datas)
        {
            this.Subscribe(p => parameterChanged?.Invoke(p));
        }

        /// <summary>
        /// Columns follow the key order of datas. Each column holds the first parameter with the
        /// same ID, or null when its list is null or lacks that ID; for example, keys "A" → [Id 5]
        /// and "B" → [] give Parameters = [Id 5, null].
        /// </summary>
        private ParameterDataGridRowItem(Parameter param, Dictionary<string, List<Parameter>> datas)
        {
            this.Id = param.Id;
            this.Headers = datas.Keys.ToList();
            this.Parameters = this.Headers.Select(h => datas[h]?.FirstOrDefault(p => p.Id == param.Id)).ToList();
        }

        /// <summary>パラメータID</summary>
        public int Id { get; }

        /// <summary>列の見出し</summary>
        public List<string> Headers { get; }

        /// <summary>列ごとのパラメータ（無い列は null）</summary>
        public List<Parameter> Parameters { get; }

        /// <summary>列ごとに、先頭の有効な列と値が違うか</summary>
        public List<bool> IsDifferFlags
        {
            // The list is built anew on each read. A null column gives false, and every column
            // gives false when there is no top parameter; the top column always compares equal to
            // itself. Values 10, a null column and 12, with the top at column 0, give [false,
            // false, true].
            get
            {
                var top = this.ValidTopParameter;
                return this.Parameters.Select(p => p != null && top != null && p.Value != top.Value).ToList();
            }
        }

        /// <summary>表示中の先頭列の番号</summary>
        public int VisibleTopIndex
        {
            get { return this.visibleTopIndex; }
            // ValidTopParameter depends on this index, so its change is raised as well.
            set { this.visibleTopIndex = value; this.OnPropertyChanged(() => this.VisibleTopIndex); this.OnPropertyChanged(() => this.ValidTopParameter); }
        }

        /// <summary>表示中の先頭列から数えて最初にある（null でない）パラメータ</summary>
        public Parameter ValidTopParameter
        {
            get
            {
                // The index is clamped to 0..Count. If no non-null column lies at or after it, the
                // first non-null column anywhere is used. With [null, P, null] and index 2, Skip
                // finds nothing and P is returned; an index of -3 starts at 0.
                var start = Math.Max(0, Math.Min(this.VisibleTopIndex, this.Parameters.Count));
                return this.Parameters.Skip(start).FirstOrDefault(p => p != null) ?? this.Parameters.FirstOrDefault(p => p != null);
            }
        }

        /// <summary>行を表示するか</summary>
        public bool IsRowVisible
        {
            get { return this.isRowVisible; }
            set { this.isRowVisible = value; this.OnPropertyChanged(() => this.IsRowVisible); }
        }

        /// <summary>お気に入りの行か</summary>
        public bool IsFavorite
        {
            get { return this.isFavorite; }
            set { this.isFavorite = value; this.OnPropertyChanged(() => this.IsFavorite); }
        }

        /// <summary>行を編集できるか</summary>
        public bool IsRowEnabled
        {
            get { return this.isRowEnabled; }
            set { this.isRowEnabled = value; this.OnPropertyChanged(() => this.IsRowEnabled); }
        }

        /// <summary>
        /// 絞り込みで行の表示を決める
        /// </summary>
        /// <param name="keyword">名前または「分類.番号」に含まれる語（null か空なら絞らない）</param>
        /// <param name="isEditedOnly">編集中の値がある行だけにするか</param>
        /// <param name="hideAssortmentList">表示しない分類</param>
        /// <param name="isDifferOnly">列の間で値が違う行だけにするか</param>
        public void SetRowVisible(string keyword, bool isEditedOnly, IEnumerable<int> hideAssortmentList, bool isDifferOnly)
        {
            var top = this.ValidTopParameter;
            if (top == null)
            {
                // A row with no parameter in any column is hidden, whatever the filters say.
                this.IsRowVisible = false;
                return;
            }

            var visible = hideAssortmentList == null || !hideAssortmentList.Contains(top.Assrotment);
            if (visible && !string.IsNullOrEmpty(keyword))
            {
                // The name is matched without regard to case. The code form pads No to two digits,
                // so Assrotment 3 and No 7 give "3.07", which is matched by an ordinal Contains.
                visible = (top.Name ?? string.Empty).IndexOf(keyword, StringComparison.OrdinalIgnoreCase) >= 0
                    || $"{top.Assrotment}.{top.No:00}".Contains(keyword);
            }

            // Each later filter runs only while the row is still visible, so the filters combine
            // as AND.
            if (visible && isEditedOnly)
            {
                visible = this.Parameters.Any(p => p?.EditedValue != null);
            }

            if (visible && isDifferOnly)
            {
                visible = this.IsDifferFlags.Any(f => f);
            }

            this.IsRowVisible = visible;
        }

        private void Subscribe(Action<Parameter> changed)
        {
            foreach (var p in this.Parameters.Where(p => p != null))
            {
                p.ParameterValueChangeEventHandler += x =>
                {
                    this.OnPropertyChanged(() => this.IsDifferFlags);
                    // The flags' change is raised before the owner's callback runs.
                    changed(x);
                };
            }
        }
    }
}
