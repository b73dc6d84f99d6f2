/*
 * Builds a block-editor parameter configuration from a parameter setting and its block entity. A
 * parameter with more than one selection item becomes a selection list, and each item's value is
 * taken from its leading number. Any other parameter becomes numeric, with its limits taken from
 * the entity.
 */
using System.Linq;
using System.Text.RegularExpressions;
using BlockEditor2.Model;
using SampleProject.Model.Entity.BlockEditor;
using SampleProject.Model.ParameterSettings;
using Parameter = SampleProject.Model.ParameterSettings.Parameter;
using SampleProject.Utility;

namespace SampleProject.Model.BlockEditor
{
    public class BlockEditorParametersConfigAdapter
    {
        public static ParametersConfig Convert(Parameter p, BlockParamEntity e)
        {
            // If either input is null, the method returns null instead of a config, so callers
            // must check for it.
            if(p == null || e == null)
            {
                return null;
            }

            var conigp = new ParametersConfig();
            conigp.Name = p.Name;
            conigp.Assort = p.Assrotment;
            conigp.No = p.No;
            // A parameter with exactly one selection item, or none, is treated as numeric rather
            // than as a list.
            if (p.SelectItems.Count() > 1)
            {
                conigp.ParameterType = ParametersConfig.ValueTypes.SelectionList;
                conigp.ParameterSelectionItems = p.SelectItems.ToList();
                conigp.ParameterSelectionItemsValue = p.SelectItems.Select(item =>
                {
                    // Reads the digits before the first colon, so "3:On" gives 3. An item without
                    // that prefix gets 0, which means several items can end up with the same
                    // value.
                    var m = Regex.Match(item, @"^(\d+):");
                    if (!m.Success) return 0;
                    return int.Parse(m.Groups[1].Value);
                }).ToList();
            }
            else
            {
                conigp.ParameterType = ParametersConfig.ValueTypes.Numeric;
                conigp.NumericMax = (long)e.Max;
                conigp.NumericMin = (long)e.Min;
            }

            return conigp;
        }
    
    }
}
