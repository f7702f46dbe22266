using System.Windows.Forms;

namespace AxArcViewShapeFileOCX_zaltazo {
    /// <summary>
    /// Data for ShapeCreated: the record number, held in a public field that handlers read
    /// directly.
    /// </summary>
    public class __ShapeFiles_ShapeCreatedEvent {
        public int recordNumber;
        public __ShapeFiles_ShapeCreatedEvent(int recordNumber) {
            this.recordNumber = recordNumber;
        }
    }
}
