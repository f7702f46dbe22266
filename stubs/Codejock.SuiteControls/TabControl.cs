// Stand-in for the Codejock SuiteControls tab control (XtremeSuiteControls, AxXtremeSuiteControls).
// Not the real library: a WinForms control with a strip of tab buttons on top; each tab shows the
// child window whose handle the code hands to its item. Tab captions live in the control's saved
// state, which the stand-in does not read, so tabs are labelled by number. Colours are ignored.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using AxXtremeSuiteControls;

namespace XtremeSuiteControls
{
    public class TabColorSet
    {
        public int ButtonSelected { get; set; }
        public int ButtonHighlighted { get; set; }
    }
    public class TabPaintManager { public TabColorSet ColorSet { get; } = new TabColorSet(); }

    /// <summary>One tab: a button in the strip and the window attached to it.</summary>
    public class TabControlItem
    {
        readonly AxTabControl owner;
        internal readonly ToolStripButton Button = new ToolStripButton();
        internal Control Page;
        int handle;
        bool visible = true;
        internal TabControlItem(AxTabControl owner, int index)
        {
            this.owner = owner; Index = index; Button.Text = (index + 1).ToString();
            Button.Click += (s, e) => Selected = true;
        }
        public int Index { get; }
        public bool Visible { get => visible; set { visible = value; Button.Available = value; } }
        public bool Selected { get => owner.Selected == this; set { if (value) owner.Select(this); } }
        /// <summary>The window shown on this tab; it is made to fill the control below the strip.</summary>
        public int Handle
        {
            get => handle;
            set
            {
                handle = value;
                var c = Control.FromHandle(new IntPtr(value));
                if (c == null) return;
                if (Page != null && Page != c) Page.Hide();
                Page = c;
                if (c.Parent != owner) c.Parent = owner;
                c.Dock = DockStyle.Fill;
                c.BringToFront();
                c.Visible = Selected;
            }
        }
    }
}

namespace AxXtremeSuiteControls
{
    using XtremeSuiteControls;

    public class _DTabControlEvents_SelectedChangedEvent
    {
        public TabControlItem item;
        public _DTabControlEvents_SelectedChangedEvent(TabControlItem item) { this.item = item; }
    }
    public delegate void _DTabControlEvents_SelectedChangedEventHandler(object sender, _DTabControlEvents_SelectedChangedEvent e);

    /// <summary>The tab control. Item(i) counts from zero; items are made as the code first asks for them.</summary>
    public class AxTabControl : Control, ISupportInitialize
    {
        readonly List<TabControlItem> items = new List<TabControlItem>();
        readonly ToolStrip strip = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden };

        public AxTabControl() { Controls.Add(strip); }
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
        public bool DrawFocusRect { get; set; }
        public TabPaintManager PaintManager { get; } = new TabPaintManager();
        public TabControlItem Selected { get; private set; }
        public event _DTabControlEvents_SelectedChangedEventHandler SelectedChanged;

        [IndexerName("Item")]
        public TabControlItem this[int Index]
        {
            get
            {
                while (items.Count <= Index)
                {
                    var it = new TabControlItem(this, items.Count);
                    items.Add(it);
                    strip.Items.Add(it.Button);
                }
                return items[Index];
            }
        }

        internal void Select(TabControlItem item)
        {
            if (Selected == item) return;
            Selected = item;
            foreach (var it in items)
            {
                it.Button.Checked = it == item;
                if (it.Page != null && it.Page.Parent == this) it.Page.Visible = it == item;
            }
            SelectedChanged?.Invoke(this, new _DTabControlEvents_SelectedChangedEvent(item));
        }
    }
}
