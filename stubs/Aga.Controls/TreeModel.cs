/*
 * Stand-in for the Aga.Controls tree-grid model: TreeModel holds the top Node list, every Node its
 * own children and a Tag. A change anywhere under the model is reported to the TreeViewAdv that
 * shows it, so that it repaints.
 */
using System;
using System.Collections.ObjectModel;

namespace Aga.Controls.Tree
{
    public class Node
    {
        internal Node Parent;
        internal TreeModel Model;

        /// <summary>
        /// The library's Node also has a Node(string text) constructor and a Text property; this
        /// stub has neither.
        /// </summary>
        public Node()
        {
            Nodes = new NodeCollection(this);
        }

        public Collection<Node> Nodes { get; }

        public object Tag { get; set; }

        private void NotifyChanged()
        {
            for (Node node = this; node != null; node = node.Parent)
                if (node.Model != null) node.Model.OnChanged();
        }

        private class NodeCollection : Collection<Node>
        {
            private readonly Node owner;

            public NodeCollection(Node owner)
            {
                this.owner = owner;
            }

            protected override void InsertItem(int index, Node item)
            {
                item.Parent = owner;
                base.InsertItem(index, item);
                owner.NotifyChanged();
            }

            protected override void SetItem(int index, Node item)
            {
                item.Parent = owner;
                base.SetItem(index, item);
                owner.NotifyChanged();
            }

            protected override void RemoveItem(int index)
            {
                this[index].Parent = null;
                base.RemoveItem(index);
                owner.NotifyChanged();
            }

            protected override void ClearItems()
            {
                foreach (Node node in this) node.Parent = null;
                base.ClearItems();
                owner.NotifyChanged();
            }
        }
    }

    public class TreeModel
    {
        internal readonly Node Root = new Node();

        public TreeModel()
        {
            Root.Model = this;
        }

        public Collection<Node> Nodes => Root.Nodes;

        /// <summary>
        /// The library's TreeModel reports changes through public NodesChanged, NodesInserted,
        /// NodesRemoved and StructureChanged events. This stub has only this internal event, raised
        /// for every kind of change.
        /// </summary>
        internal event EventHandler Changed;

        internal void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
    }

    /// <summary>A shown row: the model node in Tag, its expand state, and rows for its children.</summary>
    public class TreeNodeAdv
    {
        private readonly TreeViewAdv tree;
        private Collection<TreeNodeAdv> children = new Collection<TreeNodeAdv>();

        internal TreeNodeAdv(TreeViewAdv tree, TreeNodeAdv parent, Node node)
        {
            this.tree = tree;
            Parent = parent;
            Tag = node;
            Level = parent == null ? -1 : parent.Level + 1;
        }

        public TreeNodeAdv Parent { get; }

        public object Tag { get; }

        public bool IsExpanded { get; set; }

        internal int Level { get; }

        /// <summary>Follows the model node's children, keeping the rows (and their expand state) that stay.</summary>
        public ReadOnlyCollection<TreeNodeAdv> Children
        {
            get
            {
                Node node = (Node)Tag;
                Collection<TreeNodeAdv> rows = new Collection<TreeNodeAdv>();
                if (node != null)
                    foreach (Node child in node.Nodes)
                    {
                        TreeNodeAdv row = null;
                        foreach (TreeNodeAdv old in children)
                            if (old.Tag == child) row = old;
                        rows.Add(row ?? new TreeNodeAdv(tree, this, child));
                    }
                children = rows;
                return new ReadOnlyCollection<TreeNodeAdv>(rows);
            }
        }

        public void Expand()
        {
            IsExpanded = true;
            tree.Invalidate();
        }
    }

    public class TreeColumn
    {
        public TreeColumn(string header, int width)
        {
            Header = header;
            Width = width;
        }

        public string Header { get; set; }

        public int Width { get; set; }
    }

    public enum GridLineStyle
    {
        None = 0,
        Horizontal = 1,
        Vertical = 2,
        HorizontalAndVertical = 3
    }
}
