// Stand-in for the CAD application's drawing files: the drawing is written as DXF text (ENTITIES
// section only) and DXF text is read back for Open and Import. Not a DWG reader or writer.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace AcadStub
{
    internal static class Dxf
    {
        private const double Deg = 180 / Math.PI;

        public static string Write(Block space)
        {
            var w = new StringBuilder();
            void G(int code, object value) => w.Append(code).Append('\n').Append(Convert.ToString(value, CultureInfo.InvariantCulture)).Append('\n');
            void P(int code, double[] p) { G(code, p[0]); G(code + 10, p[1]); G(code + 20, p[2]); }
            // Only an ENTITIES section is written, with no HEADER, TABLES or BLOCKS, so the
            // document's blocks and layer settings are not saved, and an INSERT written here names
            // a block that the file does not define.
            G(0, "SECTION"); G(2, "ENTITIES");
            foreach (Entity e in space.Items)
            {
                G(0, e.Type); G(8, e.Layer);
                if (e.Color != 256) G(62, e.Color);
                int n = e.Pts.Length / e.Stride;
                switch (e.Type)
                {
                    case "LWPOLYLINE":
                        G(90, n); G(70, e.Closed ? 1 : 0); G(38, e.Elevation);
                        for (int i = 0; i < n; i++) { G(10, e.Pts[2 * i]); G(20, e.Pts[2 * i + 1]); if (e.GetBulge(i) != 0) G(42, e.GetBulge(i)); }
                        break;
                    case "POLYLINE":
                        G(66, 1); G(70, (e.Closed ? 1 : 0) | (e.Is3D ? 8 : 0)); P(10, new double[3]);
                        for (int i = 0; i < n; i++)
                        {
                            G(0, "VERTEX"); G(8, e.Layer); P(10, e.Pts.Skip(3 * i).Take(3).ToArray());
                            if (e.GetBulge(i) != 0) G(42, e.GetBulge(i));
                        }
                        G(0, "SEQEND"); G(8, e.Layer);
                        break;
                    default:
                        for (int i = 0; i < n; i++) P(10 + i, e.Pts.Skip(3 * i).Take(3).ToArray());
                        if (e.Type == "TEXT" || e.Type == "MTEXT") { G(40, e.Height); G(1, e.TextString); G(50, e.Rotation * Deg); }
                        if (e.Type == "CIRCLE" || e.Type == "ARC") G(40, e.Radius);
                        if (e.Type == "ARC") { G(50, e.StartAngle * Deg); G(51, e.EndAngle * Deg); }
                        if (e.Type == "VIEWPORT") { G(40, e.Width); G(41, e.Height); }
                        if (e.Type == "INSERT")
                        {
                            G(2, e.Name); G(50, e.Rotation * Deg);
                            if (e.Attributes.Count > 0)
                            {
                                G(66, 1);
                                foreach (Entity a in e.Attributes) { G(0, "ATTRIB"); G(8, a.Layer); P(10, a.Pts); G(40, a.Height); G(1, a.TextString); G(2, a.TagString); }
                                G(0, "SEQEND"); G(8, e.Layer);
                            }
                        }
                        break;
                }
            }
            G(0, "ENDSEC"); G(0, "EOF");
            return w.ToString();
        }

        /// <summary>Adds the ENTITIES of a DXF file to space, and its BLOCKS as blocks of the document.</summary>
        public static void Read(Document doc, Block space, string fileName, double[] at, double scale)
        {
            string[] lines = File.ReadAllLines(fileName);
            var groups = new List<(int, string)>();
            for (int i = 0; i + 1 < lines.Length; i += 2) groups.Add((int.Parse(lines[i].Trim()), lines[i + 1].Trim()));
            Block target = null;
            Entity owner = null; // the POLYLINE or INSERT that VERTEX and ATTRIB belong to
            for (int i = 0; i < groups.Count; i++)
            {
                if (groups[i].Item1 != 0) continue;
                string type = groups[i].Item2;
                var g = new List<(int, string)>();
                while (i + 1 < groups.Count && groups[i + 1].Item1 != 0) g.Add(groups[++i]);
                string S(int code) => g.Where(x => x.Item1 == code).Select(x => x.Item2).FirstOrDefault();
                double D(int code) => double.Parse(S(code) ?? "0", CultureInfo.InvariantCulture);
                double[] Pt(int code) => new[] { at[0] + scale * D(code), at[1] + scale * D(code + 10), at[2] + scale * D(code + 20) };

                if (type == "SECTION") target = S(2) == "ENTITIES" ? space : null;
                else if (type == "BLOCK") target = S(2).StartsWith("*") ? null : AddBlock(doc, S(2));
                else if (type == "ENDBLK" || type == "ENDSEC" || type == "SEQEND") owner = null;
                else if (type == "VERTEX" && owner != null)
                {
                    owner.Pts = owner.Pts.Concat(Pt(10)).ToArray();
                    owner.SetBulge(owner.Pts.Length / 3 - 1, D(42));
                }
                else if (type == "ATTRIB" && owner != null)
                    owner.Attributes.Add(new Entity(type, Pt(10)) { Layer = S(8) ?? "0", Height = scale * D(40), TextString = S(1) ?? "", TagString = S(2) ?? "" });
                else if (target != null && type != "EOF")
                {
                    // Codes not listed below, such as extrusion (210), are not read, so every
                    // entity is taken as drawn in world coordinates.
                    var e = new Entity(type, Pt(10)) { Layer = S(8) ?? "0", Color = S(62) == null ? 256 : (int)D(62) };
                    e.Closed = ((int)D(70) & 1) == 1;
                    switch (type)
                    {
                        case "LWPOLYLINE":
                            e.Elevation = D(38);
                            var xy = new List<double>();
                            foreach (var (code, value) in g.Where(x => x.Item1 == 10 || x.Item1 == 20 || x.Item1 == 42))
                            {
                                double v = double.Parse(value, CultureInfo.InvariantCulture);
                                if (code == 42) e.SetBulge(xy.Count / 2 - 1, v);
                                else xy.Add((code == 10 ? at[0] : at[1]) + scale * v);
                            }
                            e.Pts = xy.ToArray();
                            break;
                        case "POLYLINE": e.Pts = new double[0]; e.Is3D = ((int)D(70) & 8) == 8; owner = e; break;
                        case "INSERT": e.Name = S(2); e.Rotation = D(50) / Deg; if (S(66) == "1") owner = e; break;
                        case "LINE": e.Pts = e.Pts.Concat(Pt(11)).ToArray(); break;
                        case "SOLID": case "3DFACE": e.Pts = e.Pts.Concat(Pt(11)).Concat(Pt(12)).Concat(Pt(13)).ToArray(); break;
                        case "CIRCLE": case "ARC": e.Radius = scale * D(40); e.StartAngle = D(50) / Deg; e.EndAngle = D(51) / Deg; break;
                        case "TEXT": case "MTEXT": e.Height = scale * D(40); e.TextString = S(1) ?? ""; e.Rotation = D(50) / Deg; break;
                        case "VIEWPORT": e.Width = scale * D(40); e.Height = scale * D(41); break;
                    }
                    target.Add(e);
                }
            }
        }

        private static Block AddBlock(Document doc, string name)
        {
            Block b = doc.Blocks.Items.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
            if (b == null) doc.Blocks.Items.Add(b = new Block(doc, name));
            return b;
        }
    }
}
