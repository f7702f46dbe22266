// Stand-in for the Visual Basic PowerPacks shapes (Microsoft.VisualBasic.PowerPacks: Shape,
// LineShape, ShapeContainer): a transparent container control that paints its lines.
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.PowerPacks
{
    public abstract class Shape
    {
        internal ShapeContainer Parent;
        bool visible = true;
        Color borderColor = SystemColors.WindowText;
        int borderWidth = 1;
        public string Name { get; set; }
        public bool Visible { get => visible; set { visible = value; Changed(); } }
        public Color BorderColor { get => borderColor; set { borderColor = value; Changed(); } }
        public int BorderWidth { get => borderWidth; set { borderWidth = value; Changed(); } }
        protected void Changed() => Parent?.Invalidate();
        internal abstract void Draw(Graphics g);
    }

    public class LineShape : Shape
    {
        int x1, y1, x2, y2;
        public int X1 { get => x1; set { x1 = value; Changed(); } }
        public int Y1 { get => y1; set { y1 = value; Changed(); } }
        public int X2 { get => x2; set { x2 = value; Changed(); } }
        public int Y2 { get => y2; set { y2 = value; Changed(); } }

        internal override void Draw(Graphics g)
        {
            using (var pen = new Pen(BorderColor, BorderWidth)) g.DrawLine(pen, x1, y1, x2, y2);
        }
    }

    public class ShapeCollection
    {
        readonly ShapeContainer owner;
        internal readonly List<Shape> Items = new List<Shape>();
        internal ShapeCollection(ShapeContainer owner) { this.owner = owner; }

        public void AddRange(Shape[] shapes)
        {
            foreach (var s in shapes) { s.Parent = owner; Items.Add(s); }
            owner.Invalidate();
        }
    }

    public class ShapeContainer : Control
    {
        public ShapeContainer()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.ResizeRedraw, true);
            BackColor = Color.Transparent;
            Shapes = new ShapeCollection(this);
        }

        public ShapeCollection Shapes { get; }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            foreach (var s in Shapes.Items) if (s.Visible) s.Draw(e.Graphics);
        }
    }
}
