/*
 * Wraps a COM utility component. Creating EFIModeleGeomUtilClass activates the object registered
 * under its GUID, and each extern method is forwarded to it by the runtime. SetEFIModeleGeomTOL
 * and GetEFIModeleGeomTOL exchange plain doubles, while transforms travel either as VARIANTs or as
 * raw double pointers.
 */
namespace TelvaBex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("D3C3CC5F-E1A7-4037-B41B-A4F0593F1457"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class EFIModeleGeomUtilClass : IEFIModeleGeomUtil, EFIModeleGeomUtil
    {
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern double SetEFIModeleGeomTOL([In] double epsilon);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern int Clock();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern double GetEFIModeleGeomTOL();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern int CheckMemory();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string Memoire();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern void SetSldworksPtr([In, MarshalAs(UnmanagedType.IDispatch)] object pDispSldworks);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object InverseXForm([MarshalAs(UnmanagedType.Struct), In] object XForm);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern void iInverseXForm(ref double XForm, ref double XForm_i);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern void MultXForm([MarshalAs(UnmanagedType.Struct), In] object XForm1, [MarshalAs(UnmanagedType.Struct), In] object XForm2, [MarshalAs(UnmanagedType.Struct)] ref object XForm);
    }
}
