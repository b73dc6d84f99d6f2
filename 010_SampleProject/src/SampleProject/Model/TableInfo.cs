using System.Collections.Generic;

namespace SampleProject.Model
{
    /// <summary>
    /// テーブル情報
    /// </summary>
    public class TableInfo
    {
        /// <summary>
        /// テーブルのカラムの数
        /// </summary>
        public int ColumnCount { get; set; }

        /// <summary>
        /// テーブルのカラム名リスト
        /// </summary>
        public List<string> ColumnNames { get; set; } = new List<string>();

        /// <summary>
        /// テーブルのカラム型リスト
        /// </summary>
        public List<string> ColumnTypes { get; set; } = new List<string>();
    }
}
