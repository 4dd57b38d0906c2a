/*
 * Stand-in for the Aga.Controls tree-grid control, which no registry here serves. It draws the
 * column headers and one row per shown node, indented by depth with an expand/collapse mark that a
 * click toggles; each node control draws in its column. A click selects a row, the grid lines
 * follow GridLineStyle, and a scroll bar appears when the rows pass the bottom.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;
using Aga.Controls.Tree.NodeControls;

namespace Aga.Controls.Tree
{
    public class TreeViewAdv : Control
    {
        private const int Indent = 16;
        private readonly VScrollBar scrollBar = new VScrollBar { Dock = DockStyle.Right, Visible = false };
        private TreeModel model;
        private GridLineStyle gridLineStyle = GridLineStyle.HorizontalAndVertical;

        public TreeViewAdv()
        {
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint, true);
            Root = new TreeNodeAdv(this, null, null);
            scrollBar.ValueChanged += (sender, e) => Invalidate();
            Controls.Add(scrollBar);
        }

        public bool UseColumns { get; set; }

        public Collection<TreeColumn> Columns { get; } = new Collection<TreeColumn>();

        public Collection<NodeControl> NodeControls { get; } = new Collection<NodeControl>();

        public TreeNodeAdv Root { get; private set; }

        /// <summary>
        /// In this stub, setting SelectedNode neither repaints nor raises any event. The library
        /// control selects the node and raises SelectionChanged.
        /// </summary>
        public TreeNodeAdv SelectedNode { get; set; }

        public bool FullRowSelect { get; set; }

        public bool AutoRowHeight { get; set; }

        /// <summary>
        /// In this stub, BorderStyle, DefaultToolTipProvider, DragDropMarkColor, LineColor and
        /// ShowNodeToolTips are only stored and change nothing on screen. The library control draws
        /// its border, tree lines, drop mark and tool tips from them.
        /// </summary>
        public BorderStyle BorderStyle { get; set; }

        public object DefaultToolTipProvider { get; set; }

        public Color DragDropMarkColor { get; set; }

        public Color LineColor { get; set; }

        public bool ShowNodeToolTips { get; set; }

        public GridLineStyle GridLineStyle
        {
            get => gridLineStyle;
            set
            {
                gridLineStyle = value;
                Invalidate();
            }
        }

        public TreeModel Model
        {
            get => model;
            set
            {
                if (model != null) model.Changed -= OnModelChanged;
                model = value;
                if (model != null) model.Changed += OnModelChanged;
                Root = new TreeNodeAdv(this, null, model?.Root);
                SelectedNode = null;
                Invalidate();
            }
        }

        private int RowHeight => Math.Max(18, Font.Height + 4);

        private int HeaderHeight => UseColumns ? RowHeight : 0;

        private void OnModelChanged(object sender, EventArgs e)
        {
            SelectedNode = null;
            Invalidate();
        }

        /// <summary>The shown rows in order: every node whose parents are all expanded.</summary>
        private List<TreeNodeAdv> VisibleRows()
        {
            List<TreeNodeAdv> rows = new List<TreeNodeAdv>();
            AddRows(Root, rows);
            return rows;
        }

        private static void AddRows(TreeNodeAdv parent, List<TreeNodeAdv> rows)
        {
            foreach (TreeNodeAdv child in parent.Children)
            {
                rows.Add(child);
                if (child.IsExpanded) AddRows(child, rows);
            }
        }

        private int ColumnLeft(TreeColumn column)
        {
            int left = 0;
            foreach (TreeColumn each in Columns)
            {
                if (each == column) return left;
                left += each.Width;
            }
            return 0;
        }

        private void UpdateScrollBar(int rowCount)
        {
            int shown = Math.Max(1, (ClientSize.Height - HeaderHeight) / RowHeight);
            scrollBar.Visible = rowCount > shown;
            scrollBar.LargeChange = shown;
            scrollBar.Maximum = Math.Max(0, rowCount - 1);
            if (!scrollBar.Visible) scrollBar.Value = 0;
            else if (scrollBar.Value > rowCount - shown) scrollBar.Value = rowCount - shown;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(BackColor);
            List<TreeNodeAdv> rows = VisibleRows();
            UpdateScrollBar(rows.Count);
            int width = ClientSize.Width - (scrollBar.Visible ? scrollBar.Width : 0);
            Color textColor = SystemColors.ControlText;
            using (Pen gridPen = new Pen(SystemColors.ControlLight))
            {
                int y = HeaderHeight;
                for (int i = scrollBar.Value; i < rows.Count && y < ClientSize.Height; i++, y += RowHeight)
                {
                    TreeNodeAdv row = rows[i];
                    Color color = textColor;
                    if (row == SelectedNode)
                    {
                        int selectedWidth = FullRowSelect ? width : (Columns.Count > 0 ? Columns[0].Width : width);
                        g.FillRectangle(SystemBrushes.Highlight, 0, y, selectedWidth, RowHeight);
                        color = SystemColors.HighlightText;
                    }
                    DrawRow(g, row, y, color);
                    if (gridLineStyle == GridLineStyle.Horizontal || gridLineStyle == GridLineStyle.HorizontalAndVertical)
                        g.DrawLine(gridPen, 0, y + RowHeight - 1, width, y + RowHeight - 1);
                }
                if (gridLineStyle == GridLineStyle.Vertical || gridLineStyle == GridLineStyle.HorizontalAndVertical)
                {
                    int x = 0;
                    foreach (TreeColumn column in Columns)
                    {
                        x += column.Width;
                        g.DrawLine(gridPen, x - 1, HeaderHeight, x - 1, y);
                    }
                }
            }
            if (UseColumns) DrawHeaders(g, width);
            base.OnPaint(e);
        }

        private void DrawHeaders(Graphics g, int width)
        {
            g.FillRectangle(SystemBrushes.Control, 0, 0, width, HeaderHeight);
            int x = 0;
            foreach (TreeColumn column in Columns)
            {
                Rectangle bounds = new Rectangle(x, 0, column.Width, HeaderHeight);
                TextRenderer.DrawText(g, column.Header, Font, new Rectangle(x + 4, 0, column.Width - 4, HeaderHeight),
                    SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                ControlPaint.DrawBorder3D(g, bounds, Border3DStyle.Etched, Border3DSide.Right | Border3DSide.Bottom);
                x += column.Width;
            }
        }

        private void DrawRow(Graphics g, TreeNodeAdv row, int y, Color color)
        {
            int markLeft = row.Level * Indent;
            if (row.Children.Count > 0)
            {
                Rectangle mark = new Rectangle(markLeft + 4, y + (RowHeight - 9) / 2, 8, 8);
                g.DrawRectangle(SystemPens.ControlDark, mark);
                g.DrawLine(SystemPens.ControlText, mark.Left + 2, mark.Top + 4, mark.Right - 2, mark.Top + 4);
                if (!row.IsExpanded)
                    g.DrawLine(SystemPens.ControlText, mark.Left + 4, mark.Top + 2, mark.Left + 4, mark.Bottom - 2);
            }
            Dictionary<TreeColumn, int> next = new Dictionary<TreeColumn, int>();
            foreach (NodeControl control in NodeControls)
            {
                TreeColumn column = control.ParentColumn;
                if (column == null) continue;
                int columnLeft = ColumnLeft(column);
                if (!next.TryGetValue(column, out int x))
                    x = columnLeft + (column == Columns[0] ? markLeft + Indent : 0);
                x += control.LeftMargin;
                Rectangle bounds = new Rectangle(x, y, Math.Max(0, columnLeft + column.Width - x - 2), RowHeight);
                g.SetClip(new Rectangle(columnLeft, y, column.Width, RowHeight));
                next[column] = x + control.Draw(g, row, bounds, Font, color);
                g.ResetClip();
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            List<TreeNodeAdv> rows = VisibleRows();
            int index = e.Y < HeaderHeight ? -1 : (e.Y - HeaderHeight) / RowHeight + scrollBar.Value;
            if (index < 0 || index >= rows.Count) return;
            TreeNodeAdv row = rows[index];
            int markLeft = row.Level * Indent;
            if (e.X >= markLeft && e.X < markLeft + Indent && row.Children.Count > 0)
                row.IsExpanded = !row.IsExpanded;
            else
                SelectedNode = row;
            Invalidate();
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (!scrollBar.Visible) return;
            int value = scrollBar.Value - Math.Sign(e.Delta) * 3;
            scrollBar.Value = Math.Max(0, Math.Min(value, scrollBar.Maximum - scrollBar.LargeChange + 1));
        }
    }
}
