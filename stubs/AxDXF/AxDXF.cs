// Stand-in for the DXF viewer ActiveX control DXFINPro51 (AxDXFINPro51.AxDXF and its mouse
// event arguments). No renderer is rebuilt: the control reads the lines of the DXF file it is
// given (LINE, POLYLINE/VERTEX, LWPOLYLINE; other entities count for the extents), keeps a view
// (drawing area shown in the control), answers zoom, extents and coordinate calls against that
// view and draws the lines plainly. Mouse events carry control pixels, which the code turns into
// drawing coordinates with IntToRealX/IntToRealY.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DXFINPro51;

namespace AxDXFINPro51
{
    public class DxfMouseEvent : EventArgs
    {
        public short button, shift;
        public float x, y;
        public DxfMouseEvent(short button, short shift, float x, float y) { this.button = button; this.shift = shift; this.x = x; this.y = y; }
    }
    public class __DXF_MouseDownEvent : DxfMouseEvent { public __DXF_MouseDownEvent(short b, short s, float x, float y) : base(b, s, x, y) { } }
    public class __DXF_MouseMoveEvent : DxfMouseEvent { public __DXF_MouseMoveEvent(short b, short s, float x, float y) : base(b, s, x, y) { } }
    public class __DXF_MouseUpEvent : DxfMouseEvent { public __DXF_MouseUpEvent(short b, short s, float x, float y) : base(b, s, x, y) { } }

    public class AxDXF : Control, ISupportInitialize
    {
        readonly List<PointF[]> lines = new List<PointF[]>();
        RectangleF? extents;
        double vx, vy, scale = 1;   // drawing point at the control's lower left corner; pixels per unit
        bool hasView;
        PointF? anchor, corner;
        int hPos, vPos;

        public AxDXF()
        {
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true);
        }

        /// <summary>
        /// The state is only stored. This control derives from Control rather than AxHost, so
        /// setting OcxState changes nothing here, whereas an AxHost wrapper restores the ActiveX
        /// control's saved properties from it.
        /// </summary>
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }

        public event EventHandler<__DXF_MouseDownEvent> MouseDownEvent;
        public event EventHandler<__DXF_MouseMoveEvent> MouseMoveEvent;
        public event EventHandler<__DXF_MouseUpEvent> MouseUpEvent;

        public string filename { get; set; } = "";
        public ZoomFunctionEnum ZoomFunction { get; set; } = ZoomFunctionEnum.dxfZoomIn;

        public void Clear() { lines.Clear(); extents = null; Invalidate(); }

        // Reads the file again; the view stays unless there was none yet.
        public void Regen(MergeEnum arguments = MergeEnum.VISIBLE_LAYERS)
        {
            Load();
            if (!hasView) ZoomExtents();
            Invalidate();
        }

        public void Refresh(object err) => Invalidate();

        public void ZoomExtents()
        {
            hPos = vPos = 0;
            if (extents is RectangleF e) SetView(e.Left, e.Top, e.Right, e.Bottom);
        }

        // Left, top, right and bottom of the view in drawing coordinates.
        public bool GetCurrentZoom(ref double left, ref double top, ref double right, ref double bottom)
        {
            left = IntToRealX(0); top = IntToRealY(0); right = IntToRealX(Width); bottom = IntToRealY(Height);
            return true;
        }

        public float CvtX(double x) => (float)((x - vx) * scale);
        public float CvtY(double y) => (float)(Height - (y - vy) * scale);
        public double IntToRealX(float x) => vx + x / scale;
        public double IntToRealY(float y) => vy + (Height - y) / scale;

        public void ZoomInitiate(float x, float y) { anchor = new PointF(x, y); corner = null; Invalidate(); }
        public void ZoomFeedback(float x, float y) { corner = new PointF(x, y); Invalidate(); }

        public void ZoomEnd()
        {
            if (ZoomFunction == ZoomFunctionEnum.zmZoomWindow && anchor is PointF a && corner is PointF c && a.X != c.X && a.Y != c.Y)
                SetView(IntToRealX(a.X), IntToRealY(a.Y), IntToRealX(c.X), IntToRealY(c.Y));
            anchor = corner = null;
            Invalidate();
        }

        public void OnTheSpotZoom(float x, float y, short button)
        {
            double f = ZoomFunction == ZoomFunctionEnum.VPF_PAN ? 1 : button == 2 ? 0.5 : 2;
            double cx = IntToRealX(x), cy = IntToRealY(y);
            scale *= f;
            vx = cx - Width / 2.0 / scale; vy = cy - Height / 2.0 / scale;
            Invalidate();
        }

        // Scroll positions are percentages of the drawing's extent.
        public void HorizontalScroll(int value) { vx += (value - hPos) / 100.0 * Span(true); hPos = value; Invalidate(); }
        public void VerticalScroll(int value) { vy -= (value - vPos) / 100.0 * Span(false); vPos = value; Invalidate(); }

        double Span(bool x) => extents is RectangleF e ? (x ? e.Width : e.Height) : (x ? Width : Height) / scale;

        void SetView(double x0, double y0, double x1, double y1)
        {
            double w = Math.Max(Math.Abs(x1 - x0), 1e-9), h = Math.Max(Math.Abs(y1 - y0), 1e-9);
            double W = Math.Max(Width, 1), H = Math.Max(Height, 1);
            scale = Math.Min(W / w, H / h);
            vx = (x0 + x1) / 2 - W / 2 / scale; vy = (y0 + y1) / 2 - H / 2 / scale;
            hasView = true;
        }

        void Load()
        {
            lines.Clear(); extents = null;
            if (!File.Exists(filename)) return;
            var all = new List<PointF>();
            var pts = new List<PointF>();
            List<PointF> poly = null;
            string ent = null, section = null;
            float px = 0;
            var l = File.ReadAllLines(filename);
            for (int i = 0; i + 1 < l.Length; i += 2)
            {
                string code = l[i].Trim(), val = l[i + 1].Trim();
                if (code == "0")
                {
                    if (section == null)
                    {
                        if (ent == "LINE" || ent == "LWPOLYLINE") lines.Add(pts.ToArray());
                        else if (ent == "VERTEX") poly?.AddRange(pts);
                        else if (ent == "SEQEND" && poly != null) { lines.Add(poly.ToArray()); poly = null; }
                        if (ent != "POLYLINE") all.AddRange(pts);
                    }
                    if (val == "POLYLINE") poly = new List<PointF>();
                    if (val == "ENDSEC") section = null;
                    ent = val; pts.Clear();
                }
                else if (code == "2" && ent == "SECTION") section = val == "ENTITIES" ? null : val;
                else if (code == "10" || code == "11" && ent == "LINE") float.TryParse(val, NumberStyles.Float, CultureInfo.InvariantCulture, out px);
                else if ((code == "20" || code == "21" && ent == "LINE") && float.TryParse(val, NumberStyles.Float, CultureInfo.InvariantCulture, out var py))
                    pts.Add(new PointF(px, py));
            }
            if (all.Count > 0)
            {
                float x0 = all.Min(p => p.X), y0 = all.Min(p => p.Y);
                extents = new RectangleF(x0, y0, all.Max(p => p.X) - x0, all.Max(p => p.Y) - y0);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            using (var pen = new Pen(ForeColor))
            {
                foreach (var p in lines.Where(p => p.Length > 1))
                    e.Graphics.DrawLines(pen, p.Select(q => new PointF(CvtX(q.X), CvtY(q.Y))).ToArray());
                if (anchor is PointF a && corner is PointF c)
                {
                    if (ZoomFunction == ZoomFunctionEnum.zmZoomWindow)
                        e.Graphics.DrawRectangle(pen, Math.Min(a.X, c.X), Math.Min(a.Y, c.Y), Math.Abs(c.X - a.X), Math.Abs(c.Y - a.Y));
                    else e.Graphics.DrawLine(pen, a, c);
                }
            }
        }

        static short Button(MouseButtons b) => (short)((b & MouseButtons.Left) != 0 ? 1 : (b & MouseButtons.Right) != 0 ? 2 : (b & MouseButtons.Middle) != 0 ? 4 : 0);
        static short Shift() => (short)(((ModifierKeys & Keys.Shift) != 0 ? 1 : 0) | ((ModifierKeys & Keys.Control) != 0 ? 2 : 0) | ((ModifierKeys & Keys.Alt) != 0 ? 4 : 0));

        protected override void OnMouseDown(MouseEventArgs e) { base.OnMouseDown(e); MouseDownEvent?.Invoke(this, new __DXF_MouseDownEvent(Button(e.Button), Shift(), e.X, e.Y)); }
        protected override void OnMouseMove(MouseEventArgs e) { base.OnMouseMove(e); MouseMoveEvent?.Invoke(this, new __DXF_MouseMoveEvent(Button(e.Button), Shift(), e.X, e.Y)); }
        protected override void OnMouseUp(MouseEventArgs e) { base.OnMouseUp(e); MouseUpEvent?.Invoke(this, new __DXF_MouseUpEvent(Button(e.Button), Shift(), e.X, e.Y)); }
    }
}
