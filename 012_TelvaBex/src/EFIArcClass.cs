namespace TelvaBex
{
    using System.Runtime.InteropServices;
    // EFIArcClass
    [System.Runtime.InteropServices.GuidAttribute("C217AAC6-C6F2-422E-BD81-C1E67C78C942")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)(((short)(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate) 
                    | (short)(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden))))]
    public class EFIArcClass : IEFIArc, EFIArc
    {
        // Methodes
[System.Runtime.InteropServices.DispIdAttribute(3)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void setCentre(double X, double Y, double Z);
/// <summary>
/// The DispIds must equal the type library's IDs. Late-bound callers dispatch by these numbers, so
/// renumbering breaks them.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(4)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void setNormale(double X, double Y, double Z);
/// <summary>
/// This returns an int, whereas EFIAreteCercleClass.Init3Points returns nothing. The three
/// points are marshalled as COM interface pointers in the order given.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(6)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int Init3Points([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint P1, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint P2, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint P3);
    }
}
