// Stand-in for the Codejock DockingPane ActiveX control and its object model (XtremeDockingPane,
// AxXtremeDockingPane). Not the real library: a pane is a WinForms panel docked in the control's
// parent, with a caption and a close button; the window whose handle AttachPane hands back is
// shown inside it as a child. Themes and resource images are accepted and ignored.
using System.Reflection;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using AxXtremeDockingPane;

namespace XtremeDockingPane
{
    public enum DockingDirection
    {
        DockLeftOf, DockRightOf, DockTopOf, DockBottomOf,
        xtpPaneDockLeft = DockLeftOf, xtpDockRight = DockRightOf, xtpDockBottom = DockBottomOf
    }
    public enum PaneOptions { PaneNoHideable = 1, xtpPaneNoHideable = PaneNoHideable }

    public class ResourceImages { public void LoadFromFile(string Path, string IniFileName) { } }
    public class DockingPaneGlobalSettings { public ResourceImages ResourceImages { get; } = new ResourceImages(); }
    public class DockingPaneGlobalSettingsClass : DockingPaneGlobalSettings { }

    /// <summary>A docked pane: Host holds a caption bar and the body that shows the attached window.</summary>
    public class Pane
    {
        internal readonly Panel Host = new Panel();
        internal readonly Splitter Splitter = new Splitter();
        readonly Label caption = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleLeft };
        readonly Panel body = new Panel { Dock = DockStyle.Fill };
        int handle;
        bool hidden;

        internal Pane(int id)
        {
            Id = id;
            var bar = new Panel { Dock = DockStyle.Top, Height = 22 };
            var close = new Button { Dock = DockStyle.Right, Width = 22, Text = "x", FlatStyle = FlatStyle.Flat };
            close.Click += (s, e) => Close();
            bar.Controls.Add(caption);
            bar.Controls.Add(close);
            Host.Controls.Add(body);
            Host.Controls.Add(bar);
        }

        public int Id { get; set; }
        public string Title { get => caption.Text; set => caption.Text = value; }
        public PaneOptions Options { get; set; }
        public bool Closed { get; private set; }
        public bool Hidden { get => hidden; set { hidden = value; Host.Visible = !value; } }
        public object ParentContainer => Closed ? null : Host.Parent;

        /// <summary>The attached window: setting it shows that form or control inside the pane.</summary>
        public int Handle
        {
            get => handle;
            set
            {
                handle = value;
                var c = Control.FromHandle(new IntPtr(value));
                if (c == null) return;
                // Mono raises Load again when TopLevel recreates the handle: a form already shown
                // keeps the one Load it had.
                var key = typeof(Form).GetField("LoadEvent", BindingFlags.NonPublic | BindingFlags.Static)?.GetValue(null);
                var events = (EventHandlerList)typeof(Component).GetProperty("Events", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(c);
                var load = c is Form && c.Visible && key != null ? events[key] : null;
                if (load != null) events.RemoveHandler(key, load);
                if (c is Form f) { f.TopLevel = false; f.FormBorderStyle = FormBorderStyle.None; }
                c.Dock = DockStyle.Fill;
                body.Controls.Clear();
                body.Controls.Add(c);
                c.Show();
                if (load != null) events.AddHandler(key, load);
            }
        }

        /// <summary>Closes the pane; the attached window is hidden, not destroyed, so it can be attached again.</summary>
        public void Close()
        {
            Closed = true;
            foreach (Control c in body.Controls) c.Hide();
            Host.Parent?.Controls.Remove(Host);
            Splitter.Parent?.Controls.Remove(Splitter);
        }

        /// <summary>Puts this pane in the lower half of another pane.</summary>
        public void AttachTo(Pane Pane)
        {
            Splitter.Parent?.Controls.Remove(Splitter);
            Host.Dock = DockStyle.Bottom;
            Host.Height = Pane.Host.Height / 2;
            Pane.Host.Controls.Add(Host);
            Host.BringToFront();
        }

        public void Select() { Host.Show(); body.Focus(); }
    }
}

namespace AxXtremeDockingPane
{
    using XtremeDockingPane;

    public class _DDockingPaneEvents_AttachPaneEvent
    {
        public Pane item;
        public _DDockingPaneEvents_AttachPaneEvent(Pane item) { this.item = item; }
    }
    public delegate void _DDockingPaneEvents_AttachPaneEventHandler(object sender, _DDockingPaneEvents_AttachPaneEvent e);

    /// <summary>The DockingPane control: invisible itself; its panes dock in its parent.</summary>
    public class AxDockingPane : Control, ISupportInitialize
    {
        public AxDockingPane() { Visible = false; }
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
        public int VisualTheme { get; set; }
        public void SetCommandBars(object CommandBars) { }

        /// <summary>Asks the program for the window to show in a pane (it sets e.item.Handle).</summary>
        public event _DDockingPaneEvents_AttachPaneEventHandler AttachPaneEvent;

        /// <summary>Makes a pane docked at the side Direction names, Width wide or Height high, and attaches its window.</summary>
        public Pane CreatePane(int Id, int Width, int Height, DockingDirection Direction, object Neighbour = null)
        {
            var p = new Pane(Id);
            var dock = Direction == DockingDirection.DockLeftOf ? DockStyle.Left : Direction == DockingDirection.DockRightOf ? DockStyle.Right
                : Direction == DockingDirection.DockTopOf ? DockStyle.Top : DockStyle.Bottom;
            p.Host.Dock = p.Splitter.Dock = dock;
            if (dock == DockStyle.Left || dock == DockStyle.Right) p.Host.Width = Width; else p.Host.Height = Height;
            if (Parent != null)
            {
                Parent.Controls.Add(p.Host);
                p.Host.BringToFront();
                Parent.Controls.Add(p.Splitter);
                p.Splitter.BringToFront();
            }
            AttachPaneEvent?.Invoke(this, new _DDockingPaneEvents_AttachPaneEvent(p));
            return p;
        }
    }
}
