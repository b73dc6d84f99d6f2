/*
 * Decides whether two parameters on the compare screen can share one row. Assrotment, No, Name and
 * unit must all match, and the object indices must be equal, or either one must be the
 * FontIcon.Minus marker.
 */
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;

namespace SampleProject.Utility
{
    /// <summary>
    /// パラメータ比較画面の行の判定
    /// </summary>
    public static class ParameterCompareUtility
    {
        /// <summary>
        /// 2つのパラメータが比較画面で同じ1行に表示できるか。
        /// クラス・番号・名前・単位が同じで、オブジェクトインデックスが同じか片方にない(-)場合
        /// </summary>
        /// <returns>同じ行にできる場合true</returns>
        public static bool IsViewSameLine(ViewParameterInfo info1, WaveGraphicData.LightParameter param1, ViewParameterInfo info2, WaveGraphicData.LightParameter param2)
        {
            // Unit comes from the LightParameter arguments and the rest from ViewParameterInfo.
            // Example: an index of 2 against Minus shares a row, but 2 against 3 does not.
            return info1.Assrotment == info2.Assrotment
                && info1.No == info2.No
                && info1.Name == info2.Name
                && param1.Unit == param2.Unit
                && (info1.ObjectIndex == info2.ObjectIndex || info1.ObjectIndex == FontIcon.Minus || info2.ObjectIndex == FontIcon.Minus);
        }
    }
}
