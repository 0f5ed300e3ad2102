namespace TelvaBex
{
    using System;
    using System.Runtime.InteropServices;
    // EFIArcHeliceClass
    [System.Runtime.InteropServices.GuidAttribute("8975F9E9-669E-4381-AA35-1956E99615B1")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)(((short)(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate) 
                    | (short)(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden))))]
    public class EFIArcHeliceClass : IEFIArcHelice, EFIArcHelice
    {
        // Methodes
[System.Runtime.InteropServices.DispIdAttribute(4)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void setCentre(double X, double Y, double Z);
/// <summary>
/// setCentre and setNormale use DispIds 4 and 5 here, one higher than on EFIArcClass. DispIds
/// cannot be copied between these wrappers.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(5)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void setNormale(double X, double Y, double Z);
/// <summary>
/// Type is a plain int whose accepted values are set by the library. rayonoutil is the only extra
/// argument compared with ApproximationCentreOutil.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(7)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPLine ApproximationContournage(double Erreur, double lmin, int Type, double rayonoutil);
/// <summary>
/// This takes no Type or rayonoutil, unlike ApproximationContournage. Keep the two DispIds, 7 and
/// 9, distinct.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(9)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPLine ApproximationCentreOutil(double Erreur, double lmin);
    }
}
