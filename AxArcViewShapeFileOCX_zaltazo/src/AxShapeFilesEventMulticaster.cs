/*
 * Turns each callback that arrives through the __ShapeFiles interface into a .NET event on an
 * AxShapeFiles instance. Each handler packs its arguments into one of the EventArgs classes below
 * and passes it to the parent's matching Raise method. The parent is stored once at construction
 * and shared by every handler.
 */
using System;
using System.Runtime.InteropServices;

namespace AxArcViewShapeFileOCX_zaltazo
{
    /// <summary>
    /// Handler signatures for the forwarded events; each takes the sender plus the matching
    /// argument class defined at the end of this file.
    /// </summary>
    public delegate void __ShapeFiles_ShapeCreatedEventHandler(object sender, __ShapeFiles_ShapeCreatedEvent e);
    public delegate void __ShapeFiles_ShapeDeletedEventHandler(object sender, __ShapeFiles_ShapeDeletedEvent e);
    public delegate void __ShapeFiles_ShapeModifiedEventHandler(object sender, __ShapeFiles_ShapeModifiedEvent e);
    public delegate void __ShapeFiles_ShapeOpenedEventHandler(object sender, __ShapeFiles_ShapeOpenedEvent e);

    // This class intercepts the events raised by CoClass and redispatches it as a System.Windows.Forms.Control event
    [ClassInterface(ClassInterfaceType.None)]
    public class AxShapeFilesEventMulticaster : ArcViewShapeFileOCX_zaltazo.__ShapeFiles
    {
        private AxShapeFiles parent;

        /// <summary>
        /// The parent must be non-null, because every handler dereferences it without a check.
        /// </summary>
        public AxShapeFilesEventMulticaster(AxShapeFiles parent)
        {
            this.parent = parent;
        }

        public virtual void ShapeCreated(int recordNumber)
        {
            //Handle the event
            __ShapeFiles_ShapeCreatedEvent e = new __ShapeFiles_ShapeCreatedEvent(recordNumber);
            // The parent is passed as sender instead of this multicaster, so subscribers see the
            // control that exposes the event.
            parent.RaiseOnShapeCreated(parent, e);
        }

        public virtual void ShapeDeleted(int recordNumber)
        {
            //Handle the event
            __ShapeFiles_ShapeDeletedEvent e = new __ShapeFiles_ShapeDeletedEvent(recordNumber);
            parent.RaiseOnShapeDeleted(parent, e);
        }

        public virtual void ShapeModified(int recordNumber, string changeCollection)
        {
            //Handle the event
            __ShapeFiles_ShapeModifiedEvent e = new __ShapeFiles_ShapeModifiedEvent(recordNumber, changeCollection);
            // changeCollection is handed on unchanged; nothing here parses or checks it.
            parent.RaiseOnShapeModified(parent, e);
        }

        public virtual void ShapeOpened(string fileName)
        {
            //Handle the event
            __ShapeFiles_ShapeOpenedEvent e = new __ShapeFiles_ShapeOpenedEvent(fileName);
            parent.RaiseOnShapeOpened(parent, e);
        }

        public virtual void ShapePacked()
        {
            //Handle the event
            System.EventArgs e = new System.EventArgs();
            // This callback carries no data, so a plain EventArgs instance is passed.
            parent.RaiseOnShapePacked(parent, e);
        }
    }

    // Wrapper classes to encapsulate event arguments
    public class __ShapeFiles_ShapeCreatedEvent : System.EventArgs {
        /// <summary>
        /// These are public fields rather than properties, so handlers read them directly, for
        /// example e.recordNumber.
        /// </summary>
        public int recordNumber;
        public __ShapeFiles_ShapeCreatedEvent(int recordNumber) { this.recordNumber = recordNumber;  }
    }
    public class __ShapeFiles_ShapeDeletedEvent : System.EventArgs {
        public int recordNumber;
        public __ShapeFiles_ShapeDeletedEvent(int recordNumber) { this.recordNumber = recordNumber;  }
    }
    public class __ShapeFiles_ShapeModifiedEvent : System.EventArgs {
        public int recordNumber;
        public string changeCollection;
        public __ShapeFiles_ShapeModifiedEvent(int recordNumber, string changeCollection) { this.recordNumber = recordNumber; this.changeCollection = changeCollection;  }
    }
    public class __ShapeFiles_ShapeOpenedEvent : System.EventArgs {
        public string fileName;
        public __ShapeFiles_ShapeOpenedEvent(string fileName) { this.fileName = fileName;  }
    }

}
