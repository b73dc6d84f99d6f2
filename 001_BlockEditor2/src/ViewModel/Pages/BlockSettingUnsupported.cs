/*
 * Page view model for a block with no editor. It exposes a fixed message text and a delete
 * command, and it forwards the delete request to DeleteUnsupported subscribers instead of deleting
 * anything itself. UpdateBlockItem only stores the selected item, and parameter changes are
 * ignored.
 */
using BlockEditor2.Common;
using BlockEditor2.Model;
using BlockEditor2.ViewModel.Pages;
using System;
using System.Linq.Expressions;
using System.Xml.Serialization;

namespace BlockEditor2.ViewModel.Pages {
    /// <summary>
    /// 未対応ブロック
    /// </summary>
    public class BlockSettingUnsupported : PageVMBase {
        /// <summary>
        /// ブロック削除
        /// </summary>
        public event Action DeleteUnsupported = null;

        private BlockItem currentItem;

        public BlockSettingUnsupported() {
            DeleteCommand = new DelegateCommand(DeleteCommandExec);
        }
        /// <summary>
        /// 削除ボタンコマンド
        /// </summary>
        public DelegateCommand DeleteCommand { get; private set; }
        /// <summary>
        /// 未対応メッセージ文言
        /// </summary>
        public string UnsupportedText {
            get {
                return Properties.Resources.Unsupported;
            }
        }
        /// <summary>
        /// 削除ボタンコマンド実行メソッド
        /// </summary>
        public void DeleteCommandExec() {
            // The null-conditional call makes the command do nothing when no handler is
            // subscribed.
            DeleteUnsupported?.Invoke();
        }

        public override void ParameterChanged() {

        }

        public void UpdateBlockItem(BlockItem selected) {
            currentItem = selected;
        }
    }
}
