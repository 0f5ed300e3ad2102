namespace TelvaBex
{
    using System.Runtime.InteropServices;
    // EFIArcParaboleClass
    [System.Runtime.InteropServices.GuidAttribute("67A27CC8-5087-48B7-B136-EAD47ACB7FB6")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)(((short)(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate) 
                    | (short)(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden))))]
    public class EFIArcParaboleClass : IEFIArcParabole, EFIArcParabole
    {
/// <summary>
/// V is marshalled as a VARIANT, so the compiler checks nothing about its contents.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(1)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void InitArcParabole([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object V);
/// <summary>
/// Same shape as the ellipse arc's method. It returns an EFIPLine interface built from Erreur and
/// lmin.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(2)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPLine getSegmentApproximation(double Erreur, double lmin);
/// <summary>
/// This differs from getSegmentApproximation only in DispId 3. Swapping the two IDs would silently
/// swap the results.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(3)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPLine getArcApproximation(double Erreur, double lmin);
/// <summary>
/// Depart, Fin, Apex and Focal are all EFIPoint. Argument order is the only thing tying each
/// point to its role.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(4)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void InitArcParabole2([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint Depart, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint Fin, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint Apex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint Focal);
    }
}
