#pragma warning disable 1591

namespace TelvaBex
{
    /// <summary>
    /// The ComImport attribute and this CLSID make "new EFIPointClass()" call CoCreateInstance
    /// with this GUID. The native server must be registered for it, or construction throws
    /// COMException. Every member is an extern InternalCall routed through the listed COM
    /// interfaces, so no managed body exists to change. The runtime callable wrapper holds a native
    /// reference until Marshal.ReleaseComObject runs or the wrapper is finalized.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("80C89623-F287-4BD8-8B61-930C2030A031")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class EFIPointClass : TelvaBex.IEFIPoint, TelvaBex.EFIPoint, TelvaBex.IEFIAttributList
    {
        
        /// <summary>
        /// The three coordinates are passed by value as 8-byte doubles, with no managed conversion
        /// or check, so NaN or infinity reaches the native object unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public virtual extern void setPoint(double X, double Y, double Z);
        
        /// <summary>
        /// The returned interface pointer is wrapped in a runtime callable wrapper. That wrapper
        /// holds its own reference, separate from the one on this wrapper, unless the server
        /// returns this same object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.EFIPoint Copie();
        
        /// <summary>
        /// objet is marshaled as IDispatch, so any COM-reachable object fits the signature, not
        /// only an EFIPoint, and a managed object is exposed through a COM callable wrapper. Which
        /// kinds are accepted is decided natively. Distance2D, by contrast, types its argument as
        /// EFIPoint.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual extern double Distance([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object objet);
        
        /// <summary>
        /// Normale is optional. When a C# caller omits it, the compiler supplies the
        /// DefaultParameterValue, a boxed int 0, and Struct marshaling turns that into a VARIANT of
        /// type VT_I4 holding 0, not an empty one. Passing null explicitly sends VT_EMPTY instead.
        /// PD and PF must be EFIPoint pointers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual extern double AngleAuSommet([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPoint PD, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPoint PF, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0)] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object Normale);
        
        /// <summary>
        /// PAxe follows the same optional pattern as Normale above: omitting it sends a VT_I4
        /// VARIANT holding 0, while null sends VT_EMPTY. Axe is an EFIVecteur pointer and alpha a
        /// by-value double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual extern void Rotate([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIVecteur Axe, double alpha, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0)] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object PAxe);
        
        /// <summary>
        /// M crosses as a VARIANT. A managed double[] becomes a SAFEARRAY of VT_R8 inside it, and a
        /// double[,] keeps both dimensions, so the caller must build the shape the server expects
        /// on the managed side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual extern void MultMatrix([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object M);
        
        /// <summary>
        /// S is a by-value double, so zero or a negative value is passed through without any
        /// managed check.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual extern void FacteurEchelle(double S);
        
        /// <summary>
        /// T is marshaled as a VARIANT and can hold an array, a scalar or an interface. This
        /// signature does not limit which of these the server accepts.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        public virtual extern void Translate([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object T);
        
        /// <summary>
        /// The return is void and nothing is passed by reference, so any result can only end up in
        /// the native state of this point or of PC.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual extern void Polar([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPoint PC, double angle, double rayon);
        
        /// <summary>
        /// P2 goes in as an EFIPoint pointer, and the computed double comes back directly as the
        /// return value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public virtual extern double AngleOX([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPoint P2);
        
        /// <summary>
        /// Unlike Distance, this takes a typed EFIPoint pointer, so the compiler rejects arguments
        /// that do not implement that interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual extern double Distance2D([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPoint P);
        
        /// <summary>
        /// This is the VARIANT form of the transform. ITransform below takes the same role through
        /// a ref double, and the inverse pair repeats that split.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual extern void Transform([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object XForm);
        
        /// <summary>
        /// startindex is a 32-bit int passed next to the VARIANT V. No managed code ties it to V's
        /// length, so an out-of-range offset is met only by the server.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        public virtual extern void InitFromVariant([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object V, int startindex);
        
        /// <summary>
        /// V is marshaled as an EFIVecteur pointer, so a null argument reaches the server as a null
        /// pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        public virtual extern void AddVecteur([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIVecteur V);
        
        /// <summary>
        /// The scalar comes first and the vector second, the reverse of how AddVecteur alone takes
        /// V.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        public virtual extern void AddAlphaVecteur(double alpha, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIVecteur V);
        
        /// <summary>
        /// The returned VARIANT is converted by its type. A VT_ARRAY of VT_R8 arrives as double[]
        /// and VT_EMPTY arrives as null, so callers must cast to what the server actually fills in.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object ToVariant();
        
        /// <summary>
        /// ref double passes the address of one caller-owned double. A caller handing over a block
        /// of numbers passes ref to the first element of a double[], and whether the server reads
        /// past that element is up to the native code. Any value the server writes shows up in the
        /// caller's variable after the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        public virtual extern void ITransform(ref double XForm);
        
        /// <summary>
        /// Inverse counterpart of Transform, taking the same VARIANT form of XForm.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        public virtual extern void TransformInverse([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object XForm);
        
        /// <summary>
        /// Inverse counterpart of ITransform, with the same ref double convention and the same
        /// write-back into the caller's variable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        public virtual extern void ITransformInverse(ref double XForm);
        
        /// <summary>
        /// plane travels as a VARIANT, like the matrix arguments above, so its layout is fixed only
        /// by what the server reads.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual extern void Mirror([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object plane);
        
        /// <summary>
        /// Set, Get, Remove and CopieVers implement IEFIAttributList. Unlike the point members
        /// above, they carry no DispIdAttribute in this class.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Set([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.IEFIAttribut Attribut);
        
        /// <summary>
        /// ID is a 32-bit int. The returned IEFIAttribut pointer is wrapped for managed use, and a
        /// null pointer from the server comes back as null.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.IEFIAttribut Get(int ID);
        
        /// <summary>
        /// Returns nothing, so the caller gets no managed signal about whether ID was present.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Remove(int ID);
        
        /// <summary>
        /// AttlDest is passed as an IEFIAttributList pointer, and another EFIPointClass instance
        /// qualifies because this class implements that interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void CopieVers([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.IEFIAttributList AttlDest);
    }
    
    /// <summary>
    /// Same wrapper pattern as EFIPointClass, bound to its own CLSID. It exposes IEFIRect and
    /// EFIRect and has no attribute-list members.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("68C8654C-3B03-4322-A386-E47B50429E7C")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class EFIRectClass : TelvaBex.IEFIRect, TelvaBex.EFIRect
    {
        
        /// <summary>
        /// rect must be an EFIRect pointer. The signature also allows passing this same object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual extern void Add([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIRect rect);
        
        /// <summary>
        /// Returns an EFIRect pointer with its own wrapper, as Copie does on the point class.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.EFIRect Copie();
        
        /// <summary>
        /// The four bounds are grouped by axis, xmin then xmax, then ymin then ymax, not as corner
        /// pairs. Every call site must follow that order, since all four are plain doubles and a
        /// swap still compiles.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual extern void Create(double xmin, double xmax, double ymin, double ymax);
        
        /// <summary>
        /// The DispIds jump here from 3 to 10. The bool result crosses as a COM VARIANT_BOOL and is
        /// converted to a managed bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual extern bool IsIn([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPoint P);
        
        /// <summary>
        /// sens is a 32-bit int whose allowed values are set by the server. The result is an
        /// EFIPLine pointer, the type that EFIRegionClass.Init and the region In and Out methods
        /// take.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.EFIPLine CreatePLine(double Z, int sens);
        
        /// <summary>
        /// The rectangle offers only the VARIANT forms of the transforms, without the ref double
        /// variants the point class has.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual extern void Transform([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object XForm);
        
        /// <summary>
        /// Inverse counterpart of Transform above, with the same VARIANT-marshaled XForm.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public virtual extern void TransformInverse([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object XForm);
    }
    
    /// <summary>
    /// Same wrapper pattern, for regions. Most inputs arrive as EFIPLine pointers or as IDispatch
    /// collections.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("3D853AF2-6F56-4E01-A81D-5CCD7CC6A668")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class EFIRegionClass : TelvaBex.IEFIRegion, TelvaBex.EFIRegion
    {
        
        /// <summary>
        /// pline arrives as an EFIPLine pointer, for example one returned by
        /// EFIRectClass.CreatePLine. The meaning of the int result is set by the server and is not
        /// checked here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual extern int Init([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPLine pline);
        
        /// <summary>
        /// Gives two outputs: an EFIRegion pointer as the return value and an int written to
        /// retour. C# makes the caller declare the out variable, and the value is copied back after
        /// the call. Operation is a plain int with no managed enum behind it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.EFIRegion Boolean(int Operation, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIRegion region2, out int retour);
        
        /// <summary>
        /// col is marshaled as IDispatch, so the server works with it only through dispatch calls.
        /// Like Init, the int result is not interpreted in managed code.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual extern int InitCol([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object col);
        
        /// <summary>
        /// Same signature as IsIn on the rectangle class, returning a converted VARIANT_BOOL.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public virtual extern bool IsIn([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPoint P);
        
        /// <summary>
        /// With a void return and no out parameter, output can only land in the object passed as
        /// Collection or in this region. Collection crosses as IDispatch, so a managed collection
        /// is reached through its COM callable wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual extern void In([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPLine pline, double TOL, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object Collection);
        
        /// <summary>
        /// The Normale argument is marshaled as an interface pointer, not a VARIANT, so it must
        /// implement EFIVecteur. A null argument passes a null pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual extern int InitUsine([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPLine pline, double rayonoutil, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIVecteur Normale);
        
        /// <summary>
        /// Follows the same pattern as In: the void return means results, if any, go into the
        /// passed Collection object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual extern void getColPoche([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object Collection);
        
        /// <summary>
        /// Takes the same parameters in the same order as In, so the two can be swapped at a call
        /// site without a compile error.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual extern void Out([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPLine pline, double TOL, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object Collection);
        
        /// <summary>
        /// objet is an IDispatch pointer, and the int result is returned without managed
        /// interpretation, as in Init.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual extern int InitTrace([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object objet);
        
        /// <summary>
        /// Takes and returns nothing, so it acts only on this region's native state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual extern void ToutOuvert();
        
        /// <summary>
        /// Same shape as getColPoche, with its own DispId. Both take an IDispatch object and return
        /// nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        public virtual extern void getColPocheNET([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object CollectionNET);
        
        /// <summary>
        /// Has the same signature as FacteurEchelle on the point class under a different name, so
        /// code shared across both types must call each by its own name.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual extern void Scale(double S);
        
        /// <summary>
        /// T is a VARIANT, as in the point class Translate.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public virtual extern void Translate([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object T);
        
        /// <summary>
        /// M is marshaled as a VARIANT, as on the point class.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual extern void MultMatrix([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object M);
        
        /// <summary>
        /// Here Transform names its VARIANT parameter M, and the region has no inverse form.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual extern void Transform([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object M);
    }
    
    /// <summary>
    /// Same wrapper pattern. Its DispIds run 1, 2, then 4 to 7, skipping 3.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("AB71880D-EEDE-4745-9784-038C636AF8FD")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class EFISWBodyMeshClass : TelvaBex.IEFISWBodyMesh, TelvaBex.EFISWBodyMesh
    {
        
        /// <summary>
        /// pBody must expose IDispatch. UseHighQuality crosses as a VARIANT_BOOL, and the two
        /// doubles are passed by value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual extern void LoadBody([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pBody, double Erreur, double AngleErreur, bool UseHighQuality);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public virtual extern void Selection([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object VSelection, bool Append);
        
        /// <summary>
        /// Same as LoadBody with pMDoc in front. Both objects are plain IDispatch pointers, so the
        /// compiler cannot catch a swapped pMDoc and pBody.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public virtual extern void LoadBody2([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pMDoc, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pBody, double Erreur, double AngleErreur, bool UseHighQuality);
        
        /// <summary>
        /// Takes three by-value doubles. Set3XRDirection and Set3XRSectionPosition below split the
        /// same three values over two calls.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual extern void SetSectionPosition(double Position, double A, double C);
        
        /// <summary>
        /// A and C are by-value doubles in the same order they take in SetSectionPosition.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual extern void Set3XRDirection(double A, double C);
        
        /// <summary>
        /// Takes only Position, the first of SetSectionPosition's three values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual extern void Set3XRSectionPosition(double Position);
    }
    
    /// <summary>
    /// FHidden marks this coclass as hidden in the type library, in addition to creatable. This
    /// affects type browsers, not whether new EFISpline3Class() works.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("FF2DF202-9F43-4987-AA4B-C23FAA1F3E81")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public class EFISpline3Class : TelvaBex.IEFISpline3, TelvaBex.EFISpline3
    {
        
        /// <summary>
        /// V is marshaled as a VARIANT. A managed array becomes a SAFEARRAY, and the layout the
        /// server reads is not fixed by this signature.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual extern void InitSpline([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object V);
        
        /// <summary>
        /// Erreur and lmin are by-value doubles. The result is an EFIPLine pointer, the same
        /// polyline type the rectangle and region classes produce and consume.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.EFIPLine getSegmentApproximation(double Erreur, double lmin);
        
        /// <summary>
        /// Takes no arguments and returns an EFIPLine pointer built from the spline's current
        /// native state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.EFIPLine getEnveloppe();
        
        /// <summary>
        /// The VARIANT result is converted by its runtime type, so the managed object may be an
        /// array, a scalar or null.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object TestIntersection();
        
        /// <summary>
        /// Takes the same parameters as getSegmentApproximation and returns the same EFIPLine type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.EFIPLine getArcApproximation(double Erreur, double lmin);
        
        /// <summary>
        /// Like InitSpline, with td and tf as two extra by-value doubles after V.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual extern void InitSplinetdtf([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object V, double td, double tf);
        
        /// <summary>
        /// ind is a 32-bit int with no managed range check, so any bounds handling happens in the
        /// server.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.EFIPoint getControlPoint(int ind);
        
        /// <summary>
        /// PLI is an EFIPLine pointer, and Uniforme crosses as a VARIANT_BOOL.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual extern void InitInterpolation([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPLine PLI, bool Uniforme);
        
        /// <summary>
        /// VTDebut and VTFin are EFIVecteur pointers, and a null for either reaches the server as a
        /// null pointer. Otherwise this takes the same PLI and Uniforme as InitInterpolation.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual extern void InitInterpolationTangente([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIPLine PLI, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIVecteur VTDebut, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] TelvaBex.EFIVecteur VTFin, bool Uniforme);
        
        /// <summary>
        /// Returns an EFIPLine pointer, so the result can be fed to EFIRegionClass.Init like any
        /// other polyline.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.EFIPLine Decompose();
        
        /// <summary>
        /// Takes no arguments and returns an EFIPLine pointer, as getEnveloppe does.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TelvaBex.EFIPLine getPolygone();
        
        /// <summary>
        /// The VARIANT_BOOL result is converted to a managed bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual extern bool IsLine();
    }
}
