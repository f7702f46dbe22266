/*
 * Declares the managed view of a COM shapefile component: enums for the values its calls take and
 * return, dual interfaces whose calls the runtime forwards to the COM objects, and dispatch-only
 * event interfaces with matching delegates. Data goes in through _ShapeFiles and _Vertices calls,
 * mostly as BSTR strings, doubles, ints and VARIANTs, while the component calls back through the
 * __ShapeFiles and __Vertices event methods. No member here has a managed body, so all behaviour
 * lives in the COM server, and the Guid and DispId values must match its type library exactly or
 * binding and late-bound calls fail.
 */
namespace ArcViewShapeFileOCX_zaltazo
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    /// <summary>
    /// Has the same six names and values as ePartType, and AddVertice takes this one, so a cast
    /// between the two keeps its meaning only while both lists stay identical.
    /// </summary>
    [Guid("B48DA6F5-F9ED-4B84-ABD1-D34664393823")]
    public enum zaltazoPartType
    {
        shpTriangleStrip = 0,
        shpTriangleFan = 1,
        shpOuterRing = 2,
        shpInnerRing = 3,
        shpFirstRing = 4,
        shpRing = 5
    }

    /// <summary>
    /// SetPartDirection takes this by reference; the two names differ in case, so code that matches
    /// on names must spell ANTICLOCKWISE in capitals.
    /// </summary>
    [Guid("7240443E-FDC7-4CFE-8738-2CD2F080B4EA")]
    public enum eDirection
    {
        Clockwise = 0,
        ANTICLOCKWISE = 1
    }

    /// <summary>
    /// The numbers are not in declaration order and leave gaps, so code must not loop from the
    /// lowest to the highest value or treat a member's position as its value.
    /// </summary>
    [Guid("2B19A891-24FE-4478-AC4A-15DE686528C8")]
    public enum eFieldType
    {
        shpNumeric = 0x13,
        shpDate = 8,
        shpText = 10,
        shpBoolean = 1,
        shpMemo = 12,
        shpDouble = 7,
        shpLong = 4,
        shpInteger = 3,
        shpSingle = 6,
        shpFloat = 20
    }

    /// <summary>
    /// Values are scattered between 0 and 0xcb with decimal and hex literals mixed, so any lookup
    /// must go by exact value; get_Language returns one of them and set_Language takes one by
    /// reference.
    /// </summary>
    [Guid("AD1E6B68-C9D1-462C-9B92-384DF460976A")]
    public enum eLanguage
    {
        OEM = 0,
        Codepage_437_US_MSDOS = 1,
        Codepage_850_International_MSDOS = 2,
        Codepage_1252_Windows_ANSI = 3,
        ANSI = 0x57,
        Codepage_737_Greek_MSDOS = 0x6a,
        Codepage_852_EasernEuropean_MSDOS = 100,
        Codepage_857_Turkish_MSDOS = 0x6b,
        Codepage_861_Icelandic_MSDOS = 0x67,
        Codepage_865_Nordic_MSDOS = 0x66,
        Codepage_866_Russian_MSDOS = 0x65,
        Codepage_950_Chinese_Windows = 120,
        Codepage_936_Chinese_Windows = 0x7a,
        Codepage_932_Japanese_Windows = 0x7b,
        Codepage_1255_Hebrew_Windows = 0x7d,
        Codepage_1256_Arabic_Windows = 0x7e,
        Codepage_1250_Eastern_European_Windows = 200,
        Codepage_1251_Russian_Windows = 0xc9,
        Codepage_1254_Turkish_Windows = 0xca,
        Codepage_1253_Greek_Windows = 0xcb
    }

    /// <summary>
    /// Passed as OpenMethod to OpenShape; the zero value, and so default(eNew), is shpOpen rather
    /// than shpCreate.
    /// </summary>
    [Guid("7252512D-8774-4B70-82FE-3496988624A4")]
    public enum eNew
    {
        shpCreate = 1,
        shpOpen = 0
    }

    /// <summary>
    /// Keep in step with zaltazoPartType: adding or renumbering a member in one list but not the
    /// other breaks casts between them.
    /// </summary>
    [Guid("B2398648-60E4-438A-8C98-811FE29D3962")]
    public enum ePartType
    {
        shpTriangleStrip = 0,
        shpTriangleFan = 1,
        shpOuterRing = 2,
        shpInnerRing = 3,
        shpFirstRing = 4,
        shpRing = 5
    }

    /// <summary>
    /// Read and set through ReadDataOnMove; FullRead is -1, so an unsigned or byte-sized store
    /// would not round-trip it, and default(eReadMode) is HeaderOnly.
    /// </summary>
    [Guid("F311FB7A-BA3A-4218-ABA1-D75F63AADB2D")]
    public enum eReadMode
    {
        FullRead = -1,
        HeaderOnly = 0,
        FastRead = 1
    }

    /// <summary>
    /// Passed as the optional ShapeType of OpenShape.
    /// </summary>
    [Guid("BF8135E7-FC8E-47C0-91F6-9B53DD32ED72")]
    public enum eShapeType
    {
        shpNull = 0,
        /// <summary>
        /// shpNull and eNullShapes share the value 0, so ToString or Enum.GetName on a zero may
        /// yield either name; compare values, not names.
        /// </summary>
        eNullShapes = 0,
        shpPoint = 1,
        shpPolyLine = 3,
        shpPolygon = 5,
        shpMultiPoint = 8,
        shpPointZ = 11,
        shpPolyLineZ = 13,
        shpPolygonZ = 15,
        shpMultiPointZ = 0x12,
        shpPointM = 0x15,
        shpPolyLineM = 0x17,
        shpPolygonM = 0x19,
        shpMultiPointM = 0x1c,
        shpMultiPatch = 0x1f
    }
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("03B90000-652F-4F76-9E40-DE5FE84065D8")]
    public partial interface _ShapeFiles
    {
        /// <summary>
        /// Early-bound calls go through vtable slots in declaration order, with DispIds used for
        /// late-bound calls, so reordering, removing or inserting members here shifts every later
        /// slot and calls land on the wrong COM method. InternalCall with the Runtime code type
        /// means the runtime builds each call into the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030021)]
        void ShowAboutBox();
        /// <summary>
        /// ShapeType is marked Optional, so a C# caller may leave it out, and the enum's zero,
        /// shpNull, is passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030022)]
        void OpenShape([In, MarshalAs(UnmanagedType.BStr)] string ShapeFileName, [In] eNew OpenMethod, [In, Optional] eShapeType ShapeType);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030023)]
        void CreateShape();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030024)]
        void AddNullShape();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030025)]
        void CopyTo([In, MarshalAs(UnmanagedType.BStr)] string ShapeFileName, [In] int RecordNumber);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030026)]
        void CopyFrom([In, MarshalAs(UnmanagedType.BStr)] string ShapeFileName, [In] int RecordNumber);
        /// <summary>
        /// Each property appears as a get_ and set_ pair sharing one DispId, the form of a COM
        /// property get and put; every setter takes its value by ref, so callers must pass a
        /// variable, not a literal.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6803001A)]
        eLanguage get_Language();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6803001A)]
        void set_Language([In, Out] ref eLanguage p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030019)]
        bool get_TestForHoles();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030019)]
        void set_TestForHoles([In, Out] ref bool p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030018)]
        bool get_RetainData();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030018)]
        void set_RetainData([In, Out] ref bool p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030017)]
        bool get_CreateEmpty();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030017)]
        void set_CreateEmpty([In, Out] ref bool p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030016)]
        bool get_InternationalData();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030016)]
        void set_InternationalData([In, Out] ref bool p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030015)]
        eReadMode get_ReadDataOnMove();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030015)]
        void set_ReadDataOnMove([In, Out] ref eReadMode p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030014)]
        bool get_FixFieldDuplicates();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030014)]
        void set_FixFieldDuplicates([In, Out] ref bool p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030027)]
        void LoadShapeData();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030028)]
        void LoadDBFData();
        /// <summary>
        /// The Move methods return nothing, so the position they set lives inside the COM object
        /// and is read back through other calls.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030029)]
        void MoveFirst();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003002A)]
        void MoveLast();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003002B)]
        void MoveNext();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003002C)]
        void MovePrevious();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003002D)]
        void MoveTo([In] int RecordNumber);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003002E)]
        void CreateFieldDefsFrom([In, MarshalAs(UnmanagedType.BStr)] string ShapeFileName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003002F)]
        void AppendFieldDefs();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030030)]
        void ModifyFieldDefs();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030031)]
        void ModifyShape();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030032)]
        void EmptyShape();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030033)]
        void DeleteShape();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030034)]
        void UnDeleteShape();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030035)]
        void CalculateMBR();
        /// <summary>
        /// Both parameters are ref, so PartNo must be a short variable and Orientation an
        /// eDirection variable; any change the component makes to either is copied back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030045)]
        void SetPartDirection([In, Out] ref short PartNo, [In, Out] ref eDirection Orientation);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030046)]
        void FindbyXY([In] double InX, [In] double InY);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003004B)]
        void Pack();
        /// <summary>
        /// FindNext takes no arguments, so whatever it searches for comes from state inside the COM
        /// object left by an earlier call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003004E)]
        void FindFirst([In, MarshalAs(UnmanagedType.BStr)] string QueryString);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003004F)]
        void FindNext();
    }

    /// <summary>
    /// X, Y and Z are plain doubles, while Measure is a VARIANT marshalled as object, so it takes
    /// and returns any value the VARIANT marshaller accepts rather than a fixed numeric type.
    /// </summary>
    [Guid("23C7A22F-A568-47E8-9CBC-0C2C0D617637"), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _Vertice
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030003)]
        void set_X_Cord([In, Out] ref double p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030003)]
        double get_X_Cord();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030002)]
        void set_Y_Cord([In, Out] ref double p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030002)]
        double get_Y_Cord();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030001)]
        void set_Z_Cord([In, Out] ref double p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030001)]
        double get_Z_Cord();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030000)]
        void set_Measure([In, Out, MarshalAs(UnmanagedType.Struct)] ref object p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_Measure();
    }

    /// <summary>
    /// Extends IEnumerable so a C# foreach can walk the collection; GetEnumerator is redeclared
    /// with new so it binds to the COM enumerator slot rather than the inherited one.
    /// </summary>
    [Guid("9678DAB6-080F-4586-91BC-0B19220C092E"), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _Vertices : IEnumerable
    {
        /// <summary>
        /// vntIndexKey is a VARIANT passed in and out, so the call accepts whatever index or key
        /// form the component reads from it, and any change it makes is copied back to the
        /// variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000E)]
        void DeleteVertice([In, Out, MarshalAs(UnmanagedType.Struct)] ref object vntIndexKey);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000F)]
        void Clear();
        /// <summary>
        /// DispId -4 is the standard COM new-enum id and TypeLibFunc 0x40 hides it; the custom
        /// marshaler wraps the returned IEnumVARIANT as an IEnumerator whose items arrive as
        /// objects that callers must cast.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(0x40), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        /// <summary>
        /// Only the two coordinates are required: omitted object parameters reach COM as missing
        /// VARIANTs, and omitted PartNo and PartType as zero, which for PartType is
        /// shpTriangleStrip. The result is a VARIANT whose contents are not typed here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030014)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object AddVertice([In] double X_Cord, [In] double Y_Cord, [In, Optional] short PartNo, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Measure, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Z_Cord, [In, Optional] zaltazoPartType PartType, [In, Optional, MarshalAs(UnmanagedType.Struct)] object InsertAfter);
    }
    /// <summary>
    /// A dispatch-only source interface: the component calls these methods to raise events.
    /// PreserveSig keeps each signature exactly as written with no HRESULT rewriting, and each
    /// method has a delegate below with the same parameters, which is the shape a handler must
    /// have.
    /// </summary>
    [Guid("1E197A7E-B338-453B-A39F-50CE15C3B058"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __ShapeFiles
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(1)]
        void ShapeCreated([In] int RecordNumber);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2), PreserveSig]
        void ShapeDeleted([In] int RecordNumber);
        /// <summary>
        /// ChangeCollection arrives as a BSTR whose layout is set by the component, so handlers get
        /// plain text with no structure declared here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(3)]
        void ShapeModified([In] int RecordNumber, [In, MarshalAs(UnmanagedType.BStr)] string ChangeCollection);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4), PreserveSig]
        void ShapeOpened([In, MarshalAs(UnmanagedType.BStr)] string FileName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(5)]
        void ShapePacked();
    }

    /// <summary>
    /// ComVisible(false) keeps these delegate types out of any exported type library; they serve
    /// managed subscribers, and each parameter list must stay identical to its matching
    /// __ShapeFiles method.
    /// </summary>
    [ComVisible(false)]
    public delegate void __ShapeFiles_ShapeCreatedEventHandler([In] int RecordNumber);

    [ComVisible(false)]
    public delegate void __ShapeFiles_ShapeDeletedEventHandler([In] int RecordNumber);

    [ComVisible(false)]
    public delegate void __ShapeFiles_ShapeModifiedEventHandler([In] int RecordNumber, [In, MarshalAs(UnmanagedType.BStr)] string ChangeCollection);

    [ComVisible(false)]
    public delegate void __ShapeFiles_ShapeOpenedEventHandler([In, MarshalAs(UnmanagedType.BStr)] string FileName);

    /// <summary>
    /// Takes no arguments, matching ShapePacked, so a handler learns nothing beyond the fact that
    /// the event fired.
    /// </summary>
    [ComVisible(false)]
    public delegate void __ShapeFiles_ShapePackedEventHandler();
    /// <summary>
    /// A second event source, raised through the vertex collection; its members follow the same
    /// PreserveSig and DispId rules as __ShapeFiles.
    /// </summary>
    [Guid("7F5F5025-8CC8-4A5D-A823-ABFC4A7154AB"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __Vertices
    {
        /// <summary>
        /// PartType arrives here as a short, not as an enum, so a handler casts it to ePartType or
        /// zaltazoPartType. Both enums share the values 0 to 5.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void VerticeAdded([In] short PartNo, [In] short PartType, [In] int VerticeNo, [In, MarshalAs(UnmanagedType.Struct)] object InsertAfter);
        /// <summary>
        /// mvarVert is passed in and out by reference as a COM interface, so a handler that assigns
        /// a different Vertice object changes what is marshalled back to the caller.
        /// </summary>
        [PreserveSig, DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void VerticeRead([In] int VerticeNumber, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Vertice mvarVert);
    }

    /// <summary>
    /// Mirrors VerticeAdded, including the short PartType and the VARIANT InsertAfter.
    /// </summary>
    [ComVisible(false)]
    public delegate void __Vertices_VerticeAddedEventHandler([In] short PartNo, [In] short PartType, [In] int VerticeNo, [In, MarshalAs(UnmanagedType.Struct)] object InsertAfter);

    /// <summary>
    /// Mirrors VerticeRead; the ref parameter lets a handler replace the vertex object just as in
    /// the event method.
    /// </summary>
    [ComVisible(false)]
    public delegate void __Vertices_VerticeReadEventHandler([In] int VerticeNumber, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Vertice mvarVert);
}
