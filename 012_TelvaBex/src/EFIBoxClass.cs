/*
 * Wraps a creatable COM box object. Its members take bounds as doubles, points and other boxes as
 * interfaces, and transforms as VARIANTs. They return bools, EFIBox copies or a VARIANT.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("09E0C3A5-4A80-4F79-8CBF-F72259C94F7F"), ComImport, ClassInterface(ClassInterfaceType.None)]
    public class EFIBoxClass : IEFIBox, EFIBox
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIBox Copie();
        /// <summary>
        /// Bounds are interleaved per axis, min then max: a unit cube at the origin is Create(0, 1,
        /// 0, 1, 0, 1), not three minimums followed by three maximums.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        public virtual extern void Create(double xmin, double xmax, double ymin, double ymax, double zmin, double zmax);
        /// <summary>
        /// Intersect answers with a bool, while Intersection returns an EFIBox. Both take the same
        /// Strict flag, so a test and the matching construction use the same rule.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10)]
        public virtual extern bool Intersect([MarshalAs(UnmanagedType.Interface)] EFIBox box, bool Strict);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x11)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIBox Intersection([MarshalAs(UnmanagedType.Interface)] EFIBox box, bool Strict);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(13)]
        public virtual extern bool IsIn([MarshalAs(UnmanagedType.Interface)] EFIPoint P);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
        public virtual extern void Add([MarshalAs(UnmanagedType.Interface)] EFIBox box);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(15)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToVariant();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x12)]
        public virtual extern void AddPoint([MarshalAs(UnmanagedType.Interface)] EFIPoint pt);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(14)]
        public virtual extern void Transform([MarshalAs(UnmanagedType.Struct)] object XForm);
        /// <summary>
        /// Transform and TransformInverse share a VARIANT signature. Their DispIds are 14 and 0x17
        /// (23), and late-bound callers must use these ids, not declaration order.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x17)]
        public virtual extern void TransformInverse([MarshalAs(UnmanagedType.Struct)] object XForm);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x13)]
        public virtual extern void InitWithPoint([MarshalAs(UnmanagedType.Interface)] EFIPoint pt);
    }
}
