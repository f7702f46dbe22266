// Stand-in for the CAD application's drawing objects (documents, layers, blocks, entities, layouts,
// selection sets); a plain in-memory model of what the callers add, not a CAD system.
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

namespace AcadStub
{
    public class Document : INamed
    {
        public readonly AcadApplication Application;
        public string Name { get; set; }
        public string FullName = "";
        public bool Saved = true;
        public int WindowState = 3;
        public bool MSpace = true;
        public readonly Layers Layers;
        public readonly Blocks Blocks = new Blocks();
        public readonly Layouts Layouts = new Layouts();
        public readonly SelectionSets SelectionSets = new SelectionSets();
        public readonly Utility Utility;
        public Layer ActiveLayer;
        public Layout ActiveLayout;
        public object ActivePViewport;
        public readonly Entity ActiveViewport = new Entity("VIEWPORT");
        public readonly TextStyle ActiveTextStyle = new TextStyle();
        /// <summary>The commands sent to the command line, in order (recorded, not run).</summary>
        public readonly List<string> Commands = new List<string>();
        private readonly Dictionary<string, object> variables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        private SelectionSet active;

        internal Document(AcadApplication app)
        {
            Application = app;
            Layers = new Layers(this);
            SelectionSets.Doc = this;
            ActiveLayer = Layers.Add("0");
            Blocks.Items.Add(new Block(this, "*Model_Space"));
            Blocks.Items.Add(new Block(this, "*Paper_Space"));
            ActiveLayout = Layouts.Add("Model");
            Utility = new Utility(this);
        }

        public Block ModelSpace => Blocks.Item("*Model_Space");
        public Block PaperSpace => Blocks.Item("*Paper_Space");
        public Document Database => this;
        public string WindowTitle => Name;
        public string Path => System.IO.Path.GetDirectoryName(FullName.Replace('\\', '/'));
        public SelectionSet ActiveSelectionSet => active ?? (active = new SelectionSet(this, "ActiveSelectionSet"));

        public void SetVariable(string name, object value) => variables[name] = value;
        public object GetVariable(string name) => variables.TryGetValue(name, out object v) ? v : 0;
        public void SendCommand(string command) => Commands.Add(command);
        public void Regen(object which = null) { }
        public void ZoomExtents() { }

        /// <summary>A new drawing; in single-document mode (SDI 1) it takes this one's place.</summary>
        public Document New(string template) => Replace(Application.Documents.Add(template));
        public Document Open(string name) => Replace(Application.Documents.Open(name));
        private Document Replace(Document d)
        {
            if (Convert.ToInt32(GetVariable("SDI")) == 1) Close();
            return Application.ActiveDocument = d;
        }

        public void Close(object saveChanges = null, object fileName = null)
        {
            if (saveChanges is bool save && save) SaveAs(fileName as string ?? FullName);
            Application.Documents.Closed(this);
        }

        public void Save() => SaveAs(FullName);

        /// <summary>Writes the model space entities as DXF text, whatever the file name says.</summary>
        public void SaveAs(string fileName, object type = null, object options = null)
        {
            File.WriteAllText(fileName, Dxf.Write(ModelSpace));
            FullName = fileName; Name = System.IO.Path.GetFileName(fileName.Replace('\\', '/'));
            Saved = true;
        }

        /// <summary>Adds the entities of a DXF file to model space, moved to point and scaled.</summary>
        public object Import(string fileName, object insertionPoint, double scale)
        {
            Dxf.Read(this, ModelSpace, fileName, Geometry.Pt(insertionPoint), scale);
            Saved = false;
            return this;
        }

        internal Layer LayerNamed(string name)
        {
            return Layers.Items.FirstOrDefault(l => string.Equals(l.Name, name, StringComparison.OrdinalIgnoreCase)) ?? Layers.Add(name);
        }
    }

    public class TextStyle { public string Name = "Standard"; public string FontFile = "txt.shx"; }

    public class LayerBase
    {
        internal int colour = 7;
        // Spelt as AutoCADControl's C# calls it beside Color; VB binds to Color.
        public int color { get => colour; set => colour = value; }
    }

    public class Layer : LayerBase, INamed
    {
        private readonly Document doc;
        private string name;
        public bool Lock, LayerOn = true, Freeze;
        public string Linetype = "Continuous";
        public int Lineweight = -3;
        internal Layer(Document doc, string name) { this.doc = doc; this.name = name; }

        public int Color { get => colour; set => colour = value; }

        /// <summary>Renaming a layer moves its entities with it.</summary>
        public string Name
        {
            get => name;
            set
            {
                foreach (Block b in doc.Blocks) foreach (Entity e in b.Items) if (e.Layer == name) e.Layer = value;
                name = value;
            }
        }
    }

    public class Layers : Coll<Layer>
    {
        private readonly Document doc;
        internal Layers(Document doc) { this.doc = doc; }

        public Layer Add(string name)
        {
            Layer l = Items.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
            if (l == null) Items.Add(l = new Layer(doc, name));
            return l;
        }
    }

    public class Blocks : Coll<Block> { }

    /// <summary>A block: model space, paper space or a block read from a DXF file.</summary>
    public class Block : Coll<Entity>, INamed
    {
        internal readonly Document Doc;
        public string Name { get; }
        internal Block(Document doc, string name) { Doc = doc; Name = name; }

        public Entity AddLine(object start, object end) => Add(new Entity("LINE", Geometry.Pt(start).Concat(Geometry.Pt(end)).ToArray()));
        public Entity AddPolyline(object vertices) => Add(new Entity("POLYLINE", Geometry.Dbl(vertices)));
        public Entity AddLightWeightPolyline(object vertices) => Add(new Entity("LWPOLYLINE", Geometry.Dbl(vertices)));
        public Entity AddPViewport(object center, double width, double height) => Add(new Entity("VIEWPORT", Geometry.Pt(center)) { Width = width, Height = height });

        public void Delete() => Doc.Blocks.Items.Remove(this);

        internal Entity Add(Entity e)
        {
            e.Owner = this;
            if (e.Layer == null) e.Layer = Doc.ActiveLayer.Name;
            Doc.LayerNamed(e.Layer);
            Items.Add(e);
            Doc.Saved = false;
            return e;
        }
    }

    public class Layout : INamed { public string Name { get; set; } public int PaperUnits; }
    public class Layouts : Coll<Layout> { public Layout Add(string name) { var l = new Layout { Name = name }; Items.Add(l); return l; } }

    public class SelectionSets : Coll<SelectionSet>
    {
        internal Document Doc;

        public SelectionSet Add(string name)
        {
            if (Items.Any(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)))
                throw new COMException("Duplicate record name", unchecked((int)0x80200004));
            var set = new SelectionSet(Doc, name);
            Items.Add(set);
            return set;
        }
    }

    public class SelectionSetBase : DynamicObject
    {
        // Spelt as AutoCADControl's C# calls it beside Select; VB binds to Select.
        public void select(int mode, object point1 = null, object point2 = null, object filterType = null, object filterData = null)
            => ((SelectionSet)this).Select(mode, point1, point2, filterType, filterData);
    }

    /// <summary>A selection set over the document's model space entities.</summary>
    [DefaultMember("Item")]
    public class SelectionSet : SelectionSetBase, System.Collections.IEnumerable, INamed
    {
        private readonly Document doc;
        private readonly List<Entity> items = new List<Entity>();
        public string Name { get; }
        internal SelectionSet(Document doc, string name) { this.doc = doc; Name = name; }

        public Entity Item(object index) => items[Convert.ToInt32(index)];
        public int count => items.Count;
        public System.Collections.IEnumerator GetEnumerator() => items.ToArray().GetEnumerator();
        public void Clear() => items.Clear();
        public void Delete() { items.Clear(); doc.SelectionSets.Items.Remove(this); }
        public void Erase() { foreach (Entity e in items) e.Delete(); items.Clear(); }

        /// <summary>Mode 0 window, 1 or 8 crossing, any other mode every entity; then the filter.</summary>
        public void Select(int mode, object point1 = null, object point2 = null, object filterType = null, object filterData = null)
        {
            double[] a = mode == 0 || mode == 1 || mode == 8 ? Geometry.Pt(point1) : null, b = a == null ? null : Geometry.Pt(point2);
            foreach (Entity e in doc.ModelSpace.Items)
            {
                if (a != null)
                {
                    double[] box = e.Box();
                    double x0 = Math.Min(a[0], b[0]), x1 = Math.Max(a[0], b[0]), y0 = Math.Min(a[1], b[1]), y1 = Math.Max(a[1], b[1]);
                    bool inside = box[0] >= x0 && box[2] <= x1 && box[1] >= y0 && box[3] <= y1;
                    bool crossing = box[0] <= x1 && box[2] >= x0 && box[1] <= y1 && box[3] >= y0;
                    if (!(mode == 0 ? inside : crossing)) continue;
                }
                AddIf(e, filterType, filterData);
            }
        }

        /// <summary>The user picks: the queued answer is an entity, an array of entities or a point.</summary>
        public void SelectOnScreen(object filterType = null, object filterData = null)
        {
            object answer = Input.Take("Select objects:");
            if (answer is System.Collections.IEnumerable list && !(answer is double[]) && !(answer is string))
                foreach (object e in list) AddIf(e as Entity, filterType, filterData);
            else AddIf(answer as Entity ?? Geometry.Nearest(doc.ModelSpace.Items, answer, filterType, filterData), filterType, filterData);
        }

        public void SelectAtPoint(object point, object filterType = null, object filterData = null)
            => AddIf(Geometry.Nearest(doc.ModelSpace.Items, point, filterType, filterData), filterType, filterData);

        private void AddIf(Entity e, object filterType, object filterData)
        {
            if (e != null && !items.Contains(e) && Filter.Match(e, filterType, filterData)) items.Add(e);
        }

        // AutoCADControl's C# reads items as set(i), which a COM set answers with its default member.
        public override bool TryInvoke(InvokeBinder binder, object[] args, out object result)
        {
            result = Item(args[0]);
            return true;
        }
    }

    /// <summary>Selection filters: group codes 0 (type), 8 (layer), 2 (block name), -4 operators.</summary>
    internal static class Filter
    {
        public static bool Match(Entity e, object types, object values)
        {
            if (!(types is Array t) || !(values is Array v)) return true;
            int i = 0;
            return Group(e, t, v, ref i, false);
        }

        private static bool Group(Entity e, Array t, Array v, ref int i, bool or)
        {
            bool result = !or;
            while (i < t.Length)
            {
                int code = Convert.ToInt32(t.GetValue(i));
                string value = Convert.ToString(v.GetValue(i++));
                bool r;
                if (code == -4)
                {
                    string op = value.ToLowerInvariant();
                    if (op.EndsWith(">")) return result;
                    r = Group(e, t, v, ref i, op == "<or");
                    if (op == "<not") r = !r;
                }
                else r = code == 0 ? Like(e.Type, value) : code == 8 ? Like(e.Layer, value) : code == 2 ? Like(e.Name, value) : true;
                result = or ? result || r : result && r;
            }
            return result;
        }

        /// <summary>The CAD's wild-card match: a comma list of patterns with * ? # @.</summary>
        public static bool Like(string s, string pattern)
        {
            return pattern.Split(',').Any(p => System.Text.RegularExpressions.Regex.IsMatch(s ?? "", "^" +
                System.Text.RegularExpressions.Regex.Escape(p.Trim()).Replace(@"\*", ".*").Replace(@"\?", ".").Replace(@"\#", "[0-9]").Replace("@", "[A-Za-z]") + "$",
                System.Text.RegularExpressions.RegexOptions.IgnoreCase));
        }
    }
}
