/*
 * Describes one parameter: its address as group and number, its name, and either selectable labels
 * with their stored values or a numeric range.
 */
using BlockEditor2.Common;
using System.Collections.Generic;

namespace BlockEditor2.Model
{
    /// <summary>パラメータが持つ特性を管理するクラス</summary>
    public class ParametersConfig
    {
        /// <summary>DB群番号</summary>
        public int Assort { get; set; }

        /// <summary>DB番号</summary>
        public int No { get; set; }

        /// <summary>パラメータの名称</summary>
        public string Name { get; set; }

        /// <summary>パラメータの型</summary>
        public ValueTypes ParameterType { get; set; }

        /// <summary>列挙型の場合は選択項目</summary>
        public List<string> ParameterSelectionItems { get; set; } = new List<string>();

        /// <summary>列挙型の場合は選択項目の実際のパラメータ</summary>
        public List<int> ParameterSelectionItemsValue { get; set; } = new List<int>();

        /// <summary>数値型の場合の値の最大値</summary>
        public long NumericMax { get; set; }

        /// <summary>数値型の場合の値の最小値</summary>
        public long NumericMin { get; set; }

        /// <summary>
        /// Selection and SelectionList are aliases of ENUM, and Numeric is an alias of INT. Only
        /// two distinct values exist (0 and 1), so ToString of an aliased value may print any of
        /// its names.
        /// </summary>
        public enum ValueTypes : byte
        {
            ENUM,
            INT,
            Selection = ENUM,
            SelectionList = ENUM,
            Numeric = INT,
        }
    }
}
