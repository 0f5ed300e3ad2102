/*
 * Declares managed wrappers for native COM classes covering 2D drawing attributes, display lists,
 * mesh and transform attributes, intersection points and a medial-axis computation. Each class is
 * a ComImport coclass whose Guid is its class identifier, so constructing one with new asks COM to
 * create the native object. Every member is extern with InternalCall, so the runtime forwards each
 * call to that object instead of running managed code. The classes hold no managed fields, and any
 * state belongs to the native objects.
 */
namespace TelvaBex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// FCanCreate marks the coclass as creatable. ClassInterfaceType.None stops the runtime from
    /// generating a class interface, so the members are exposed through the listed interfaces.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("491557B7-4809-4eab-BBF2-1331D00DFCF1")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class EFIGL2DAttributClass : IEFIGL2DAttribut, EFIGL2DAttribut, IEFIAttribut
    {
        
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void setColor(double R, double g, double b, double alpha);
        
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void setStipple(int factor, int pattern);
        
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Enable();
        
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Disable();
        
        /// <summary>
        /// Egale receives the other attribute as a COM interface pointer and returns a short whose
        /// values are decided by the native object.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern short Egale([MarshalAs(UnmanagedType.Interface)] EFIGL2DAttribut Att);
        
        /// <summary>
        /// The ref parameters let the native object write the current color components back into
        /// the caller's variables. C# requires them to be assigned before the call.
        /// </summary>
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void getColor(ref double R, ref double g, ref double b, ref double alpha);
        
        /// <summary>
        /// This uses the same ref pattern as getColor: factor and pattern are filled in by the
        /// native call.
        /// </summary>
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void getStipple(ref int factor, ref int pattern);
        
        /// <summary>
        /// setColor255 takes integer components where setColor takes doubles, with the fourth
        /// argument in the alpha position.
        /// </summary>
        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void setColor255(int R, int g, int b, int A);
        
        /// <summary>
        /// Copie returns its result as an IEFIAttribut interface pointer, so callers get the
        /// interface and not this concrete class.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEFIAttribut Copie();
    }
    
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("36A6FB5F-C297-42a7-8B4E-1E3D9DD01D8C")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class EFIGLDisplayListClass : IEFIGLDisplayList, EFIGLDisplayList
    {
        
        /// <summary>
        /// Add and Remove marshal their argument as an IDispatch pointer, so the object passed must
        /// be reachable through IDispatch. The bool result comes straight from the native call.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool Add([MarshalAs(UnmanagedType.IDispatch)] object pObject);
        
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool Remove([MarshalAs(UnmanagedType.IDispatch)] object pObject);
        
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
    }
    
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("355BB17B-BC3B-47ae-BE06-6F69CB5978E7")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class EFIGLMeshAttributClass : IEFIGLMeshAttribut, EFIGLMeshAttribut
    {
        
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Enable();
        
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Disable();
        
        /// <summary>
        /// UnmanagedType.Struct marshals the object as a VARIANT, so InitMaterial and GetMaterial
        /// exchange the material as a VARIANT whose contents the native side defines.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void InitMaterial([MarshalAs(UnmanagedType.Struct)] object VMat);
        
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetMaterial();
    }
    
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("5DE4AC6E-9B5D-48e7-A498-3AC9A4650177")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class EFIGLTransformAttributClass : IEFIGLTransformAttribut, EFIGLTransformAttribut
    {
        
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Enable();
        
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Disable();
        
        /// <summary>
        /// setXForm also passes its transform as a VARIANT.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void setXForm([MarshalAs(UnmanagedType.Struct)] object XF);
    }
    
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("91C81845-3AEA-4089-A56A-B205CF645BEA")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class EFIIntersectionPointClass : IEFIIntersectionPoint, EFIIntersectionPoint
    {
        
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void setPoint(double X, double Y, double Z);
    }
    
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("C12D3D6C-2CE5-4fcb-9686-37D1F4B79852")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class EFIMedialAxisClass : IEFIMedialAxis, EFIMedialAxis
    {
        
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ComputeVoronoi(double density);
        
        /// <summary>
        /// Nothing on the managed side enforces an order among Initialize, ComputeVoronoi and
        /// ComputeMedialAxis. Any required sequence is left to the native object.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([MarshalAs(UnmanagedType.IDispatch)] object pObject);
        
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ComputeMedialAxis(double Tolerance, double MaxCornerAngle);
        
        /// <summary>
        /// The polylines come back as a VARIANT converted to a managed object, so callers must cast
        /// it to the type the native side stores.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetMedialAxisPLines();
    }
}
