/*
 * Stand-in for the Aga.Controls node controls: each draws, in its column of a TreeViewAdv row, the
 * property named by DataPropertyName, read from the row's model node.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace Aga.Controls.Tree.NodeControls
{
    public class NodeControlValueEventArgs : EventArgs
    {
        public NodeControlValueEventArgs(TreeNodeAdv node)
        {
            Node = node;
        }

        public TreeNodeAdv Node { get; }

        public object Value { get; set; }
    }

    public abstract class NodeControl
    {
        public TreeColumn ParentColumn { get; set; }

        public int LeftMargin { get; set; }

        public string DataPropertyName { get; set; }

        public virtual object GetValue(TreeNodeAdv node)
        {
            if (node.Tag == null || string.IsNullOrEmpty(DataPropertyName)) return null;
            PropertyInfo property = node.Tag.GetType().GetProperty(DataPropertyName);
            return property?.GetValue(node.Tag, null);
        }

        /// <summary>Draws the node's value from the left of bounds and returns the width it took.</summary>
        internal abstract int Draw(Graphics graphics, TreeNodeAdv node, Rectangle bounds, Font font, Color color);
    }

    public class NodeIcon : NodeControl
    {
        public event EventHandler<NodeControlValueEventArgs> ValueNeeded;

        public override object GetValue(TreeNodeAdv node)
        {
            NodeControlValueEventArgs args = new NodeControlValueEventArgs(node) { Value = base.GetValue(node) };
            ValueNeeded?.Invoke(this, args);
            return args.Value;
        }

        internal override int Draw(Graphics graphics, TreeNodeAdv node, Rectangle bounds, Font font, Color color)
        {
            Image image = GetValue(node) as Image;
            if (image == null) return 0;
            graphics.DrawImage(image, bounds.X, bounds.Y + (bounds.Height - 16) / 2, 16, 16);
            return 16;
        }
    }

    public class NodeTextBox : NodeControl
    {
        /// <summary>
        /// EditEnabled is only stored here, and this stub has no in-place editing. The library's
        /// NodeTextBox starts editing a cell when EditEnabled is true.
        /// </summary>
        public bool EditEnabled { get; set; }

        public Font Font { get; set; }

        internal override int Draw(Graphics graphics, TreeNodeAdv node, Rectangle bounds, Font font, Color color)
        {
            string text = Convert.ToString(GetValue(node));
            Font shown = Font ?? font;
            TextRenderer.DrawText(graphics, text, shown, bounds, color,
                TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
            return TextRenderer.MeasureText(text, shown).Width;
        }
    }
}
