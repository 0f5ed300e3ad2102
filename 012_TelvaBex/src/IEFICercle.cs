/*
 * Declares COM calls on an external EFICercle object: setters take three doubles, Init3Points
 * takes three points, MultMatrix and Translate take VARIANTs, and Copie and Retourne return
 * EFICercle pointers.
 */
namespace TelvaBex
{
    using System.Runtime.InteropServices;
    
    
    
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("D085D9B8-78FB-4A61-8A7C-B3837095CCC3")]
    public interface IEFICercle
    {
        [DispId(4)]
        void setNormale(double X, double Y, double Z);
        [DispId(6)]
        void setCentre(double X, double Y, double Z);
        /// <summary>
        /// Tangente is optional; a C# caller that omits it sends the default 0, boxed and marshaled
        /// as a VARIANT.
        /// </summary>
        [DispId(7)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPoint Eval(double T, [In, Optional, DefaultParameterValue(0)] [MarshalAs(UnmanagedType.Struct)] object Tangente);
        /// <summary>
        /// nb is an int count passed as is, and the EFIPLine result comes back as an interface
        /// pointer.
        /// </summary>
        [DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine Cut(int nb);
        [DispId(10)]
        void setDepart(double X, double Y, double Z);
        [DispId(13)]
        void Init3Points([MarshalAs(UnmanagedType.Interface)] EFIPoint P1, [MarshalAs(UnmanagedType.Interface)] EFIPoint P2, [MarshalAs(UnmanagedType.Interface)] EFIPoint P3);
        [DispId(14)]
        void MultMatrix([MarshalAs(UnmanagedType.Struct)] object M);
        [DispId(15)]
        void FacteurEchelle(double S);
        [DispId(16)]
        void Translate([MarshalAs(UnmanagedType.Struct)] object T);
        [DispId(17)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFICercle Copie();
        [DispId(18)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFICercle Retourne();
        /// <summary>
        /// The bool result uses default COM marshaling, a VARIANT_BOOL.
        /// </summary>
        [DispId(19)]
        bool IsValid();
    }
}
