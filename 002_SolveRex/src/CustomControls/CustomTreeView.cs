/*
 * Records which tree nodes are expanded and which one is selected, and reapplies that state later
 * by matching ICustomTreeItem keys. SaveTreeState walks the generated TreeViewItem containers from
 * the root items down through expanded branches and records their data items. LoadTreeState must
 * run after a save; it walks the containers of the current ItemsSource, selecting and expanding
 * those whose Key matches a recorded item. Child collections are found by reflecting on the
 * ItemsSource binding path of the HierarchicalDataTemplate used as ItemTemplate. Because matching
 * is by Key, the state carries over to new item objects that keep the same keys.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using SolveRex.Utilities.Helpers;
using System.Windows.Controls.Primitives;
using SolriroCommon.Logs;

namespace SolveRex.CustomControls
{
    /// <summary>
    /// ItemsSourceにICustomTreeItemを実装したクラスのコレクションを設定してください。<para/>
    /// 表示前、表示後にSaveTreeState()とLoadTreeState()を呼ぶことで展開状態と選択項目を復元します。
    /// </summary>
    public class CustomTreeView: TreeView
    {
        /// <summary>
        /// Data items of every expanded container reached by the last save; null until
        /// SaveTreeState has run, which LoadTreeState checks.
        /// </summary>
        private List<ICustomTreeItem> expandedTreeItems;
        /// <summary>
        /// Selected item from a save; a save that finds no selected container leaves the earlier
        /// value in place.
        /// </summary>
        private ICustomTreeItem selectedTreeItem;

        /// <summary>
        /// ItemsSourceにバインドしたTreeState情報を保存するメソッド
        /// </summary>
        /// <exception cref="System.InvalidOperationException">ItemsSourceがNULLの状態で、この処理は実行できません。</exception>
        /// <exception cref="System.InvalidOperationException">ItemsSourceには{0}を実装したクラスのコレクションを設定する必要があります。</exception>
        public void SaveTreeState()
        {
            if (this.ItemsSource == null)
            {
                throw new InvalidOperationException("ItemsSourceがNULLの状態で、この処理は実行できません。");
            }

            // A new list on each save, so expansions recorded by an earlier save are dropped.
            expandedTreeItems = new List<ICustomTreeItem>();

            foreach (var i in this.ItemsSource)
            {
                if (!(i is ICustomTreeItem))
                {
                    throw new InvalidOperationException(
                        string.Format("ItemsSourceには{0}を実装したクラスのコレクションを設定する必要があります。", typeof(ICustomTreeItem).Name));
                }

                // ContainerFromItem returns null for an item whose container has not been
                // generated, and Save skips a null container.
                var tvItem = this.ItemContainerGenerator.ContainerFromItem(i) as TreeViewItem;

                Save(tvItem);
            }
        }

        /// <summary>
        /// 保存したTreeStateを復元するメソッド
        /// </summary>
        /// <exception cref="System.InvalidOperationException">SaveExpansionState()を呼び出す前にこの処理は実行できません。</exception>
        /// <exception cref="System.InvalidOperationException">ItemsSourceには{0}を実装したクラスのコレクションを設定する必要があります。</exception>
        public void LoadTreeState()
        {
            if (expandedTreeItems == null)
            {
                throw new InvalidOperationException("SaveExpansionState()を呼び出す前にこの処理は実行できません。");
            }

            foreach (ICustomTreeItem i in this.ItemsSource)
            {
                if (i == null)
                {
                    throw new InvalidOperationException(
                        string.Format("ItemsSourceには{0}を実装したクラスのコレクションを設定する必要があります。", typeof(ICustomTreeItem).Name));
                }

                var tvItem = this.ItemContainerGenerator.ContainerFromItem(i) as TreeViewItem;

                Load(tvItem);
            }
        }

        /// <summary>
        /// 指定した項目までの上位階層を順にリストで返すメソッド。
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="tvItem"></param>
        /// <returns></returns>
        public List<T> GetHierarchy<T>(TreeViewItem tvItem)
        {
            // In a data-bound tree the container's Header holds its data item, so T must match the
            // item type or this throws.
            if (!(tvItem.Header is T))
            {
                throw new InvalidOperationException("ItemsSourceに設定されているクラスと異なります。");
            }

            List<T> hierarchyL = new List<T>();

            T t = (T)tvItem.Header;

            DependencyObject parent = tvItem;

            if (parent != null)
            {
                // Looks up an enclosing TreeViewItem and recurses on it, so ancestors come first;
                // for a tree A > B > C, calling this on C's container gives [A, B, C].
                TreeViewItem tviParent = TreeHelper.FindVisualParent<TreeViewItem>(parent);

                if (tviParent != null)
                {
                    List<T> parentL = GetHierarchy<T>(tviParent);

                    hierarchyL.AddRange(parentL);
                }
            }

            hierarchyL.Add(t);

            return hierarchyL;
        }

        private void Save(TreeViewItem tvItem)
        {
            if (tvItem != null)
            {
                // 展開中なら保存
                if (tvItem.IsExpanded)
                {
                    expandedTreeItems.Add(tvItem.DataContext as ICustomTreeItem);

                    var child = GetHierarchicalProperty(tvItem);
                    // Returning here also skips the selection check below, so an expanded node
                    // whose children cannot be resolved is never recorded as selected.
                    if (child == null) { return; }

                    foreach (var item in child)
                    {
                        // Child containers come from the parent container's own generator, not the
                        // tree's.
                        var childTvItem = tvItem.ItemContainerGenerator.ContainerFromItem(item) as TreeViewItem;
                        Save(childTvItem);
                    }
                }

                // 選択中だったら保存
                if (tvItem.IsSelected)
                {
                    selectedTreeItem = tvItem.DataContext as ICustomTreeItem;
                }
            }
        }

        private void Load(TreeViewItem tvItem)
        {
            if (tvItem != null)
            {
                // Selection is matched by Key rather than by reference; the cast expects every
                // container's DataContext to implement ICustomTreeItem.
                if (selectedTreeItem != null && selectedTreeItem.Key == ((ICustomTreeItem)tvItem.DataContext).Key)
                {
                    tvItem.IsSelected = true;
                }

                // A node whose Key is not in the saved list stops the walk, so its descendants are
                // neither expanded nor selected.
                if (expandedTreeItems.Exists(w => w.Key == ((ICustomTreeItem)tvItem.DataContext).Key))
                {
                    tvItem.IsExpanded = true;
                }
                else
                {
                    return;
                }

                // 展開しきれていない部分（ここから再帰呼び出し）
                var child = GetHierarchicalProperty(tvItem);
                if (child == null) { return; }

                foreach (var item in child)
                {
                    // コンテナが生成済みでなければ、生成完了後に読み込む
                    if (tvItem.ItemContainerGenerator.Status == GeneratorStatus.ContainersGenerated)
                    {
                        var childTvItem = tvItem.ItemContainerGenerator.ContainerFromItem(item) as TreeViewItem;
                        Load(childTvItem);
                    }
                    else
                    {
                        // One handler per child item. Declaring it before assigning it lets the
                        // lambda detach itself, and it ignores status changes until
                        // ContainersGenerated.
                        EventHandler handler = null;
                        handler = (sender, e) =>
                        {
                            if (tvItem.ItemContainerGenerator.Status == GeneratorStatus.ContainersGenerated)
                            {
                                tvItem.ItemContainerGenerator.StatusChanged -= handler;
                                var childTvItem = tvItem.ItemContainerGenerator.ContainerFromItem(item) as TreeViewItem;
                                Load(childTvItem);
                            }
                        };
                        tvItem.ItemContainerGenerator.StatusChanged += handler;
                    }
                }
            }
        }

        private IEnumerable GetHierarchicalProperty(TreeViewItem tvItem)
        {
            // Children are found only when ItemTemplate is a HierarchicalDataTemplate whose
            // ItemsSource is a Binding; otherwise null is returned and callers treat the node as
            // having no children.
            HierarchicalDataTemplate dataTemplate = this.ItemTemplate as HierarchicalDataTemplate;
            if (dataTemplate == null)
            {
                return null;
            }

            Binding binding = dataTemplate.ItemsSource as Binding;

            if (binding == null)
            {
                return null;
            }

            Type type = tvItem.DataContext.GetType();

            // Path.Path is used as one property name on the item's runtime type; a binding path of
            // Children reads item.Children.
            PropertyInfo prop = type.GetProperty(binding.Path.Path);

            // A property value that is not IEnumerable gives null, which callers treat like no
            // children.
            var child = prop.GetValue(tvItem.DataContext, null) as IEnumerable;

            return child;
        }
    }
}
