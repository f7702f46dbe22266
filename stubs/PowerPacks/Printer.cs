// Stand-in for the VB6 Printer object of Visual Basic PowerPacks
// (Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer). Printing is not done:
// the calls are accepted and nothing reaches a printer. The members are shared so that the
// code's calls through the type name (Printer.Print) and through an instance both compile.
using System.Drawing;

namespace Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
{
    public class Printer
    {
        public static void Print(params object[] args) { }
        public static void PrintLine() { }
        public static void SetFont(string name, float size, FontStyle style) { }
    }
}
