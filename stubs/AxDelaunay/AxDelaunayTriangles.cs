// Stand-in for the Delaunay triangulation ActiveX control (AxDELAUNAYTRIANGLESLib.AxDelaunayTriangles).
// The code only places it on forms, so it is an empty control that takes the designer's calls.
using System.ComponentModel;
using System.Windows.Forms;

namespace AxDELAUNAYTRIANGLESLib
{
    public class AxDelaunayTriangles : Control, ISupportInitialize
    {
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
