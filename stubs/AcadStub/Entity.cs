// Stand-in for the CAD application's drawing entities: one plain class for every kind, keyed by
// its DXF type, holding its points and the properties the callers read and set.
using System;
using System.Collections.Generic;
using System.Linq;

namespace AcadStub
{
    public class Entity : INamed
    {
        // DXF type -> COM object name and the AcEntityName number the callers compare with.
        private static readonly Dictionary<string, (string, int)> kinds = new Dictionary<string, (string, int)>
        {
            ["LINE"] = ("AcDbLine", 19), ["LWPOLYLINE"] = ("AcDbPolyline", 24), ["POLYLINE"] = ("AcDb2dPolyline", 23),
            ["CIRCLE"] = ("AcDbCircle", 8), ["ARC"] = ("AcDbArc", 4), ["TEXT"] = ("AcDbText", 32), ["MTEXT"] = ("AcDbMText", 21),
            ["POINT"] = ("AcDbPoint", 22), ["INSERT"] = ("AcDbBlockReference", 7), ["SOLID"] = ("AcDbTrace", 30),
            ["3DFACE"] = ("AcDbFace", 1), ["VIEWPORT"] = ("AcDbViewport", 35), ["ATTRIB"] = ("AcDbAttribute", 6),
        };

        internal Block Owner;
        internal readonly string Type;
        /// <summary>The points: a line's two, a polyline's vertices (x,y pairs for LWPOLYLINE), else one.</summary>
        internal double[] Pts;
        internal readonly List<double> Bulges = new List<double>();
        internal readonly List<Entity> Attributes = new List<Entity>();
        public string Layer;
        public string Name { get; set; } = "";
        public string TextString = "", TagString = "", Linetype = "BYLAYER";
        public double Radius, StartAngle, EndAngle, Rotation, Height, Width, Elevation;
        public bool Closed, ViewportOn, Is3D;
        public int Color = 256;
        private static int handles;
        /// <summary>The entity's handle, a hexadecimal number given in creation order.</summary>
        public readonly string Handle = (++handles).ToString("X");

        internal Entity(string type, double[] pts = null) { Type = type; Pts = pts ?? new double[3]; }

        public string ObjectName => kinds.TryGetValue(Type, out var k) ? k.Item1 : "AcDb" + Type;
        public string EntityName => Type == "POLYLINE" && Is3D ? "AcDb3dPolyline" : ObjectName;
        public int EntityType => Type == "POLYLINE" && Is3D ? 2 : kinds.TryGetValue(Type, out var k) ? k.Item2 : 0;
        internal int Stride => Type == "LWPOLYLINE" ? 2 : 3;

        public object Coordinates { get => Pts.Clone(); set => Pts = Geometry.Dbl(value); }
        public double[] Center { get => Point(0); set => Array.Copy(Geometry.Pt(value), Pts, 3); }
        public double[] InsertionPoint { get => Point(0); set => Array.Copy(Geometry.Pt(value), Pts, 3); }
        public double[] StartPoint => Type == "ARC" ? OnArc(StartAngle) : Point(0);
        public double[] EndPoint => Type == "ARC" ? OnArc(EndAngle) : Point(Pts.Length / Stride - 1);

        private double[] Point(int i)
        {
            int s = Stride;
            return new[] { Pts[i * s], Pts[i * s + 1], s == 3 ? Pts[i * s + 2] : Elevation };
        }
        private double[] OnArc(double a) => new[] { Pts[0] + Radius * Math.Cos(a), Pts[1] + Radius * Math.Sin(a), Pts[2] };

        public double ArcLength => Radius * (((EndAngle - StartAngle) % (2 * Math.PI) + 2 * Math.PI) % (2 * Math.PI));

        /// <summary>A line's or polyline's length, a bulged segment measured along its arc.</summary>
        public double Length
        {
            get
            {
                int n = Pts.Length / Stride, last = Closed ? n : n - 1;
                double sum = 0;
                for (int i = 0; i < last; i++)
                {
                    double[] a = Point(i), b = Point((i + 1) % n);
                    double chord = Math.Sqrt((b[0] - a[0]) * (b[0] - a[0]) + (b[1] - a[1]) * (b[1] - a[1]) + (b[2] - a[2]) * (b[2] - a[2]));
                    double angle = 4 * Math.Atan(GetBulge(i));
                    sum += angle == 0 ? chord : Math.Abs(chord / (2 * Math.Sin(angle / 2)) * angle);
                }
                return sum;
            }
        }

        public double GetBulge(object index) { int i = Convert.ToInt32(index); return i < Bulges.Count ? Bulges[i] : 0; }
        public void SetBulge(object index, double bulge)
        {
            int i = Convert.ToInt32(index);
            while (Bulges.Count <= i) Bulges.Add(0);
            Bulges[i] = bulge;
        }

        public void Delete() => Owner?.Items.Remove(this);
        public void Erase() => Delete();
        public void Update() { }
        public void Display(bool on) => ViewportOn = on;
        public void ZoomExtents() { }
        public object[] GetAttributes() => Attributes.ToArray<object>();

        /// <summary>The segments of a polyline as lines, added beside it as the CAD does.</summary>
        public object[] Explode()
        {
            int n = Pts.Length / Stride;
            var parts = new List<object>();
            // Bulged segments come out as straight lines here, where the CAD gives arcs; any other
            // entity type is cut the same way into lines between its points instead of into its
            // own parts.
            for (int i = 0; i < (Closed ? n : n - 1); i++)
                parts.Add(Owner.Add(new Entity("LINE", Point(i).Concat(Point((i + 1) % n)).ToArray()) { Layer = Layer }));
            return parts.ToArray();
        }

        /// <summary>
        /// Both corners always get Z 0 here, and the box is the stored points widened by the
        /// radius, so an arc gets its whole circle's box; the CAD returns the object's real
        /// extents.
        /// </summary>
        public void GetBoundingBox(ref object minPoint, ref object maxPoint)
        {
            double[] b = Box();
            minPoint = new[] { b[0], b[1], 0.0 };
            maxPoint = new[] { b[2], b[3], 0.0 };
        }

        /// <summary>x min, y min, x max, y max.</summary>
        internal double[] Box()
        {
            int s = Stride;
            double r = Type == "CIRCLE" || Type == "ARC" ? Radius : 0;
            double[] b = { double.MaxValue, double.MaxValue, double.MinValue, double.MinValue };
            for (int i = 0; i + 1 < Pts.Length; i += s)
            {
                b[0] = Math.Min(b[0], Pts[i] - r); b[1] = Math.Min(b[1], Pts[i + 1] - r);
                b[2] = Math.Max(b[2], Pts[i] + r); b[3] = Math.Max(b[3], Pts[i + 1] + r);
            }
            return b;
        }

        /// <summary>Plan distance from a point to the entity's outline.</summary>
        internal double Distance(double[] p)
        {
            if (Type == "CIRCLE" || Type == "ARC") return Math.Abs(Math.Sqrt(Sq(p[0] - Pts[0]) + Sq(p[1] - Pts[1])) - Radius);
            int n = Pts.Length / Stride;
            double best = double.MaxValue;
            for (int i = 0; i < n; i++)
            {
                double[] a = Point(i), b = n == 1 ? a : Point(Math.Min(i + 1, n - 1));
                double dx = b[0] - a[0], dy = b[1] - a[1], len = dx * dx + dy * dy;
                double t = len == 0 ? 0 : Math.Max(0, Math.Min(1, ((p[0] - a[0]) * dx + (p[1] - a[1]) * dy) / len));
                best = Math.Min(best, Math.Sqrt(Sq(p[0] - a[0] - t * dx) + Sq(p[1] - a[1] - t * dy)));
            }
            return best;
        }
        private static double Sq(double x) => x * x;
    }

    internal static class Geometry
    {
        /// <summary>Any array of numbers (VB passes Double() or Object()) as doubles.</summary>
        public static double[] Dbl(object value)
        {
            if (value is IntelliCAD.Point p) return new[] { p.X, p.Y, p.Z };
            if (value is Array a) return a.Cast<object>().Select(Convert.ToDouble).ToArray();
            return new double[0];
        }

        /// <summary>A point as three doubles.</summary>
        public static double[] Pt(object value)
        {
            double[] d = Dbl(value);
            Array.Resize(ref d, 3);
            return d;
        }

        /// <summary>The entity a pick at point lands on: the nearest one that passes the filter.</summary>
        public static Entity Nearest(IEnumerable<Entity> entities, object point, object filterType = null, object filterData = null)
        {
            if (!(point is Array) && !(point is IntelliCAD.Point)) return null;
            double[] p = Pt(point);
            return entities.Where(e => Filter.Match(e, filterType, filterData)).OrderBy(e => e.Distance(p)).FirstOrDefault();
        }
    }
}
