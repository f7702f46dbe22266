using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
namespace AxArcViewShapeFileOCX_zaltazo
{
    /// <summary>
    /// Keep this GUID identical to the one passed to the base constructor, because AxHost creates
    /// the control from the constructor string. With the default event set to ShapeCreated,
    /// double-clicking the control in the designer wires a ShapeCreated handler.
    /// </summary>
    [AxHost.Clsid("{b9eaf615-062e-4254-9da2-f5a91a29caec}")]
    [DefaultEvent("ShapeCreated")]
    
    [DesignTimeVisible(true)]
    public class AxShapeFiles : AxHost
    {
        
        /// <summary>
        /// This field is null until AttachInterfaces gets the control's interface, and it stays
        /// null if that cast fails. Every member below checks it and throws
        /// InvalidActiveXStateException instead of a NullReferenceException.
        /// </summary>
        private ArcViewShapeFileOCX_zaltazo._ShapeFiles ocx;
        
        /// <summary>
        /// The sink is kept in a field so it stays referenced for as long as the connection point
        /// delivers events to it.
        /// </summary>
        private AxShapeFilesEventMulticaster eventMulticaster;
        
        /// <summary>
        /// The cookie is null when CreateSink failed. DetachSink relies on its catch to absorb the
        /// resulting error.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// Pass the same GUID as the Clsid attribute.
        /// </summary>
        public AxShapeFiles() : 
                base("b9eaf615-062e-4254-9da2-f5a91a29caec")
        {
        }
        
        /// <summary>
        /// Every property in this class is read-only and is read from the running control, so
        /// Hidden keeps the designer from writing any of them into form code. Each DispId must
        /// equal the control's own dispatch id for that member.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027100)]
        public virtual string ShapeFileName
        {
            get
            {
                // This is reached when the member is used before the control has been created or
                // after attaching failed. The same guard and exception repeat in every member,
                // each naming its own member and invoke kind.
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ShapeFileName", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ShapeFileName;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027099)]
        public virtual ArcViewShapeFileOCX_zaltazo.eShapeType ShapeType
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ShapeType", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ShapeType;
            }
        }
        
        
        /// <summary>
        /// Browsable(false) hides this from the property grid. The object comes straight from the
        /// control with no wrapping.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027091)]
        public virtual ArcViewShapeFileOCX_zaltazo.ShapeFields ShapeFields
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ShapeFields", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ShapeFields;
            }
        }
        
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027090)]
        public virtual ArcViewShapeFileOCX_zaltazo.Vertices Vertices
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Vertices", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Vertices;
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027089)]
        public virtual ArcViewShapeFileOCX_zaltazo.Parts Parts
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Parts", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Parts;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027088)]
        public virtual int RecordCount
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("RecordCount", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RecordCount;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027087)]
        public virtual int CurrentRecord
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CurrentRecord", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CurrentRecord;
            }
        }
        
        /// <summary>
        /// The value is typed as object to match the control's declaration, so callers must convert
        /// it themselves.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027086)]
        public virtual object Area
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Area", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Area;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027085)]
        public virtual object CentroidX
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CentroidX", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CentroidX;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027084)]
        public virtual object CentroidY
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CentroidY", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CentroidY;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027083)]
        public virtual object Perimeter
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Perimeter", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Perimeter;
            }
        }
        
        /// <summary>
        /// The extents are returned as double with no conversion.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027082)]
        public virtual double yMax
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("yMax", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.yMax;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027081)]
        public virtual double xMax
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("xMax", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.xMax;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027080)]
        public virtual double yMin
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("yMin", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.yMin;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027079)]
        public virtual double xMin
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("xMin", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.xMin;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027078)]
        public virtual double mMin
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("mMin", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.mMin;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027077)]
        public virtual double mMax
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("mMax", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.mMax;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027076)]
        public virtual double zMin
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("zMin", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.zMin;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027075)]
        public virtual double zMax
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("zMax", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.zMax;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027074)]
        public virtual bool BOF
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("BOF", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BOF;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027073)]
        public virtual bool EOF
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EOF", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EOF;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1745027072)]
        public virtual bool NoMatch
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("NoMatch", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.NoMatch;
            }
        }
        
        
        /// <summary>
        /// Methods report InvokeKind MethodInvoke in their exception, while properties report
        /// PropertyGet.
        /// </summary>
        public virtual void ShowAboutBox()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ShowAboutBox", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ShowAboutBox();
        }
        
        /// <summary>
        /// This overload supplies eNullShapes as the shape type and calls the control through
        /// reflection. Errors from the control therefore arrive wrapped in
        /// TargetInvocationException, unlike the three-argument overload, which lets them surface
        /// directly. GetMethod looks up the method by name alone, so it throws
        /// AmbiguousMatchException if the interface ever exposes more than one OpenShape.
        /// </summary>
        public virtual void OpenShape(string shapeFileName, ArcViewShapeFileOCX_zaltazo.eNew openMethod)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("OpenShape", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The array order must follow the parameter list of OpenShape: file name, open method,
            // shape type.
            object[] temp_parameters = new object[] {
                    shapeFileName,
                    openMethod,
                    ArcViewShapeFileOCX_zaltazo.eShapeType.eNullShapes};
            Type type_temp = typeof(ArcViewShapeFileOCX_zaltazo._ShapeFiles);
            System.Reflection.MethodInfo method_temp = type_temp.GetMethod("OpenShape");
            method_temp.Invoke(ocx, temp_parameters);
        }
        
        public virtual void OpenShape(string shapeFileName, ArcViewShapeFileOCX_zaltazo.eNew openMethod, ArcViewShapeFileOCX_zaltazo.eShapeType shapeType)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("OpenShape", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.OpenShape(shapeFileName, openMethod, shapeType);
        }
        
        public virtual void CreateShape()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("CreateShape", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.CreateShape();
        }
        
        public virtual void AddNullShape()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AddNullShape", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddNullShape();
        }
        
        /// <summary>
        /// The record number is passed through unchecked, so any range rule is left to the control.
        /// </summary>
        public virtual void CopyTo(string shapeFileName, int recordNumber)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("CopyTo", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.CopyTo(shapeFileName, recordNumber);
        }
        
        public virtual void CopyFrom(string shapeFileName, int recordNumber)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("CopyFrom", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.CopyFrom(shapeFileName, recordNumber);
        }
        
        /// <summary>
        /// These get_ methods expose settings read-only. Each call returns whatever the control
        /// holds at that moment, and this class offers no setter for any of them.
        /// </summary>
        public virtual ArcViewShapeFileOCX_zaltazo.eLanguage get_Language()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("get_Language", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ArcViewShapeFileOCX_zaltazo.eLanguage _retval = this.ocx.Language;
            return _retval;
        }
        
        public virtual bool get_TestForHoles()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("get_TestForHoles", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _retval = this.ocx.TestForHoles;
            return _retval;
        }
        
        public virtual bool get_RetainData()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("get_RetainData", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _retval = this.ocx.RetainData;
            return _retval;
        }
        
        public virtual bool get_CreateEmpty()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("get_CreateEmpty", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _retval = this.ocx.CreateEmpty;
            return _retval;
        }
        
        public virtual bool get_InternationalData()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("get_InternationalData", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _retval = this.ocx.InternationalData;
            return _retval;
        }
        
        public virtual ArcViewShapeFileOCX_zaltazo.eReadMode get_ReadDataOnMove()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("get_ReadDataOnMove", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ArcViewShapeFileOCX_zaltazo.eReadMode _retval = this.ocx.ReadDataOnMove;
            return _retval;
        }
        
        public virtual bool get_FixFieldDuplicates()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("get_FixFieldDuplicates", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _retval = this.ocx.FixFieldDuplicates;
            return _retval;
        }
        
        public virtual void LoadShapeData()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LoadShapeData", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.LoadShapeData();
        }
        
        public virtual void LoadDBFData()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LoadDBFData", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.LoadDBFData();
        }
        
        public virtual void MoveFirst()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("MoveFirst", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.MoveFirst();
        }
        
        public virtual void MoveLast()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("MoveLast", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.MoveLast();
        }
        
        public virtual void MoveNext()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("MoveNext", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.MoveNext();
        }
        
        public virtual void MovePrevious()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("MovePrevious", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.MovePrevious();
        }
        
        /// <summary>
        /// The record number is not validated here, and an out-of-range value goes straight to the
        /// control.
        /// </summary>
        public virtual void MoveTo(int recordNumber)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("MoveTo", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.MoveTo(recordNumber);
        }
        
        public virtual void CreateFieldDefsFrom(string shapeFileName)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("CreateFieldDefsFrom", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.CreateFieldDefsFrom(shapeFileName);
        }
        
        public virtual void AppendFieldDefs()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AppendFieldDefs", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AppendFieldDefs();
        }
        
        public virtual void ModifyFieldDefs()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ModifyFieldDefs", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ModifyFieldDefs();
        }
        
        public virtual void ModifyShape()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ModifyShape", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ModifyShape();
        }
        
        public virtual void EmptyShape()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("EmptyShape", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EmptyShape();
        }
        
        public virtual void DeleteShape()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("DeleteShape", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DeleteShape();
        }
        
        public virtual void UnDeleteShape()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("UnDeleteShape", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.UnDeleteShape();
        }
        
        public virtual void CalculateMBR()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("CalculateMBR", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.CalculateMBR();
        }
        
        /// <summary>
        /// Both arguments are ref, so the control may overwrite them. Callers must pass variables,
        /// not constants.
        /// </summary>
        public virtual void SetPartDirection(ref short partNo, ref ArcViewShapeFileOCX_zaltazo.eDirection orientation)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetPartDirection", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetPartDirection(ref partNo, ref orientation);
        }
        
        public virtual void FindbyXY(double inX, double inY)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("FindbyXY", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.FindbyXY(inX, inY);
        }
        
        public virtual void Pack()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Pack", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Pack();
        }
        
        /// <summary>
        /// The query text is forwarded as is, with no parsing or escaping.
        /// </summary>
        public virtual void FindFirst(string queryString)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("FindFirst", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.FindFirst(queryString);
        }
        
        public virtual void FindNext()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("FindNext", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.FindNext();
        }
        
        /// <summary>
        /// Any failure is swallowed. The control then stays usable but raises no events, and cookie
        /// stays null.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                this.eventMulticaster = new AxShapeFilesEventMulticaster(this);
                // The third argument names the event interface that the connection point connects
                // the sink to.
                this.cookie = new AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(ArcViewShapeFileOCX_zaltazo.__ShapeFiles));
            }
            catch (Exception)
            {
            }
        }
        
        /// <summary>
        /// Failures are ignored here, including the null cookie left behind by a failed CreateSink.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                this.cookie.Disconnect();
            }
            catch (Exception)
            {
            }
        }
        
        protected override void AttachInterfaces()
        {
            try
            {
                // If GetOcx returns an object without this interface, the cast throws and the
                // exception is swallowed. The ocx field then stays null and every member throws
                // InvalidActiveXStateException.
                this.ocx = ((ArcViewShapeFileOCX_zaltazo._ShapeFiles)(this.GetOcx()));
            }
            catch (Exception)
            {
            }
        }
        
        /// <summary>
        /// These events are raised only through the internal Raise methods below.
        /// </summary>
        public event __ShapeFiles_ShapeCreatedEventHandler ShapeCreated;
        
        public event __ShapeFiles_ShapeDeletedEventHandler ShapeDeleted;
        
        public event __ShapeFiles_ShapeModifiedEventHandler ShapeModified;
        
        public event __ShapeFiles_ShapeOpenedEventHandler ShapeOpened;
        
        /// <summary>
        /// ShapePacked carries no data, so it uses plain EventArgs.
        /// </summary>
        public event EventHandler ShapePacked;
        
        /// <summary>
        /// When nobody has subscribed, this does nothing. The sender and event data are passed to
        /// handlers unchanged.
        /// </summary>
        internal void RaiseOnShapeCreated(object sender, __ShapeFiles_ShapeCreatedEvent e)
        {
            if ((this.ShapeCreated != null))
            {
                this.ShapeCreated(sender, e);
            }
        }
        
        internal void RaiseOnShapeDeleted(object sender, __ShapeFiles_ShapeDeletedEvent e)
        {
            if ((this.ShapeDeleted != null))
            {
                this.ShapeDeleted(sender, e);
            }
        }
        
        internal void RaiseOnShapeModified(object sender, __ShapeFiles_ShapeModifiedEvent e)
        {
            if ((this.ShapeModified != null))
            {
                this.ShapeModified(sender, e);
            }
        }
        
        internal void RaiseOnShapeOpened(object sender, __ShapeFiles_ShapeOpenedEvent e)
        {
            if ((this.ShapeOpened != null))
            {
                this.ShapeOpened(sender, e);
            }
        }
        
        internal void RaiseOnShapePacked(object sender, EventArgs e)
        {
            if ((this.ShapePacked != null))
            {
                this.ShapePacked(sender, e);
            }
        }
    }
}
