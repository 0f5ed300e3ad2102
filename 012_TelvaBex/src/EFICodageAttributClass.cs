/*
 * Wraps a creatable COM object exposed through three interfaces, including IEFIAttribut. Its one
 * member, Copie, returns an IEFIAttribut, so copies come back typed as the general attribute
 * interface rather than as EFICodageAttribut.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), Guid("BFEF58D7-EE03-4F7C-B1CF-F20C0F5265EA")]
    public class EFICodageAttributClass : IEFICodageAttribut, EFICodageAttribut, IEFIAttribut
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEFIAttribut Copie();
    }
}
