namespace TelvaBex
{
    using System.Runtime.InteropServices;
    // EFIAreteCercleClass
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.GuidAttribute("2726DDA5-E6BF-42B8-9B9E-235AB3605405")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)(((short)(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate) 
                    | (short)(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden))))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class EFIAreteCercleClass : IEFIAreteCercle, EFIAreteCercle
    {
/// <summary>
/// On this class setCentre and setNormale are DispIds 1 and 2. On EFIArcClass the same names
/// are 3 and 4.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(1)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void setCentre(double X, double Y, double Z);
[System.Runtime.InteropServices.DispIdAttribute(2)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void setNormale(double X, double Y, double Z);
/// <summary>
/// This returns void here, while the arc's Init3Points returns an int. Code written for one cannot
/// assume the other's contract.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(4)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Init3Points([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint P1, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint P2, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint P3);
/// <summary>
/// This takes an integer count nb rather than the tolerance-style doubles the other approximations
/// use.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(5)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPLine Cut(int nb);
[System.Runtime.InteropServices.DispIdAttribute(8)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Debug();
/// <summary>
/// The bool result is the only signal of whether PL was accepted. PL is passed as an interface
/// pointer.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(9)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool InitApproximation([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPLine PL);
/// <summary>
/// The argument order is normal vector, centre point, then radius. setCentre and setNormale instead
/// take separate X, Y, Z doubles.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(10)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void InitNormaleCentreRayon([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIVecteur VN, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint PC, double R);
    }
}
