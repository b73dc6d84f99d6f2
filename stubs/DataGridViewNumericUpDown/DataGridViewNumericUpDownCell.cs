// Stand-in for DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell, whose library is
// not to be had here: a DataGridView cell that holds a decimal, shows it with its number of decimal
// places and edits it in a NumericUpDown bounded by Minimum, Maximum and stepped by Increment.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace DataGridViewNumericUpDownElements
{
    /// <summary>
    /// Unlike the published DataGridViewNumericUpDownCell, this stub has no ThousandsSeparator
    /// setting. The "F" format it uses never writes group separators, so a value such as 12345.5
    /// with one decimal place shows as "12345.5".
    /// </summary>
    public class DataGridViewNumericUpDownCell : DataGridViewTextBoxCell
    {
        public int DecimalPlaces { get; set; }
        public decimal Increment { get; set; } = 1m;
        public decimal Minimum { get; set; } = 0m;
        public decimal Maximum { get; set; } = 100m;

        public override Type EditType => typeof(DataGridViewNumericUpDownEditingControl);
        public override Type ValueType => typeof(decimal);
        public override object DefaultNewRowValue => Minimum;

        public override object Clone()
        {
            var cell = (DataGridViewNumericUpDownCell)base.Clone();
            cell.DecimalPlaces = DecimalPlaces;
            cell.Increment = Increment;
            cell.Minimum = Minimum;
            cell.Maximum = Maximum;
            return cell;
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            // The grid has already made the EditType control; the text-box base would put its own there.
            var control = (DataGridViewNumericUpDownEditingControl)DataGridView.EditingControl;
            control.DecimalPlaces = DecimalPlaces;
            control.Increment = Increment;
            control.Minimum = Minimum;
            control.Maximum = Maximum;
            control.Value = Math.Max(Minimum, Math.Min(Maximum, ToDecimal(GetValue(rowIndex))));
        }

        protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
        {
            if (value == null || value is DBNull) return string.Empty;
            try { return ToDecimal(value).ToString("F" + DecimalPlaces, CultureInfo.CurrentCulture); }
            catch (FormatException) { return value.ToString(); }
        }

        public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle, TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter)
        {
            return ToDecimal(formattedValue);
        }

        private static decimal ToDecimal(object value)
        {
            if (value == null || value is DBNull || (value is string s && s.Trim().Length == 0)) return 0m;
            return Convert.ToDecimal(value, CultureInfo.CurrentCulture);
        }
    }

    /// <summary>The NumericUpDown that edits a DataGridViewNumericUpDownCell.</summary>
    public class DataGridViewNumericUpDownEditingControl : NumericUpDown, IDataGridViewEditingControl
    {
        private bool m_Changed;

        public DataGridView EditingControlDataGridView { get; set; }
        public int EditingControlRowIndex { get; set; }
        public bool RepositionEditingControlOnValueChange => false;
        public Cursor EditingPanelCursor => Cursors.Default;

        public bool EditingControlValueChanged
        {
            get => m_Changed;
            set => m_Changed = value;
        }

        public object EditingControlFormattedValue
        {
            get => GetEditingControlFormattedValue(DataGridViewDataErrorContexts.Formatting);
            set => Value = Math.Max(Minimum, Math.Min(Maximum, Convert.ToDecimal(value, CultureInfo.CurrentCulture)));
        }

        public object GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
        {
            ValidateEditText();     // takes typed text into Value: Mono's grid reads it before the box loses focus
            return Value.ToString("F" + DecimalPlaces, CultureInfo.CurrentCulture);
        }

        public void ApplyCellStyleToEditingControl(DataGridViewCellStyle dataGridViewCellStyle)
        {
            Font = dataGridViewCellStyle.Font;
            ForeColor = dataGridViewCellStyle.ForeColor;
            BackColor = dataGridViewCellStyle.BackColor;
        }

        public bool EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right:
                case Keys.Home: case Keys.End: case Keys.Delete: case Keys.Back:
                    return true;
                default:
                    return !dataGridViewWantsInputKey;
            }
        }

        public void PrepareEditingControlForEdit(bool selectAll)
        {
            if (selectAll) Select(0, Text.Length);
        }

        protected override void OnValueChanged(EventArgs e)
        {
            base.OnValueChanged(e);
            m_Changed = true;
            EditingControlDataGridView?.NotifyCurrentCellDirty(true);
        }
    }
}
