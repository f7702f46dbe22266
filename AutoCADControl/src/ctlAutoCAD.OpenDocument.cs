namespace AutoCADControl
{
    using System;
    using System.Security.Permissions;
    using System.Windows.Forms;

    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {
        /// <summary>
        /// Sets the active layer to be the given layer in the given document
        /// </summary>
        /// <param name="NewDocument"></param>
        /// <param name="LayerName"></param>
        public void SetActiveLayerNewDocument(ref dynamic NewDocument, string LayerName) {
            try {
                // Any exception from this lookup, not only a missing layer, sends control to the
                // create path below.
                NewDocument.ActiveLayer = NewDocument.Layers.Item(LayerName);
            }
            catch (System.Exception) {
                // A failure to add or fetch the layer here is not caught and reaches the caller.
                NewDocument.Database.Layers.Add(LayerName);
                NewDocument.ActiveLayer = NewDocument.Layers.Item(LayerName);
            }
        }


        /// <summary>
        /// Opens a new document in AutocCAD with the given name
        /// </summary>
        /// <param name="DocumentName"></param>
        /// <returns></returns>
        public object OpenDocument(string DocumentName) {
            object NewDocument = null;
            try {
                NewDocument = AcadApp.Application.Documents.Open(DocumentName);
            }
            catch (System.Exception) { }
            // Null when opening failed for any reason, since the exception is swallowed.
            return NewDocument;
        }
    }
}
