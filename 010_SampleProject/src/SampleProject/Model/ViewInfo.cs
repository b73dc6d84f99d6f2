/*
 * Builds two lookup tables from database entity lists: view IDs mapped to runtime types, and
 * parameter category IDs mapped to the ParameterDisplayCategory enum. Both tables are filled once,
 * in the constructor, and are read-only from outside.
 */
using SampleProject.Model.Entity;
using SampleProject.Types.Enums;
using System;
using System.Collections.Generic;

namespace SampleProject.Model
{
    /// <summary>
    /// 画面およびパラメータ分類に関する情報を持ちます。
    /// </summary>
    public class ViewInfo
    {
        /// <summary>
        /// ビューID、ビュータイプのリストを取得します。
        /// </summary>
        public Dictionary<int, Type> ViewTypes { get; private set; } = new Dictionary<int, Type>();

        /// <summary>
        /// パラメータ分類ID、パラメータ表示分類のリストを取得します。
        /// </summary>
        public Dictionary<int, ParameterDisplayCategory> ParameterCategories { get; private set; } = new Dictionary<int, ParameterDisplayCategory>();

        /// <summary>
        /// ViewInfoクラスのインスタンスを初期化します。
        /// </summary>
        /// <param name="viewsEntities"></param>
        /// <param name="categoriesEntities"></param>
        public ViewInfo(List<ViewsEntity> viewsEntities, List<ParameterCategoriesEntity> categoriesEntities)
        {
            // Dictionary.Add throws ArgumentException on a repeated ViewId, so duplicate rows stop
            // construction.
            foreach (ViewsEntity viewEntity in viewsEntities)
            {
                // Type.GetType returns null when the ViewPath string names no loadable type, so a
                // stored value can be null.
                this.ViewTypes.Add(viewEntity.ViewId, Type.GetType(viewEntity.ViewPath));
            }

            // As with views, a repeated ParameterCategoryId makes Add throw.
            foreach (ParameterCategoriesEntity categoryEntity in categoriesEntities)
            {
                // The enum cast does not check its value: an ID with no matching
                // ParameterDisplayCategory member is still stored as that number.
                this.ParameterCategories.Add(categoryEntity.ParameterCategoryId, (ParameterDisplayCategory)categoryEntity.ParameterCategoryId);
            }
        }
    }
}
