// Stand-in for the CAD application's user input (the document's Utility object): what the user
// would pick or type is taken from a queue that a test fills (Input.Add) or, for a try by hand,
// from the file that the environment variable ACADSTUB_INPUT names (one answer a line: "x,y[,z]"
// for a point, ESC for the Esc key, anything else is typed text). Nothing queued answers as Esc.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace AcadStub
{
    public static class Input
    {
        /// <summary>Queued in place of an answer: the user presses Esc.</summary>
        public static readonly object Esc = new object();
        private static readonly Queue<object> answers = new Queue<object>();
        private static bool fileRead;
        /// <summary>Every prompt shown, in order.</summary>
        public static readonly List<string> Prompts = new List<string>();

        /// <summary>Queues answers: double[] points, strings, entities (or arrays of them), Esc.</summary>
        public static void Add(params object[] items) { foreach (object o in items) answers.Enqueue(o); }

        public static void Clear() { answers.Clear(); Prompts.Clear(); }

        internal static object Take(object prompt)
        {
            if (prompt is string p && p != "") Prompts.Add(p);
            if (answers.Count == 0 && !fileRead)
            {
                fileRead = true;
                string file = Environment.GetEnvironmentVariable("ACADSTUB_INPUT");
                if (!string.IsNullOrEmpty(file) && File.Exists(file)) Add(File.ReadAllLines(file).Select(Parse).ToArray());
            }
            object answer = answers.Count > 0 ? answers.Dequeue() : Esc;
            Key(answer == Esc);
            if (answer == Esc) throw new COMException("Input cancelled (Esc)", unchecked((int)0x80020009));
            return answer;
        }

        private static object Parse(string line)
        {
            if (line.Trim().Equals("ESC", StringComparison.OrdinalIgnoreCase)) return Esc;
            string[] parts = line.Split(',');
            double[] p = new double[3];
            for (int i = 0; i < parts.Length; i++)
                if (parts.Length < 2 || parts.Length > 3 || !double.TryParse(parts[i], NumberStyles.Float, CultureInfo.InvariantCulture, out p[i])) return line;
            return p;
        }

        // The Esc key as the program reads it (GetAsyncKeyState) from the Windows stand-in, when it is loaded.
        [DllImport("libwinapi.so")] private static extern void stub_set_key(int vk, int down);
        private static void Key(bool escDown)
        {
            try { stub_set_key(27, escDown ? 1 : 0); } catch (Exception) { }
        }
    }

    public class Utility
    {
        private readonly Document doc;
        private string lastInput = "";
        internal Utility(Document doc) { this.doc = doc; }

        public void InitializeUserInput(object bits, object keywords = null) { }
        public void Prompt(object message) => Input.Prompts.Add(Convert.ToString(message));

        /// <summary>A picked point; typed text instead raises the keyword error and GetInput returns it.</summary>
        public object GetPoint(object basePoint = null, object prompt = null)
        {
            object answer = Input.Take(prompt);
            if (answer is string s)
            {
                lastInput = s;
                throw new COMException("User input is a keyword", unchecked((int)0x80004005));
            }
            return Geometry.Pt(answer);
        }

        public string GetString(object hasSpaces, object prompt = null) => Text(Input.Take(prompt));
        public string GetKeyword(object prompt = null) => Text(Input.Take(prompt));
        public string GetInput() => lastInput;

        /// <summary>The picked entity: a queued entity, or the one nearest a queued point.</summary>
        public void GetEntity(ref object entity, ref object pickedPoint, object prompt = null)
        {
            object answer = Input.Take(prompt);
            Entity e = answer as Entity ?? Geometry.Nearest(doc.ModelSpace.Items, answer);
            if (e == null) throw new COMException("Nothing picked", unchecked((int)0x80020009));
            entity = e;
            pickedPoint = answer is Entity ? e.StartPoint : Geometry.Pt(answer);
        }

        private static string Text(object answer)
        {
            return answer is double[] p ? string.Join(",", p.Select(x => x.ToString(CultureInfo.InvariantCulture))) : Convert.ToString(answer);
        }
    }
}
