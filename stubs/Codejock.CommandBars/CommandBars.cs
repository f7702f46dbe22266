// Stand-in for the Codejock CommandBars ActiveX control and its object model (XtremeCommandBars,
// AxXtremeCommandBars). Not the real library: the menu bar, toolbars and popups are WinForms
// MenuStrip/ToolStrip items; a click raises Execute with the control the code added.
// Icons, themes and saved layouts are accepted and ignored.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using AxXtremeCommandBars;

namespace XtremeCommandBars
{
    public enum XTPControlType { xtpControlButton = 1, xtpControlPopup, xtpControlComboBox, xtpControlSplitButtonPopup }
    public enum XTPButtonStyle { xtpButtonIcon = 1, xtpButtonIconAndCaption }
    public enum XTPBarPosition { xtpBarTop }
    public enum XTPToolBarFlags { xtpFlagStretched = 1 }
    public enum XTPVisualTheme { xtpThemeOffice2013 = 1 }

    /// <summary>Icons of an image manager; the stand-in holds none.</summary>
    public class ImageManagerIcons { }

    /// <summary>Options of the bars; icon sizes are accepted and ignored.</summary>
    public class CommandBarsOptions
    {
        public void SetIconSize(bool LargeIcons, int cx, int cy) { }
    }

    /// <summary>A menu bar, toolbar or popup list; Strip is the WinForms strip showing it.</summary>
    public class CommandBar
    {
        internal readonly AxCommandBars Owner;
        internal readonly ToolStrip Strip;
        bool visible = true;
        internal CommandBar(AxCommandBars owner, ToolStrip strip)
        {
            Owner = owner; Strip = strip; Controls = new CommandBarControls(this);
            if (strip is ToolStripDropDown dd) dd.Opening += (s, e) => { foreach (var c in Controls.List) owner.RaiseUpdate(c); };
        }
        public CommandBarControls Controls { get; }
        public XTPBarPosition Position { get; set; }
        public void EnableDocking(XTPToolBarFlags Flags) { }
        public bool Visible
        {
            get => visible;
            set { if (visible == value) return; visible = value; Strip.Visible = value; Owner.RecalcLayout(); }
        }
    }

    /// <summary>The controls of a bar; Item(i) counts from one.</summary>
    public class CommandBarControls
    {
        readonly CommandBar bar;
        internal readonly List<CommandBarControl> List = new List<CommandBarControl>();
        internal CommandBarControls(CommandBar bar) { this.bar = bar; }
        [IndexerName("Item")]
        public CommandBarControl this[int Index] => List[Index - 1];
        public int Count => List.Count;

        /// <summary>Adds a control; Before (one-based) inserts ahead of that control, anything else appends.</summary>
        public CommandBarControl Add(XTPControlType Type, int Id, string Caption, object Before = null, object Temporary = null)
        {
            bool toolbar = !(bar.Strip is MenuStrip) && !(bar.Strip is ToolStripDropDown);
            ToolStripItem item;
            if (Type == XTPControlType.xtpControlComboBox) item = new ToolStripComboBox();
            else if (Type == XTPControlType.xtpControlPopup) item = toolbar ? new ToolStripDropDownButton() : (ToolStripItem)new ToolStripMenuItem();
            else if (Type == XTPControlType.xtpControlSplitButtonPopup) item = toolbar ? new ToolStripSplitButton() : (ToolStripItem)new ToolStripMenuItem();
            else item = toolbar ? new ToolStripButton() : (ToolStripItem)new ToolStripMenuItem();
            if (toolbar) item.DisplayStyle = ToolStripItemDisplayStyle.Text;
            bool popup = Type == XTPControlType.xtpControlPopup || Type == XTPControlType.xtpControlSplitButtonPopup;
            CommandBarControl c = popup ? new CommandBarPopup() : (CommandBarControl)new CommandBarButton();
            c.Init(bar, item, Id, Caption ?? "");
            if (popup) c.CommandBar = new CommandBar(bar.Owner, ((ToolStripDropDownItem)item).DropDown);
            if (item is ToolStripSplitButton sb) sb.ButtonClick += (s, e) => bar.Owner.RaiseExecute(c);
            else if (item is ToolStripComboBox cb) cb.ComboBox.SelectionChangeCommitted += (s, e) => bar.Owner.RaiseExecute(c);
            else if (!popup) item.Click += (s, e) => bar.Owner.RaiseExecute(c);
            int pos = Before is IConvertible ? Convert.ToInt32(Before) : -1;
            if (pos >= 1 && pos <= List.Count)
            {
                bar.Strip.Items.Insert(bar.Strip.Items.IndexOf(List[pos - 1].First), item);
                List.Insert(pos - 1, c);
            }
            else { bar.Strip.Items.Add(item); List.Add(c); }
            return c;
        }
    }

    /// <summary>A button, popup or combo box on a bar, shown by one ToolStripItem.</summary>
    public class CommandBarControl
    {
        CommandBar owner;
        internal ToolStripItem Item;
        ToolStripSeparator separator;
        string caption;
        bool visible = true, enabled = true, isChecked;
        internal void Init(CommandBar bar, ToolStripItem item, int id, string text) { owner = bar; Item = item; Id = id; Caption = text; }
        internal ToolStripItem First => separator ?? Item;
        ToolStripComboBox Combo => Item as ToolStripComboBox;
        void ShowText() { if (Combo == null) Item.Text = caption == "" && Item is ToolStripButton ? Item.ToolTipText : caption; }

        public int Id { get; set; }
        /// <summary>The popup's own bar (Nothing for buttons).</summary>
        public CommandBar CommandBar { get; internal set; }
        public XTPButtonStyle Style { get; set; }
        public string Caption { get => caption; set { caption = value ?? ""; ShowText(); } }
        public string ToolTipText { get => Item.ToolTipText; set { Item.ToolTipText = value; ShowText(); } }
        public string Text { get => Combo != null ? Combo.Text : caption; set { if (Combo != null) Combo.Text = value; else Caption = value; } }
        public int Width { get => Item.Width; set => Item.Width = value; }
        public bool Visible { get => visible; set { visible = value; Item.Available = value; if (separator != null) separator.Available = value; } }
        public bool Enabled { get => enabled; set { enabled = value; Item.Enabled = value; } }
        public bool Checked
        {
            get => isChecked;
            set
            {
                isChecked = value;
                if (Item is ToolStripMenuItem mi) mi.Checked = value;
                else if (Item is ToolStripButton b) b.Checked = value;
            }
        }
        /// <summary>True puts a separator ahead of the control.</summary>
        public bool BeginGroup
        {
            get => separator != null;
            set
            {
                if (value == (separator != null)) return;
                if (value)
                {
                    separator = new ToolStripSeparator { Available = visible };
                    owner.Strip.Items.Insert(owner.Strip.Items.IndexOf(Item), separator);
                }
                else { owner.Strip.Items.Remove(separator); separator.Dispose(); separator = null; }
            }
        }
        public bool DropDownListStyle
        {
            get => Combo?.DropDownStyle == ComboBoxStyle.DropDownList;
            set { if (Combo != null) Combo.DropDownStyle = value ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }
        public void AddItem(string Text) => Combo?.Items.Add(Text);
        public void Clear() => Combo?.Items.Clear();
    }

    public class CommandBarButton : CommandBarControl { }
    public class CommandBarPopup : CommandBarControl { }
}

namespace AxXtremeCommandBars
{
    using XtremeCommandBars;

    public class _DCommandBarsEvents_ExecuteEvent
    {
        public CommandBarControl control;
        public _DCommandBarsEvents_ExecuteEvent(CommandBarControl control) { this.control = control; }
    }
    public class _DCommandBarsEvents_UpdateEvent
    {
        public CommandBarControl control;
        public _DCommandBarsEvents_UpdateEvent(CommandBarControl control) { this.control = control; }
    }
    public class _DCommandBarsEvents_ResizeClientEvent
    {
        public int left, top, right, bottom;
        public _DCommandBarsEvents_ResizeClientEvent(int left, int top, int right, int bottom) { this.left = left; this.top = top; this.right = right; this.bottom = bottom; }
    }
    public class _DCommandBarsEvents_GetClientBordersWidthEvent
    {
        public int left, top, right, bottom;
    }
    public delegate void _DCommandBarsEvents_ExecuteEventHandler(object sender, _DCommandBarsEvents_ExecuteEvent e);
    public delegate void _DCommandBarsEvents_UpdateEventHandler(object sender, _DCommandBarsEvents_UpdateEvent e);
    public delegate void _DCommandBarsEvents_ResizeClientEventHandler(object sender, _DCommandBarsEvents_ResizeClientEvent e);
    public delegate void _DCommandBarsEvents_GetClientBordersWidthEventHandler(object sender, _DCommandBarsEvents_GetClientBordersWidthEvent e);

    /// <summary>The CommandBars control: invisible itself; its bars dock at the top of its parent.
    /// Item(1) is the menu bar, then the toolbars in the order Add made them.</summary>
    public class AxCommandBars : Control, ISupportInitialize
    {
        readonly List<CommandBar> bars = new List<CommandBar>();
        Control host;
        bool inResize, idleHooked;

        public AxCommandBars() { Visible = false; bars.Add(new CommandBar(this, new MenuStrip())); }

        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }

        public event _DCommandBarsEvents_ExecuteEventHandler Execute;
        public event _DCommandBarsEvents_UpdateEventHandler UpdateEvent;
        public event EventHandler ResizeEvent;
        public event _DCommandBarsEvents_ResizeClientEventHandler ResizeClient;
        public event _DCommandBarsEvents_GetClientBordersWidthEventHandler GetClientBordersWidth;

        public XTPVisualTheme VisualTheme { get; set; }
        public ImageManagerIcons Icons { get; set; }
        public CommandBarsOptions Options { get; } = new CommandBarsOptions();
        public CommandBar ActiveMenuBar => Attach(bars[0]);
        [IndexerName("Item")]
        public CommandBar this[int Index] => Attach(bars[Index - 1]);

        public CommandBar Add(string Name, XTPBarPosition Position)
        {
            var bar = new CommandBar(this, new ToolStrip { Text = Name, Name = Name }) { Position = Position };
            bars.Add(bar);
            return Attach(bar);
        }

        public object GetDispatch() => this;
        public void LoadCommandBars(string RegistryKey, string AppName, string Key) { }
        public void SaveCommandBars(string RegistryKey, string AppName, string Key) { }

        public void RecalcLayout()
        {
            host?.PerformLayout();
            RaiseResize();
        }

        /// <summary>The part of the parent's client area that docked bars and panes leave free.</summary>
        public void GetClientRect(ref int left, ref int top, ref int right, ref int bottom)
        {
            if (host == null) { left = top = right = bottom = 0; return; }
            var r = host.ClientRectangle;
            int l = r.Left, t = r.Top, rt = r.Right, b = r.Bottom;
            foreach (Control c in host.Controls)
            {
                if (!c.Visible) continue;
                switch (c.Dock)
                {
                    case DockStyle.Top: t += c.Height; break;
                    case DockStyle.Bottom: b -= c.Height; break;
                    case DockStyle.Left: l += c.Width; break;
                    case DockStyle.Right: rt -= c.Width; break;
                }
            }
            var w = new _DCommandBarsEvents_GetClientBordersWidthEvent();
            GetClientBordersWidth?.Invoke(this, w);
            left = l + w.left; top = t + w.top; right = rt - w.right; bottom = b - w.bottom;
        }

        internal void RaiseExecute(CommandBarControl c) => Execute?.Invoke(this, new _DCommandBarsEvents_ExecuteEvent(c));
        internal void RaiseUpdate(CommandBarControl c) => UpdateEvent?.Invoke(this, new _DCommandBarsEvents_UpdateEvent(c));

        void RaiseResize()
        {
            if (inResize || host == null || !host.IsHandleCreated) return;
            inResize = true;
            try
            {
                ResizeEvent?.Invoke(this, EventArgs.Empty);
                if (ResizeClient != null)
                {
                    int l = 0, t = 0, r = 0, b = 0;
                    GetClientRect(ref l, ref t, ref r, ref b);
                    ResizeClient(this, new _DCommandBarsEvents_ResizeClientEvent(l, t, r, b));
                }
            }
            finally { inResize = false; }
        }

        // Bars join the parent when first used; each new one goes innermost, so the menu bar stays on top.
        CommandBar Attach(CommandBar bar)
        {
            if (host != null && bar.Strip.Parent != host)
            {
                bar.Strip.Dock = DockStyle.Top;
                host.Controls.Add(bar.Strip);
                bar.Strip.BringToFront();
                if (!idleHooked) { Application.Idle += OnIdle; idleHooked = true; }
            }
            return bar;
        }

        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            if (host != null) host.Layout -= OnHostLayout;
            host = Parent;
            if (host != null) host.Layout += OnHostLayout;
        }

        // The parent's size or a docked child changed: the client area may have changed.
        void OnHostLayout(object sender, LayoutEventArgs e)
        {
            if (e.AffectedControl == null || e.AffectedControl == host || e.AffectedControl.Dock != DockStyle.None) RaiseResize();
        }

        // Shown bars ask the program for each control's state when the application is idle.
        void OnIdle(object sender, EventArgs e)
        {
            if (UpdateEvent == null) return;
            foreach (var bar in bars.ToArray())
                if (bar.Visible && bar.Strip.Parent != null)
                    foreach (var c in bar.Controls.List.ToArray()) RaiseUpdate(c);
        }

        protected override void Dispose(bool disposing)
        {
            if (idleHooked) { Application.Idle -= OnIdle; idleHooked = false; }
            base.Dispose(disposing);
        }
    }

    /// <summary>The ImageManager control: invisible; holds no icons in the stand-in.</summary>
    public class AxImageManager : Control, ISupportInitialize
    {
        public AxImageManager() { Visible = false; }
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
        public ImageManagerIcons Icons { get; } = new ImageManagerIcons();
    }
}
