/*
 * Declares four COM calls on an external object: Set takes an IEFIAttribut, Get and Remove take an
 * int ID, and CopieVers takes a second list.
 */
namespace TelvaBex
{
    using System.Runtime.InteropServices;


    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("E0C80CC0-0F5A-4C04-A9C5-0F4D47C13AEC")]
    public interface IEFIAttributList
    {
        [DispId(1)]
        void Set([MarshalAs(UnmanagedType.Interface)] IEFIAttribut Attribut);

        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IEFIAttribut Get(int ID);

        [DispId(3)]
        void Remove(int ID);

        /// <summary>
        /// AttlDest is passed as an interface pointer to the caller's list object.
        /// </summary>
        [DispId(4)]
        void CopieVers([MarshalAs(UnmanagedType.Interface)] IEFIAttributList AttlDest);
    }
}
