/*
 * Moves parameter values between the app's Parameter objects and BlockEditor's Params, keyed by
 * Assrotment and No. GetBlockEditorParameters narrows a parameter list to the Ids listed in the
 * block-parameter DB rows. The two update methods copy values in opposite directions and return
 * the object they updated.
 */
using BlockEditor2.Model;
using SampleProject.Model.Entity.BlockEditor;
using SampleProject.Model.ParameterSettings;
using Parameter = SampleProject.Model.ParameterSettings.Parameter;
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.Model.BlockEditor
{
    /// <summary>
    /// PANATERM7⇆BlockEditor ParamsのAdapter
    /// </summary>
    public class BlockEditorParamsAdapter
    {
        /// <summary>
        /// PANATERM7の表示パラメータからBlockEditorへの設定パラメータに変換する
        /// </summary>
        /// <param name="panaterm7Parameters">PANATERM7表示パラメータ</param>
        /// <param name="entities">BlockEditor設定パラメータ</param>
        /// <returns>BlockEditorの設定パラメータ</returns>
        static public List<Parameter> GetBlockEditorParameters(List<Parameter> panaterm7Parameters, List<BlockParamEntity> entities)
        {
            // Keeps the input order, and each kept parameter must match at least one entity's
            // ParameterId. Empty entities give an empty list.
            return panaterm7Parameters.Where(p =>
                entities.Any(e => p.Id == e.ParameterId)
            ).ToList();
        }

        /// <summary>
        /// PANATERM7の表示パラメータ情報を更新する
        /// </summary>
        static public List<Parameter> UpdatePanaterm7ParametersFromBlockEditor(List<Parameter> panaterm7Parameters, Params blockEditorParams)
        {
            panaterm7Parameters.ForEach(param =>
            {
                // Parameters that the editor's Params does not contain keep their current value.
                if (!blockEditorParams.ContainsParameter(param.Assrotment, param.No))
                {
                    return;
                }

                // The list passed in is updated in place, and that same list is returned.
                param.Value = blockEditorParams.GetValue(param.Assrotment, param.No);
            });

            return panaterm7Parameters;
        }

        /// <summary>
        /// BlockEditorの設定パラメータ情報を更新する
        /// </summary>
        /// <param name="blockEditorParams">BlockEditorの設定用パラメータ情報</param>
        /// <param name="panaterm7Parameters">PANATERM7の表示パラメータ情報</param>
        static public Params UpdateBlockEditorParamFromPanaterm7Parameters(Params blockEditorParams, List<Parameter> panaterm7Parameters)
        {
            panaterm7Parameters.ForEach(param =>
            {
                // Every parameter in the list is pushed with no filtering, its Value cast to int.
                // The caller decides which parameters to pass.
                blockEditorParams.SetValue(param.Assrotment, param.No, (int)param.Value);
            });

            return blockEditorParams;
        }
    }
}
