/*
 * Abstract base for block detail pages; subclasses must implement ParameterChanged. Its static
 * GetParam1 to GetParam4 return a fixed string whatever the item. Statics are not virtual, so a
 * subclass's same-named statics apply only when called through that subclass type.
 */
using BlockEditor2.Model;
using SolveRex.ViewModel;
using System.Linq.Expressions;
using System.Windows;

namespace BlockEditor2.ViewModel.Pages {
    /// <summary>
    /// ブロック詳細基底
    /// </summary>
    public abstract class PageVMBase : ViewModelBase {
        /// <summary>
        /// 外部パラメータ変更通知
        /// </summary>
        public abstract void ParameterChanged();

        public static string GetParam1(BlockItem item) {
            return "暫定:string.Empty";
        }
        public static string GetParam2(BlockItem item) {
            return "暫定:string.Empty";
        }
        public static string GetParam3(BlockItem item) {
            return "暫定:string.Empty";
        }
        public static string GetParam4(BlockItem item) {
            return "暫定:string.Empty";
        }
    }

}
