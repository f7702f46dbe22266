// Stand-in for the CAD application (AutoCAD, ZWCAD, BricsCAD and the IntelliCAD types) that
// AutoCADControl starts through VB's CreateObject by ProgId and that AutoCADControl and Alrevan call late bound. It is a
// stand-in, not a CAD system: it keeps an in-memory drawing of what the calls add, answers picks
// and prompts from Input's queue and writes the drawing as DXF text. Only the members called.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;

namespace AcadStub
{
    /// <summary>A named collection; Item takes an index or a name (the callers' default member).</summary>
    [DefaultMember("Item")]
    public class Coll<T> : IEnumerable where T : class, INamed
    {
        internal readonly List<T> Items = new List<T>();

        public T Item(object index)
        {
            if (index is string name)
                foreach (T t in Items)
                    if (string.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase)) return t;
            if (!(index is string) && Convert.ToInt32(index) >= 0 && Convert.ToInt32(index) < Items.Count)
                return Items[Convert.ToInt32(index)];
            throw new COMException("Key not found", unchecked((int)0x8002000B));
        }

        // Spelt as AutoCADControl's C# (case-sensitive) calls it; VB finds it under any case.
        public int count => Items.Count;

        public IEnumerator GetEnumerator() => Items.ToArray().GetEnumerator();
    }

    public interface INamed { string Name { get; } }

    public class AcadApplication
    {
        private static int windows = 0x40000;
        public readonly Documents Documents;
        public Document ActiveDocument;
        public bool Visible;
        public int HWND = windows += 0x10;
        public int WindowState = 3;
        public readonly Preferences Preferences = new Preferences();
        public readonly Library Library = new Library();

        public AcadApplication()
        {
            Documents = new Documents(this);
            ActiveDocument = Documents.Add();
        }

        public AcadApplication Application => this;
        public string Path => System.IO.Path.GetDirectoryName(typeof(AcadApplication).Assembly.Location);
        public void ZoomExtents() { }
        public void ZoomAll() { }
        public void RunCommand(string command) => ActiveDocument?.SendCommand(command);
        public State GetAcadState() => new State();

        public void Quit()
        {
            foreach (Document d in Documents) d.Close();
            Visible = false;
        }

        public class State { public bool IsQuiescent = true; }
    }

    public class Preferences
    {
        public readonly PreferencesSystem System = new PreferencesSystem();
        public readonly PreferencesDisplay Display = new PreferencesDisplay();
    }
    public class PreferencesSystem { public bool SingleDocumentMode; }
    public class PreferencesDisplay { public int CursorSize = 5; }

    /// <summary>The IntelliCAD library object: makes points.</summary>
    public class Library : IntelliCAD.IIcadLibrary
    {
        public IntelliCAD.Point CreatePoint(double x, double y, double z) => new IntelliCAD.Point { X = x, Y = y, Z = z };
    }

    public class Documents : Coll<Document>
    {
        private readonly AcadApplication app;
        private int made;
        internal Documents(AcadApplication app) { this.app = app; }

        public Document Add(object template = null)
        {
            var d = new Document(app) { Name = "Drawing" + ++made + ".dwg" };
            Items.Add(d);
            return app.ActiveDocument = d;
        }

        public Document Open(string name, object readOnly = null)
        {
            if (!File.Exists(name)) throw new COMException("File not found: " + name, unchecked((int)0x80004005));
            Document d = Add();
            d.FullName = name; d.Name = System.IO.Path.GetFileName(name.Replace('\\', '/'));
            try { Dxf.Read(d, d.ModelSpace, name, new double[3], 1); } catch (Exception) { } // not DXF text: an empty drawing
            d.Saved = true;
            return d;
        }

        internal void Closed(Document d)
        {
            Items.Remove(d);
            if (app.ActiveDocument == d) app.ActiveDocument = Items.Count > 0 ? Items[Items.Count - 1] : null;
        }
    }

    // The application classes under the ProgIds that AutoCADControl creates.
    [ComVisible(true), ProgId("AutoCAD.Application.24.3")] public class AcadApplication243 : AcadApplication { }
    [ComVisible(true), ProgId("AutoCAD.Application.24.2")] public class AcadApplication242 : AcadApplication { }
    [ComVisible(true), ProgId("AutoCAD.Application.24.1")] public class AcadApplication241 : AcadApplication { }
    [ComVisible(true), ProgId("AutoCAD.Application.24")] public class AcadApplication24 : AcadApplication { }
    [ComVisible(true), ProgId("AutoCAD.Application.23.1")] public class AcadApplication231 : AcadApplication { }
    [ComVisible(true), ProgId("AutoCAD.Application.23")] public class AcadApplication23 : AcadApplication { }
    [ComVisible(true), ProgId("AutoCAD.Application.22")] public class AcadApplication22 : AcadApplication { }
    [ComVisible(true), ProgId("AutoCAD.Application.21")] public class AcadApplication21 : AcadApplication { }
    [ComVisible(true), ProgId("ZWCAD.Application.2024")] public class ZwcadApplication2024 : AcadApplication { }
    [ComVisible(true), ProgId("ZWCAD.Application.2023")] public class ZwcadApplication2023 : AcadApplication { }
    [ComVisible(true), ProgId("ZWCAD.Application.2022")] public class ZwcadApplication2022 : AcadApplication { }
    [ComVisible(true), ProgId("ZWCAD.Application.2021")] public class ZwcadApplication2021 : AcadApplication { }
    [ComVisible(true), ProgId("ZWCAD.Application.2020")] public class ZwcadApplication2020 : AcadApplication { }
    [ComVisible(true), ProgId("BricscadApp.AcadApplication")] public class BricscadApplication : AcadApplication { }
}

namespace IntelliCAD
{
    // The IntelliCAD types that Alrevan declares.
    public class Application : AcadStub.AcadApplication { }

    public interface IIcadLibrary
    {
        Point CreatePoint(double x, double y, double z);
    }

    public class Point
    {
        public double X, Y, Z;
        // A picked point comes back as an array of Double; a variable of this type takes it.
        public static implicit operator Point(double[] p) => new Point { X = p[0], Y = p[1], Z = p.Length > 2 ? p[2] : 0 };
    }

    public struct Solid
    {
        public int x1, y1, x2, y2, x3, y3, x4, y4;
    }
}
