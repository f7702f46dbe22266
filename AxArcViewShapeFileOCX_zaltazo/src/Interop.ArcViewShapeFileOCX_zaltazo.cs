namespace AxArcViewShapeFileOCX_zaltazo {
    public class __ShapeFiles_ShapeOpenedEvent {
        public string fileName;
        /// <summary>
        /// Stores the given name unchanged, with no check for null or empty.
        /// </summary>
        public __ShapeFiles_ShapeOpenedEvent(string fileName) {
            this.fileName = fileName;
        }
    }
}
