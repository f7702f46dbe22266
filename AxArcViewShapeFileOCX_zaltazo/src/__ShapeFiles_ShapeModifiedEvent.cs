using System.Windows.Forms;

namespace AxArcViewShapeFileOCX_zaltazo {
    /// <summary>
    /// Data for ShapeModified: the record number, plus changeCollection passed as a plain string.
    /// </summary>
    public class __ShapeFiles_ShapeModifiedEvent {
        public int recordNumber;
        public string changeCollection;
        public __ShapeFiles_ShapeModifiedEvent(int recordNumber, string changeCollection) {
            this.recordNumber = recordNumber;
            this.changeCollection = changeCollection;
        }
    }
}
