/*
 * Chooses the editing DataTemplate for each parameter cell of a DataGrid. The cell's displayed
 * column position, minus a count of fixed leading columns, indexes the row item's Parameters. When
 * IsObjectParameters is set, rows are EtherCATObjectDataGridRowItem and the choice follows the
 * ObjectDataType string, with a separate mapping when IsHexObjectDisp is on. Otherwise rows are
 * ParameterDataGridRowItem and the choice follows InputType. The template properties and flags are
 * plain settable properties read on every call, so they need to be assigned before the grid asks
 * for templates.
 */
using SampleProject.Types.Enums;
using SampleProject.ViewModel.ParameterSettings;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.ParameterSettings
{
    // DataGridCellにセットするDataTemplateを切り替える
    public class ParameterDataGridCellEditTemplateSelector : DataTemplateSelector
    {
        /// <summary>
        /// Number of leading grid columns that hold no parameter; these are subtracted to turn a
        /// column position into a Parameters index, e.g. fixColumnCount 2 and DisplayIndex 5 give
        /// index 3.
        /// </summary>
        private int fixColumnCount;
        public ParameterDataGridCellEditTemplateSelector(int fixColumnCount)
        {
            this.fixColumnCount = fixColumnCount;
        }

        public DataTemplate NumericTemplate { get; set; }
        public DataTemplate EnumTemplate { get; set; }
        public DataTemplate BoolTemplate { get; set; }
        public DataTemplate TextTemplate { get; set; }
        public DataTemplate DoubleTemplate { get; set; }
        public DataTemplate NullTemplate { get; set; }
        public DataTemplate I8Template { get; set; }
        public DataTemplate I16Template { get; set; }
        public DataTemplate I32Template { get; set; }
        public DataTemplate I64Template { get; set; }
        public DataTemplate U8Template { get; set; }
        public DataTemplate U16Template { get; set; }
        public DataTemplate U32Template { get; set; }
        public DataTemplate U64Template { get; set; }

        public bool UseDoubleTemplate { get; set; }
        public bool IsObjectParameters { get; set; }
        public bool IsHexObjectDisp { get; set; }

        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            // Assumes the container is a ContentPresenter whose Parent is a DataGridCell, or the
            // casts throw. DisplayIndex is the column's current on-screen position, so a reordered
            // column maps to a different Parameters entry.
            int i = ((System.Windows.Controls.DataGridCell)((ContentPresenter)container).Parent).Column.DisplayIndex - this.fixColumnCount;

            if (this.IsObjectParameters)
            {
                EtherCATObjectDataGridRowItem rowItem = item as EtherCATObjectDataGridRowItem;
                // A row of another type, or an empty slot at this index, gets NullTemplate instead
                // of an editor.
                if (rowItem == null || rowItem.Parameters[i] == null)
                {
                    return NullTemplate;
                }
                else
                {
                    // 通常
                    DataTemplate tmpNumericTemplate = NumericTemplate;
                    // 16進表示はint
                    if (IsHexObjectDisp)
                    {
                        // In hex display the template follows the integer width and sign, "OS"
                        // shares I32Template, and any other type string falls back to
                        // NumericTemplate.
                        switch (rowItem.Parameters[i].ObjectDataType)
                        {
                            case "I8":
                                return I8Template;
                            case "I16":
                                return I16Template;
                            case "I32":
                                return I32Template;
                            case "I64":
                                return I64Template;
                            case "U8":
                                return U8Template;
                            case "U16":
                                return U16Template;
                            case "U32":
                                return U32Template;
                            case "U64":
                                return U64Template;
                            case "OS":
                                return I32Template;
                            default:
                                return tmpNumericTemplate;
                        }
                    }
                    else
                    {
                        // Outside hex display only "VS" (text) and "BOOL" get their own editors;
                        // every other type string uses NumericTemplate.
                        switch (rowItem.Parameters[i].ObjectDataType)
                        {
                            case "VS":
                                return TextTemplate;
                            case "BOOL":
                                return BoolTemplate;
                            default:
                                return tmpNumericTemplate;
                        }
                    }
                }
            }
            // Reached only when IsObjectParameters is false, because the object branch returns on
            // every path.
            ParameterDataGridRowItem item_ = item as ParameterDataGridRowItem;
            if (item_ == null || item_.Parameters[i] == null)
            {
                return NullTemplate;
            }

            DataTemplate numericTemplate = NumericTemplate;
            DataTemplate doubleTemplate = NumericTemplate;
            // 倍精度数値入力対応
            if (UseDoubleTemplate)
            {
                doubleTemplate = DoubleTemplate;
            }
            else
            {
                doubleTemplate = NumericTemplate;
            }

            switch (item_.Parameters[i].InputType)
            {
                case InputTypes.ENUM:
                    return EnumTemplate;
                case InputTypes.BOOL:
                    return BoolTemplate;
                // 文字列追加
                case InputTypes.STRING:
                    return TextTemplate;
                case InputTypes.INT:
                    return numericTemplate;
                case InputTypes.DOUBLE:
                    return doubleTemplate;
                // Any InputTypes value not listed above also edits with NumericTemplate.
                default:
                    return numericTemplate;
            }
        }
    }
}
