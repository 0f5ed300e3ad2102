/*
 * Declares a creatable COM coclass with one member, Copie, which returns another EFIAttUNIWIN
 * interface wrapped for managed callers.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("BC8DF916-35EA-4295-9624-5AB290914315"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), ComImport]
    public class EFIAttUNIWINClass : IEFIAttUNIWIN, EFIAttUNIWIN
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x11)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIAttUNIWIN Copie();
    }
}
