/*
 * Declares a dual COM interface that is set up with an IDispatch object and then takes EFIArrete
 * edges. One method returns an EFIPLine for an edge, and two return EFIMesh pointers, one of them
 * also taking two EFIVecteur arguments.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [ComImport()]
    [Guid("D3F615FA-2314-44CB-9712-7DB3BA9AA86B")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IEFIOutilEM
    {
        /// <summary>
        /// The argument crosses as an IDispatch pointer, and the bool result is marshaled as
        /// VARIANT_BOOL.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool InitOutil([MarshalAs(UnmanagedType.IDispatch)] [In()] object EFIOutil);
        
        /// <summary>
        /// The EFIArrete argument is passed as its COM interface pointer, and the result comes back
        /// wrapped as EFIPLine.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        EFIPLine TraceTournage([MarshalAs(UnmanagedType.Interface)] [In()] EFIArrete ArrDeplacement);

        /// <summary>
        /// VD and VF are vectors passed alongside the edge. The swept volume comes back as a
        /// EFIMesh interface.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        EFIMesh VolumeDeplaceFraisage([MarshalAs(UnmanagedType.Interface)] [In()] EFIArrete ArrDeplacement, [MarshalAs(UnmanagedType.Interface)] [In()] EFIVecteur VD, [MarshalAs(UnmanagedType.Interface)] [In()] EFIVecteur VF);
        
        /// <summary>
        /// Unlike the DispId 3 method, this one takes only the edge and no EFIVecteur arguments.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        EFIMesh VolumeDeplaceTournage([MarshalAs(UnmanagedType.Interface)] [In()] EFIArrete ArrDeplacement);
    }
}
