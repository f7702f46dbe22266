/*
 * Declarations through which .NET code reaches a COM shapefile component: two event sink classes
 * and four COM class wrappers for parts, part collections, fields and field collections. The
 * component calls a sink's methods when it raises an event, and each sink forwards the call to the
 * delegate stored in its matching field, so events reach managed handlers only after those fields
 * are set. The wrapper classes have no managed bodies: the runtime routes each extern member to
 * the COM object by its DispId, and paired get_/set_ members that share a DispId form one
 * property.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ArcViewShapeFileOCX_zaltazo
{
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __Vertices_SinkHelper : ArcViewShapeFileOCX_zaltazo.__Vertices
    {
        /// <summary>
        /// Starts at zero and is only kept here; nothing in these classes reads it.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Left null by the constructor; while it stays null, a VerticeAdded event is received and
        /// silently dropped.
        /// </summary>
        public __Vertices_VerticeAddedEventHandler m_VerticeAddedDelegate;
        public __Vertices_VerticeReadEventHandler m_VerticeReadDelegate;
        public void VerticeAdded(short a, short b, int c, object d)
        {
            if (m_VerticeAddedDelegate != null)
            {
                m_VerticeAddedDelegate(a, b, c, d);
                return ;
            }
        }
        /// <summary>
        /// The vertex is passed by reference, so any change the delegate makes to b is carried back
        /// to the caller through the ref parameter.
        /// </summary>
        public void VerticeRead(int a, ref Vertice b)
        {
            if (m_VerticeReadDelegate != null)
            {
                m_VerticeReadDelegate(a, ref b);
                return ;
            }
        }
        /// <summary>
        /// Internal, so only code in this assembly can create sinks and fill their delegate fields.
        /// </summary>
        internal __Vertices_SinkHelper()
        {
            m_dwCookie = 0;
            m_VerticeAddedDelegate = null;
            m_VerticeReadDelegate = null;
        }
    }
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __ShapeFiles_SinkHelper : ArcViewShapeFileOCX_zaltazo.__ShapeFiles
    {
        public int m_dwCookie;
        public __ShapeFiles_ShapeCreatedEventHandler m_ShapeCreatedDelegate;
        public __ShapeFiles_ShapeDeletedEventHandler m_ShapeDeletedDelegate;
        public __ShapeFiles_ShapeModifiedEventHandler m_ShapeModifiedDelegate;
        public __ShapeFiles_ShapeOpenedEventHandler m_ShapeOpenedDelegate;
        public __ShapeFiles_ShapePackedEventHandler m_ShapePackedDelegate;
        /// <summary>
        /// Each event method follows the same rule: the call is forwarded with its arguments
        /// unchanged when a delegate is set, and otherwise returns without effect.
        /// </summary>
        public void ShapeCreated(int a)
        {
            if (m_ShapeCreatedDelegate != null)
            {
                m_ShapeCreatedDelegate(a);
                return ;
            }
        }
        public void ShapeDeleted(int a)
        {
            if (m_ShapeDeletedDelegate != null)
            {
                m_ShapeDeletedDelegate(a);
                return ;
            }
        }
        public void ShapeModified(int a, string b)
        {
            if (m_ShapeModifiedDelegate != null)
            {
                m_ShapeModifiedDelegate(a, b);
                return ;
            }
        }
        public void ShapeOpened(string a)
        {
            if (m_ShapeOpenedDelegate != null)
            {
                m_ShapeOpenedDelegate(a);
                return ;
            }
        }
        /// <summary>
        /// Takes no arguments, so a handler learns only that the event happened.
        /// </summary>
        public void ShapePacked()
        {
            if (m_ShapePackedDelegate != null)
            {
                m_ShapePackedDelegate();
                return ;
            }
        }
        internal __ShapeFiles_SinkHelper()
        {
            m_dwCookie = 0;
            m_ShapeCreatedDelegate = null;
            m_ShapeDeletedDelegate = null;
            m_ShapeModifiedDelegate = null;
            m_ShapeOpenedDelegate = null;
            m_ShapePackedDelegate = null;
        }
    }
    [ComImport()]
    [Guid("FD6145CD-75B4-423B-A7EC-F4412322BF18")]
    [ClassInterface(((System.Int16)(0)))]
    public class PartClass : _Part, Part
    {
        /// <summary>
        /// The setter takes its value by reference in both directions, so the COM object receives a
        /// pointer to the caller's variable rather than a copy.
        /// </summary>
        [DispId(1745027073)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_IsHole([In] [Out] ref bool p0);
        [DispId(1745027073)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool get_IsHole();
    }
    [ComImport()]
    [Guid("F67B4E6E-E37A-4B5B-8816-3D8C0F9E86DD")]
    [ClassInterface(((System.Int16)(0)))]
    public class PartsClass : _Parts, Parts, System.Collections.IEnumerable
    {
        /// <summary>
        /// DispId -4 is the COM standard id for the new-enumerator member; the custom marshaler
        /// turns the component's enumerator into a .NET IEnumerator, which lets foreach walk the
        /// parts.
        /// </summary>
        [TypeLibFunc(((System.Int16)(64)))]
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
    }
    [ComImport()]
    [Guid("B4173F68-7A6B-4994-8996-09497CCB886E")]
    [ClassInterface(((System.Int16)(0)))]
    [TypeLibType(((System.Int16)(2)))]
    public class ShapeFieldClass : _ShapeField, ShapeField
    {
        /// <summary>
        /// The string crosses the COM boundary as a BSTR in both directions and is passed by
        /// reference like the other setters.
        /// </summary>
        [DispId(1745027077)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_FieldName([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(1745027077)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_FieldName();
        [DispId(1745027076)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_FieldType([In] [Out] ref short p0);
        [DispId(1745027076)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern short get_FieldType();
        [DispId(1745027075)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_FieldSize([In] [Out] ref short p0);
        [DispId(1745027075)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern short get_FieldSize();
        [DispId(1745027074)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_FieldDecimal([In] [Out] ref short p0);
        [DispId(1745027074)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern short get_FieldDecimal();
        /// <summary>
        /// Value is marshalled as a VARIANT, so it can carry whatever type the field holds and
        /// comes back to .NET as a boxed object.
        /// </summary>
        [DispId(1745027073)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_Value([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object p0);
        [DispId(1745027073)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_Value();
        /// <summary>
        /// Every parameter is marked optional, so a caller may change only some of a field's
        /// settings; FieldType is the only one typed as the enumeration rather than a VARIANT.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ModifyField([In] [MarshalAs(UnmanagedType.Struct)] [Optional] object FieldName, [In] [Optional] eFieldType FieldType, [In] [MarshalAs(UnmanagedType.Struct)] [Optional] object FieldSize, [In] [MarshalAs(UnmanagedType.Struct)] [Optional] object FieldDecimal);
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void DeleteField();
    }
    [ComImport()]
    [ClassInterface(((System.Int16)(0)))]
    [Guid("CF7C141A-3CBE-4D90-A5E1-A2BCC6161460")]
    public class ShapeFieldsClass : _ShapeFields, ShapeFields, System.Collections.IEnumerable
    {
        /// <summary>
        /// Name and type must be given, while size and decimals are optional VARIANTs; the new
        /// field comes back as a COM interface pointer wrapped as ShapeField.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ShapeField CreateField([In] [MarshalAs(UnmanagedType.BStr)] string FieldName, [In] ArcViewShapeFileOCX_zaltazo.eFieldType FieldType, [In] [MarshalAs(UnmanagedType.Struct)] [Optional] object FieldSize, [In] [MarshalAs(UnmanagedType.Struct)] [Optional] object FieldDecimal);
        /// <summary>
        /// Uses the same new-enumerator id and marshaler as the parts collection, so fields can
        /// also be walked with foreach.
        /// </summary>
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(((System.Int16)(64)))]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
    }
}
