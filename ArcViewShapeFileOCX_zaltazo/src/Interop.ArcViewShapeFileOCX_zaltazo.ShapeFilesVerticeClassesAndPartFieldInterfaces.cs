#pragma warning disable 1591

namespace ArcViewShapeFileOCX_zaltazo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport]
    [Guid("B9EAF615-062E-4254-9DA2-F5A91A29CAEC")]
    [TypeLibType(TypeLibTypeFlags.FControl)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("ArcViewShapeFileOCX_zaltazo.__ShapeFiles\0\0")]
    public partial class ShapeFilesClass : _ShapeFiles, ShapeFiles, __ShapeFiles_Event
    {
        
        /// <summary>
        /// The class is flagged as an ActiveX control (FControl), and its events arrive through the
        /// __ShapeFiles source interface named in ComSourceInterfaces, where the double null ends
        /// the list of names. ComImport plus InternalCall is what routes this bodiless method to
        /// the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809377)]
        public virtual extern void ShowAboutBox();
        
        /// <summary>
        /// ShapeFileName is marshaled as a BSTR. ShapeType is a COM optional, so C# callers may
        /// omit it, and then default(eShapeType) is passed, which the COM side cannot tell apart
        /// from passing that value explicitly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809378)]
        public virtual extern void OpenShape([In, MarshalAs(UnmanagedType.BStr)] string ShapeFileName, [In] eNew OpenMethod, [In, Optional] eShapeType ShapeType);
        
        /// <summary>
        /// CreateShape and AddNullShape take no arguments, so any record they produce is built from
        /// state the COM object already holds.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809379)]
        public virtual extern void CreateShape();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809380)]
        public virtual extern void AddNullShape();
        
        /// <summary>
        /// The int record number maps to a 32-bit COM Long, so record numbers beyond Int32 range
        /// cannot be expressed here or in CopyFrom.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809381)]
        public virtual extern void CopyTo([In, MarshalAs(UnmanagedType.BStr)] string ShapeFileName, [In] int RecordNumber);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809382)]
        public virtual extern void CopyFrom([In, MarshalAs(UnmanagedType.BStr)] string ShapeFileName, [In] int RecordNumber);
        
        /// <summary>
        /// Getter and setter share DispId 1745027098, which is how late-bound IDispatch callers see
        /// one Language property; C# sees two plain methods because the accessors are declared as
        /// methods.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027098)]
        public virtual extern eLanguage get_Language();
        
        /// <summary>
        /// The [In, Out] ref means callers must pass a variable, e.g. eLanguage lang = ...;
        /// set_Language(ref lang); the value is copied to COM and copied back into lang after the
        /// call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027098)]
        public virtual extern void set_Language([In, Out] ref eLanguage p0);
        
        /// <summary>
        /// The bool is marshaled as a VARIANT_BOOL, the default for COM interop.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027097)]
        public virtual extern bool get_TestForHoles();
        
        /// <summary>
        /// As with every setter in this file, a literal cannot be passed because the parameter is
        /// by ref.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027097)]
        public virtual extern void set_TestForHoles([In, Out] ref bool p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027096)]
        public virtual extern bool get_RetainData();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027096)]
        public virtual extern void set_RetainData([In, Out] ref bool p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027095)]
        public virtual extern bool get_CreateEmpty();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027095)]
        public virtual extern void set_CreateEmpty([In, Out] ref bool p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027094)]
        public virtual extern bool get_InternationalData();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027094)]
        public virtual extern void set_InternationalData([In, Out] ref bool p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027093)]
        public virtual extern eReadMode get_ReadDataOnMove();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027093)]
        public virtual extern void set_ReadDataOnMove([In, Out] ref eReadMode p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027092)]
        public virtual extern bool get_FixFieldDuplicates();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027092)]
        public virtual extern void set_FixFieldDuplicates([In, Out] ref bool p0);
        
        /// <summary>
        /// Both loaders take nothing and return nothing, so their results live only in the COM
        /// object's state and are read through its other members.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809383)]
        public virtual extern void LoadShapeData();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809384)]
        public virtual extern void LoadDBFData();
        
        /// <summary>
        /// The four Move methods carry no position and return nothing, so the current record is
        /// state held inside the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809385)]
        public virtual extern void MoveFirst();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809386)]
        public virtual extern void MoveLast();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809387)]
        public virtual extern void MoveNext();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809388)]
        public virtual extern void MovePrevious();
        
        /// <summary>
        /// MoveTo takes an explicit record number; an out-of-range number is judged by the COM
        /// object and surfaces as an exception only if it returns a failure HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809389)]
        public virtual extern void MoveTo([In] int RecordNumber);
        
        /// <summary>
        /// Only this field-definition call takes a file name; AppendFieldDefs and ModifyFieldDefs
        /// take nothing and work on definitions the COM object already holds.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809390)]
        public virtual extern void CreateFieldDefsFrom([In, MarshalAs(UnmanagedType.BStr)] string ShapeFileName);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809391)]
        public virtual extern void AppendFieldDefs();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809392)]
        public virtual extern void ModifyFieldDefs();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809393)]
        public virtual extern void ModifyShape();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809394)]
        public virtual extern void EmptyShape();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809395)]
        public virtual extern void DeleteShape();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809396)]
        public virtual extern void UnDeleteShape();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809397)]
        public virtual extern void CalculateMBR();
        
        /// <summary>
        /// Both arguments are [In][Out] ref, so callers pass variables for the 16-bit part number
        /// and the orientation, and either may be changed when the call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809413)]
        public virtual extern void SetPartDirection([In] [Out] ref short PartNo, [In] [Out] ref eDirection Orientation);
        
        /// <summary>
        /// The point goes in as two doubles by value and nothing is returned, so any match can only
        /// be seen through the object's state afterwards.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809414)]
        public virtual extern void FindbyXY([In] double InX, [In] double InY);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809419)]
        public virtual extern void Pack();
        
        /// <summary>
        /// FindFirst takes the query as a BSTR, while FindNext takes no argument, so anything
        /// FindNext works from must already be held by the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809422)]
        public virtual extern void FindFirst([In, MarshalAs(UnmanagedType.BStr)] string QueryString);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809423)]
        public virtual extern void FindNext();
    }
    
    /// <summary>
    /// FCanCreate lets managed code create this class with new, which makes the runtime create the
    /// COM object from the class GUID above.
    /// </summary>
    [ComImport]
    [Guid("C896F683-8522-4561-91BD-69C8466D4BC5")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class VerticeClass : _Vertice, Vertice
    {
        
        /// <summary>
        /// The three coordinates are plain doubles, while Measure is a VARIANT, so only the measure
        /// can be empty or null.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027075)]
        public virtual extern void set_X_Cord([In, Out] ref double p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027075)]
        public virtual extern double get_X_Cord();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027074)]
        public virtual extern void set_Y_Cord([In, Out] ref double p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027074)]
        public virtual extern double get_Y_Cord();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027073)]
        public virtual extern void set_Z_Cord([In, Out] ref double p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027073)]
        public virtual extern double get_Z_Cord();
        
        /// <summary>
        /// UnmanagedType.Struct on an object means VARIANT: a managed null goes out as VT_EMPTY and
        /// DBNull.Value as VT_NULL, so the caller chooses which the COM side receives.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027072)]
        public virtual extern void set_Measure([In, Out, MarshalAs(UnmanagedType.Struct)] ref object p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027072)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_Measure();
    }
    
    [ComImport]
    [Guid("A58A38C0-7610-40B5-81E8-64D35C0B2C56")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("ArcViewShapeFileOCX_zaltazo.__Vertices\0\0")]
    public partial class VerticesClass : _Vertices, Vertices, __Vertices_Event, System.Collections.IEnumerable
    {
        
        /// <summary>
        /// The index or key travels as a by-ref VARIANT, so callers pass an object variable, and
        /// the COM side may replace its content.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        public virtual extern void DeleteVertice([In] [Out, MarshalAs(UnmanagedType.Struct)] ref object vntIndexKey);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        public virtual extern void Clear();
        
        /// <summary>
        /// DispId -4 is the standard DISPID_NEWENUM; the COM object returns an IEnumVARIANT that
        /// the custom marshaler wraps as IEnumerator, so foreach yields each element as an object.
        /// FHidden keeps it out of type-library browsers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
        
        /// <summary>
        /// X and Y are required; the other five are COM optionals. Omitted object parameters reach
        /// COM as missing VARIANTs, distinct from null, while omitted PartNo and PartType get their
        /// type's default. AddVertice(1.5, 2.0) thus sends X 1.5, Y 2.0, PartNo 0, PartType 0 and
        /// three missing VARIANTs. The returned VARIANT's runtime type is decided by the COM side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object AddVertice([In] double X_Cord, [In] double Y_Cord, [In, Optional] short PartNo, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Measure, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Z_Cord, [In, Optional] zaltazoPartType PartType, [In, Optional, MarshalAs(UnmanagedType.Struct)] object InsertAfter);
    }
    
    /// <summary>
    /// A hidden dual interface, callable through its vtable or IDispatch; the runtime binds vtable
    /// slots in declaration order, so members here must not be reordered or removed, which is why
    /// the setter is listed first.
    /// </summary>
    [ComImport]
    [Guid("9EDD6C9C-1F2A-4458-8216-55FF16704B69")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface _Part
    {
        [SpecialName]
        [DispId(1745027073)]
        void set_IsHole([In, Out] ref bool p0);
        
        /// <summary>
        /// Shares DispId 1745027073 with the setter, forming one IsHole property.
        /// </summary>
        [SpecialName]
        [DispId(1745027073)]
        bool get_IsHole();
    }
    
    [ComImport]
    [Guid("FAE4C398-D167-40AD-B666-5D13669D0557")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface _Parts : System.Collections.IEnumerable
    {
        /// <summary>
        /// The new modifier hides IEnumerable.GetEnumerator so that this declaration, with DispId
        /// -4 and the custom marshaler, is the one bound to the COM slot.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
    }
    
    [ComImport]
    [Guid("00107F40-6E77-4C43-B7BC-0E938C0CD195")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface _ShapeField
    {
        /// <summary>
        /// The name crosses as a by-ref BSTR, so the caller's string variable may be replaced by
        /// the COM side's copy after the call.
        /// </summary>
        [SpecialName]
        [DispId(1745027077)]
        void set_FieldName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        
        [SpecialName]
        [DispId(1745027077)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_FieldName();
        
        [SpecialName]
        [DispId(1745027076)]
        void set_FieldType([In, Out] ref short p0);
        
        /// <summary>
        /// FieldType reads back as a short, while CreateField and ModifyField take eFieldType, so
        /// passing one to the other needs a cast.
        /// </summary>
        [SpecialName]
        [DispId(1745027076)]
        short get_FieldType();
        
        [SpecialName]
        [DispId(1745027075)]
        void set_FieldSize([In, Out] ref short p0);
        
        [SpecialName]
        [DispId(1745027075)]
        short get_FieldSize();
        
        [SpecialName]
        [DispId(1745027074)]
        void set_FieldDecimal([In, Out] ref short p0);
        
        [SpecialName]
        [DispId(1745027074)]
        short get_FieldDecimal();
        
        [SpecialName]
        [DispId(1745027073)]
        void set_Value([In, Out, MarshalAs(UnmanagedType.Struct)] ref object p0);
        
        /// <summary>
        /// Value is a VARIANT, so its runtime type is set by the COM side; callers must check it
        /// before casting.
        /// </summary>
        [SpecialName]
        [DispId(1745027073)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_Value();
        
        /// <summary>
        /// Every parameter is optional, so one call can change any subset; omitted object arguments
        /// arrive as missing VARIANTs, but an omitted FieldType arrives as the enum's zero value,
        /// which the COM side cannot tell apart from passing zero on purpose.
        /// </summary>
        [DispId(1610809350)]
        void ModifyField([In, Optional, MarshalAs(UnmanagedType.Struct)] object FieldName, [In, Optional] eFieldType FieldType, [In, Optional, MarshalAs(UnmanagedType.Struct)] object FieldSize, [In, Optional, MarshalAs(UnmanagedType.Struct)] object FieldDecimal);
        
        /// <summary>
        /// DeleteField takes no arguments, so it works on the field object it is called on.
        /// </summary>
        [DispId(1610809351)]
        void DeleteField();
    }
    
    [ComImport]
    [Guid("229AA64F-5348-4A07-8566-D0C3FEC56156")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface _ShapeFields : System.Collections.IEnumerable
    {
        /// <summary>
        /// FieldName and FieldType are required; size and decimals are optional VARIANTs, so
        /// CreateField("NAME", t) sends two missing VARIANTs. The result comes back as a ShapeField
        /// COM interface pointer.
        /// </summary>
        [DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ShapeField CreateField([In, MarshalAs(UnmanagedType.BStr)] string FieldName, [In] eFieldType FieldType, [In, Optional, MarshalAs(UnmanagedType.Struct)] object FieldSize, [In, Optional, MarshalAs(UnmanagedType.Struct)] object FieldDecimal);
        
        /// <summary>
        /// Redeclared with new for the same reason as in _Parts: it attaches DispId -4 and the
        /// enumerator marshaler.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        
        /// <summary>
        /// Shares DispId 1610809351 with _ShapeField.DeleteField; DispIds are scoped to each
        /// interface, so the match causes no conflict.
        /// </summary>
        [DispId(1610809351)]
        void Clear();
    }
}
#pragma warning restore 1591
