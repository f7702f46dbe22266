// The parts of the interop assembly that the other files name and do not hold: the coclass
// interfaces, the event interfaces, the members of _ShapeFiles that the AxHost wrapper reads,
// and the second half of each event provider.
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Threading;

namespace ArcViewShapeFileOCX_zaltazo
{
    [ComImport, Guid("03B90000-652F-4F76-9E40-DE5FE84065D8"), CoClass(typeof(ShapeFilesClass))]
    public interface ShapeFiles : _ShapeFiles, __ShapeFiles_Event { }

    [ComImport, Guid("23C7A22F-A568-47E8-9CBC-0C2C0D617637"), CoClass(typeof(VerticeClass))]
    public interface Vertice : _Vertice { }

    [ComImport, Guid("9678DAB6-080F-4586-91BC-0B19220C092E"), CoClass(typeof(VerticesClass))]
    public interface Vertices : _Vertices, __Vertices_Event { }

    [ComImport, Guid("9EDD6C9C-1F2A-4458-8216-55FF16704B69"), CoClass(typeof(PartClass))]
    public interface Part : _Part { }

    [ComImport, Guid("FAE4C398-D167-40AD-B666-5D13669D0557"), CoClass(typeof(PartsClass))]
    public interface Parts : _Parts { }

    [ComImport, Guid("00107F40-6E77-4C43-B7BC-0E938C0CD195"), CoClass(typeof(ShapeFieldClass))]
    public interface ShapeField : _ShapeField { }

    [ComImport, Guid("229AA64F-5348-4A07-8566-D0C3FEC56156"), CoClass(typeof(ShapeFieldsClass))]
    public interface ShapeFields : _ShapeFields { }

    [ComEventInterface(typeof(__ShapeFiles), typeof(__ShapeFiles_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface __ShapeFiles_Event
    {
        event __ShapeFiles_ShapeCreatedEventHandler ShapeCreated;
        event __ShapeFiles_ShapeDeletedEventHandler ShapeDeleted;
        event __ShapeFiles_ShapeModifiedEventHandler ShapeModified;
        event __ShapeFiles_ShapeOpenedEventHandler ShapeOpened;
        event __ShapeFiles_ShapePackedEventHandler ShapePacked;
    }

    [ComEventInterface(typeof(__Vertices), typeof(__Vertices_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface __Vertices_Event
    {
        event __Vertices_VerticeAddedEventHandler VerticeAdded;
        event __Vertices_VerticeReadEventHandler VerticeRead;
    }

    /// <summary>The read-only properties of the control, with the DispIds the AxHost wrapper gives them.</summary>
    public partial interface _ShapeFiles
    {
        [DispId(0x6803001C)] string ShapeFileName { [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(0x6803001B)] eShapeType ShapeType { get; }
        [DispId(0x68030013)] ShapeFields ShapeFields { [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x68030012)] Vertices Vertices { [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x68030011)] Parts Parts { [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x68030010)] int RecordCount { get; }
        [DispId(0x6803000F)] int CurrentRecord { get; }
        [DispId(0x6803000E)] object Area { [return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(0x6803000D)] object CentroidX { [return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(0x6803000C)] object CentroidY { [return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(0x6803000B)] object Perimeter { [return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(0x6803000A)] double yMax { get; }
        [DispId(0x68030009)] double xMax { get; }
        [DispId(0x68030008)] double yMin { get; }
        [DispId(0x68030007)] double xMin { get; }
        [DispId(0x68030006)] double mMin { get; }
        [DispId(0x68030005)] double mMax { get; }
        [DispId(0x68030004)] double zMin { get; }
        [DispId(0x68030003)] double zMax { get; }
        [DispId(0x68030002)] bool BOF { get; }
        [DispId(0x68030001)] bool EOF { get; }
        [DispId(0x68030000)] bool NoMatch { get; }
    }

    /// <summary>The settings that _ShapeFiles holds as get_/set_ accessor methods, read as properties.</summary>
    public interface _ShapeFilesSettings
    {
        [DispId(0x6803001A)] eLanguage Language { get; }
        [DispId(0x68030019)] bool TestForHoles { get; }
        [DispId(0x68030018)] bool RetainData { get; }
        [DispId(0x68030017)] bool CreateEmpty { get; }
        [DispId(0x68030016)] bool InternationalData { get; }
        [DispId(0x68030015)] eReadMode ReadDataOnMove { get; }
        [DispId(0x68030014)] bool FixFieldDuplicates { get; }
    }

    public partial interface _ShapeFiles : _ShapeFilesSettings { }

    public partial class ShapeFilesClass
    {
        public virtual extern event __ShapeFiles_ShapeCreatedEventHandler ShapeCreated;
        public virtual extern event __ShapeFiles_ShapeDeletedEventHandler ShapeDeleted;
        public virtual extern event __ShapeFiles_ShapeModifiedEventHandler ShapeModified;
        public virtual extern event __ShapeFiles_ShapeOpenedEventHandler ShapeOpened;
        public virtual extern event __ShapeFiles_ShapePackedEventHandler ShapePacked;
        [DispId(0x6803001C)] public virtual extern string ShapeFileName { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(0x6803001B)] public virtual extern eShapeType ShapeType { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030013)] public virtual extern ShapeFields ShapeFields { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x68030012)] public virtual extern Vertices Vertices { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x68030011)] public virtual extern Parts Parts { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x68030010)] public virtual extern int RecordCount { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x6803000F)] public virtual extern int CurrentRecord { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x6803000E)] public virtual extern object Area { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(0x6803000D)] public virtual extern object CentroidX { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(0x6803000C)] public virtual extern object CentroidY { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(0x6803000B)] public virtual extern object Perimeter { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(0x6803000A)] public virtual extern double yMax { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030009)] public virtual extern double xMax { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030008)] public virtual extern double yMin { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030007)] public virtual extern double xMin { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030006)] public virtual extern double mMin { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030005)] public virtual extern double mMax { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030004)] public virtual extern double zMin { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030003)] public virtual extern double zMax { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030002)] public virtual extern bool BOF { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030001)] public virtual extern bool EOF { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030000)] public virtual extern bool NoMatch { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x6803001A)] extern eLanguage _ShapeFilesSettings.Language { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030019)] extern bool _ShapeFilesSettings.TestForHoles { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030018)] extern bool _ShapeFilesSettings.RetainData { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030017)] extern bool _ShapeFilesSettings.CreateEmpty { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030016)] extern bool _ShapeFilesSettings.InternationalData { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030015)] extern eReadMode _ShapeFilesSettings.ReadDataOnMove { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030014)] extern bool _ShapeFilesSettings.FixFieldDuplicates { [MethodImpl(MethodImplOptions.InternalCall)] get; }
    }

    public partial class VerticesClass
    {
        public virtual extern event __Vertices_VerticeAddedEventHandler VerticeAdded;
        public virtual extern event __Vertices_VerticeReadEventHandler VerticeRead;
    }

    internal sealed partial class __Vertices_EventProvider
    {
        event __Vertices_VerticeAddedEventHandler __Vertices_Event.VerticeAdded { add { add_VerticeAdded(value); } remove { remove_VerticeAdded(value); } }
        event __Vertices_VerticeReadEventHandler __Vertices_Event.VerticeRead { add { add_VerticeRead(value); } remove { remove_VerticeRead(value); } }

        ~__Vertices_EventProvider() { Release(); }

        /// <summary>Unadvises every sink helper and releases the connection point.</summary>
        private void Release()
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null) return;
                foreach (__Vertices_SinkHelper h in m_aEventSinkHelpers) m_ConnectionPoint.Unadvise(h.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
            }
            catch (Exception) { }
            finally { if (lockTaken) Monitor.Exit(this); }
        }
    }

    internal sealed partial class __ShapeFiles_EventProvider
    {
        event __ShapeFiles_ShapeCreatedEventHandler __ShapeFiles_Event.ShapeCreated { add { add_ShapeCreated(value); } remove { remove_ShapeCreated(value); } }
        event __ShapeFiles_ShapeDeletedEventHandler __ShapeFiles_Event.ShapeDeleted { add { add_ShapeDeleted(value); } remove { remove_ShapeDeleted(value); } }
        event __ShapeFiles_ShapeModifiedEventHandler __ShapeFiles_Event.ShapeModified { add { add_ShapeModified(value); } remove { remove_ShapeModified(value); } }
        event __ShapeFiles_ShapeOpenedEventHandler __ShapeFiles_Event.ShapeOpened { add { add_ShapeOpened(value); } remove { remove_ShapeOpened(value); } }
        event __ShapeFiles_ShapePackedEventHandler __ShapeFiles_Event.ShapePacked { add { add_ShapePacked(value); } remove { remove_ShapePacked(value); } }

        ~__ShapeFiles_EventProvider() { Release(); }

        /// <summary>Unadvises every sink helper and releases the connection point.</summary>
        private void Release()
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null) return;
                foreach (__ShapeFiles_SinkHelper h in m_aEventSinkHelpers) m_ConnectionPoint.Unadvise(h.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
            }
            catch (Exception) { }
            finally { if (lockTaken) Monitor.Exit(this); }
        }
    }
}
