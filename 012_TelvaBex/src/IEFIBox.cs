/*
 * Declares COM calls on an external EFIBox object: Create takes six doubles as min and max pairs
 * per axis, and the other calls combine boxes, test points, transform by a VARIANT and convert to
 * a VARIANT.
 */
namespace TelvaBex
{
    using System.Runtime.InteropServices;


    [ComImport]
    [Guid("C55552CD-F857-4A7D-8FEA-FEC98D6CB0CF")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IEFIBox
    {
        [DispId(1)]
        void Create(double xmin, double xmax, double ymin, double ymax, double zmin, double zmax);

        [DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIBox Copie();

        [DispId(9)]
        void Add([MarshalAs(UnmanagedType.Interface)] EFIBox box);

        [DispId(13)]
        bool IsIn([MarshalAs(UnmanagedType.Interface)] EFIPoint P);

        /// <summary>
        /// Transform and TransformInverse both take the transform as a VARIANT whose layout the COM
        /// side defines.
        /// </summary>
        [DispId(14)]
        void Transform([MarshalAs(UnmanagedType.Struct)] object XForm);

        [DispId(15)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToVariant();

        /// <summary>
        /// Intersect and Intersection share the Strict flag; the bool is marshaled as a
        /// VARIANT_BOOL under default COM interop rules.
        /// </summary>
        [DispId(16)]
        bool Intersect([MarshalAs(UnmanagedType.Interface)] EFIBox box, bool Strict);

        [DispId(17)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIBox Intersection([MarshalAs(UnmanagedType.Interface)] EFIBox box, bool Strict);

        [DispId(18)]
        void AddPoint([MarshalAs(UnmanagedType.Interface)] EFIPoint pt);

        [DispId(19)]
        void InitWithPoint([MarshalAs(UnmanagedType.Interface)] EFIPoint pt);

        [DispId(23)]
        void TransformInverse([MarshalAs(UnmanagedType.Struct)] object XForm);
    }
}
