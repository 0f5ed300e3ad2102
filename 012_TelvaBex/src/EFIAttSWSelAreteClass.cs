namespace TelvaBex
{
    using System.Runtime.InteropServices;
    // EFIAttSWSelAreteClass
    [System.Runtime.InteropServices.GuidAttribute("498A6EF8-5242-4D09-95FC-56FEDEB4EECE")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate))]
    public class EFIAttSWSelAreteClass : IEFIAttSWSelArete, EFIAttSWSelArete
    {
        // Methodes
[System.Runtime.InteropServices.DispIdAttribute(4)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Retourne();
    }
}
