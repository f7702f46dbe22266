using System.Windows.Forms;

namespace AxArcViewShapeFileOCX_zaltazo {
    /// <summary>
    /// Data for ShapeDeleted: the record number, held in a public field that handlers read
    /// directly.
    /// </summary>
    public class __ShapeFiles_ShapeDeletedEvent {
        public int recordNumber;
        public __ShapeFiles_ShapeDeletedEvent(int recordNumber) {
            this.recordNumber = recordNumber;
        }
    }
}
