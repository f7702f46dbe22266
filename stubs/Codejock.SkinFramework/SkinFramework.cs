// Stand-in for the Codejock SkinFramework ActiveX control (XtremeSkinFramework, AxXtremeSkinFramework).
// Not the real library: no skin is loaded or drawn; windows keep the system look.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace XtremeSkinFramework
{
    public enum XTPColorManagerColor { COLOR_3DFACE = 15 }
}

namespace AxXtremeSkinFramework
{
    using XtremeSkinFramework;

    public class AxSkinFramework : Control, ISupportInitialize
    {
        public AxSkinFramework() { Visible = false; }
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
        public void LoadSkin(string Path, string IniFileName) { }
        public void ApplyWindow(int hWnd) { }
        /// <summary>The colour the skin gives an element; without a skin, the system colour.</summary>
        public Color GetColor(XTPColorManagerColor Index) => SystemColors.Control;
    }
}
