// Stand-in for the structure types of the Janus GridEX grid (Janus.Windows.GridEx.v3.dll), which no
// registry serves: layout, tables, columns, rows and cells, event arguments, styles and settings.
//
// The layout string is the stand-in's own plain XML. Only the columns of the root table are read:
//   <GridEXLayoutData><RootTable><Columns>
//     <Column Key="FileName" Caption="File" Visible="True" Width="120" Tag="(any text)" Button="True" Link="False" />
//   </Columns></RootTable></GridEXLayoutData>
// Key is both the column's key and the name of the data column it shows; every attribute but Key may
// be left out (Caption defaults to Key, Visible to True). Button="True" puts a button in the column's
// cells (ColumnButtonClick), Link="True" a link (LinkClicked). Anything else in the string is ignored,
// and a string that names no column leaves the columns to the bound table.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using Janus.Windows.Common.Layouts;

namespace Janus.Windows.GridEX
{
    public class GridEXLayout
    {
        public string LayoutString { get; set; }

        public List<JanusLayoutReference> LayoutReferences { get; } = new List<JanusLayoutReference>();

        internal GridEXTable ReadRootTable()
        {
            if (string.IsNullOrEmpty(LayoutString)) return null;
            var doc = new XmlDocument();
            doc.LoadXml(LayoutString);
            XmlNodeList nodes = doc.SelectNodes("/GridEXLayoutData/RootTable/Columns/Column");
            if (nodes.Count == 0) return null;
            var table = new GridEXTable();
            foreach (XmlElement node in nodes)
            {
                string key = node.GetAttribute("Key");
                var column = new GridEXColumn(key, node.HasAttribute("Caption") ? node.GetAttribute("Caption") : key);
                column.Visible = Flag(node, "Visible", true);
                column.Button = Flag(node, "Button", false);
                column.Link = Flag(node, "Link", false);
                if (node.HasAttribute("Width")) column.Width = int.Parse(node.GetAttribute("Width"));
                if (node.HasAttribute("Tag")) column.Tag = node.GetAttribute("Tag");
                table.Columns.Add(column);
            }
            return table;
        }

        static bool Flag(XmlElement node, string name, bool otherwise)
        {
            return node.HasAttribute(name) ? bool.Parse(node.GetAttribute(name)) : otherwise;
        }
    }

    public class GridEXTable
    {
        public string Key { get; set; }

        public GridEXColumnCollection Columns { get; } = new GridEXColumnCollection();

        public bool PreviewRow { get; set; }

        public int RowHeight { get; set; } = 22;
    }

    public class GridEXColumnCollection : KeyedCollection<string, GridEXColumn>
    {
        protected override string GetKeyForItem(GridEXColumn item)
        {
            return item.Key;
        }
    }

    /// <summary>A column; what is set on it shows at once in the grid column that it stands for.</summary>
    public class GridEXColumn
    {
        bool visible = true;
        int width = 100;
        internal readonly string Caption;
        internal bool Button, Link;
        internal DataGridViewColumn View;

        internal GridEXColumn(string key, string caption)
        {
            Key = key;
            Caption = caption;
        }

        public string Key { get; private set; }

        public object Tag { get; set; }

        public ColumnPrintMode PrintMode { get; set; }

        public bool Visible
        {
            get { return visible; }
            set
            {
                visible = value;
                if (View != null) View.Visible = value;
            }
        }

        public int Width
        {
            get { return width; }
            set
            {
                width = value;
                if (View != null) View.Width = value;
            }
        }
    }

    public class GridEXRow
    {
        internal GridEXRow(GridEXCell[] cells)
        {
            Cells = cells;
        }

        public GridEXCell[] Cells { get; private set; }
    }

    /// <summary>A cell as it is drawn: an event handler may change its Text or give it an Image.</summary>
    public class GridEXCell
    {
        internal GridEXCell(GridEXColumn column, object value)
        {
            Column = column;
            Value = value;
            Text = Convert.ToString(value);
        }

        public GridEXColumn Column { get; private set; }

        public object Value { get; private set; }

        public string Text { get; set; }

        public Image Image { get; set; }
    }

    public class ColumnActionEventArgs : EventArgs
    {
        public ColumnActionEventArgs(GridEXColumn column)
        {
            Column = column;
        }

        public GridEXColumn Column { get; private set; }
    }

    public delegate void ColumnActionEventHandler(object sender, ColumnActionEventArgs e);

    public class RowLoadEventArgs : EventArgs
    {
        public RowLoadEventArgs(GridEXRow row)
        {
            Row = row;
        }

        public GridEXRow Row { get; private set; }
    }

    public delegate void RowLoadEventHandler(object sender, RowLoadEventArgs e);

    public class GridEXFormatStyle
    {
        public Color BackColor { get; set; }
        public Color BackColorGradient { get; set; }
        public float Blend { get; set; }
        public float BlendGradient { get; set; }
        public Font Font { get; set; }
        public string FontName { get; set; }
        public float FontSize { get; set; }
        public Color ForeColor { get; set; }
        public BackgroundImageDrawMode BackgroundImageDrawMode { get; set; }
        public ImageHorizontalAlignment ImageHorizontalAlignment { get; set; }
        public ImageVerticalAlignment ImageVerticalAlignment { get; set; }
        public TextAlignment TextAlignment { get; set; }
    }

    public class GridEXControlStyle
    {
        public ButtonAppearance ButtonAppearance { get; set; }
    }

    public class GridEXWatermarkImage
    {
        public int Alpha { get; set; }
        public Image Image { get; set; }
        public ContentAlignment ImageAlign { get; set; }
    }

    public enum InheritableBoolean { Default, False, True }

    public enum View { TableView, CardView }

    public enum BorderStyle { None, FixedSingle }

    public enum CardViewGridlines { Both, FieldsOnly }

    public enum ButtonAppearance { Regular }

    public enum FilterMode { Automatic }

    public enum FilterRowButtonStyle { ConditionOperatorDropDown }

    public enum GroupRowVisualStyle { Outlook2003 }

    public enum VisualStyle { Office2003, Office2007 }

    public enum ColumnPrintMode { AllPages, Never }

    public enum NewRowPosition { BottomRow, AfterCurrentRow }

    public enum GridLines { Vertical }

    public enum BackgroundImageDrawMode { Space }

    public enum ImageHorizontalAlignment { Center, Right }

    public enum ImageVerticalAlignment { Center }

    public enum TextAlignment { Near }

    public enum ComboStyle { DropDownList }
}
