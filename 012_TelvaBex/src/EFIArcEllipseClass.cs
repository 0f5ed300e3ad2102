namespace TelvaBex
{
    using System.Runtime.InteropServices;
    // EFIArcEllipseClass
    [System.Runtime.InteropServices.GuidAttribute("C4296986-37E8-4142-99F6-B9325D491AE2")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)(((short)(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate) 
                    | (short)(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden))))]
    public class EFIArcEllipseClass : IEFIArcEllipse, EFIArcEllipse
    {
/// <summary>
/// Because of UnmanagedType.Struct, V travels as a VARIANT. Any boxed value compiles, and the
/// library alone decides what it accepts.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(1)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void InitArcEllipse([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object V);
/// <summary>
/// Both approximation methods take the same two doubles and return an EFIPLine interface. The
/// parabola arc uses the same signatures under DispIds 2 and 3.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(2)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPLine getSegmentApproximation(double Erreur, double lmin);
[System.Runtime.InteropServices.DispIdAttribute(3)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPLine getArcApproximation(double Erreur, double lmin);
/// <summary>
/// All five points share one type, so swapping arguments still compiles but changes the ellipse.
/// The order must stay Depart, Fin, Centre, Major, Minor. sens is a double, not a bool.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(4)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void InitArcEllipse2([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint Depart, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint Fin, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint Centre, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint Major, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint Minor, double sens);
    }
}
