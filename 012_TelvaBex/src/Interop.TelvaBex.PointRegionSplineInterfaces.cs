#pragma warning disable 1591

namespace TelvaBex
{
    using System.Runtime.InteropServices;

    /// <summary>
    ///    Interface IEFIPoint
    /// </summary>
    [Guid("1816CEA5-625C-4383-89B7-770081E896BD")]
    [InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
    [TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable | System.Runtime.InteropServices.TypeLibTypeFlags.FDual)]
    [ComImport()]
    public interface IEFIPoint
    {
        
        /// <summary>
        /// For a dual ComImport interface, the vtable slot of each method comes from its position
        /// in the declaration, after the slots of IUnknown and IDispatch. Inserting, removing or
        /// reordering members misaligns every later early-bound call. A DispId only has to match
        /// the server's id for late-bound calls.
        /// </summary>
        [DispId(4)]
        void setPoint(double X, double Y, double Z);
        
        /// <summary>
        /// Returns a separate EFIPoint interface pointer, wrapped in its own runtime callable
        /// wrapper. Failures come back as HRESULTs, and because these methods do not preserve
        /// signatures, a failing HRESULT is raised as a COMException.
        /// </summary>
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPoint Copie();
        
        /// <summary>
        /// The argument is marshaled as an IDispatch pointer rather than a typed interface, so it
        /// is not restricted to EFIPoint at compile time. A managed object passed here is exposed
        /// to the server through a COM callable wrapper.
        /// </summary>
        [DispId(6)]
        double Distance([MarshalAs(UnmanagedType.IDispatch)] object objet);
        
        /// <summary>
        /// Normale is Optional with DefaultParameterValue(0). When a C# caller omits it, the
        /// compiler supplies the boxed integer 0, so the server receives a VARIANT holding integer
        /// 0 rather than a missing-argument marker.
        /// </summary>
        [DispId(7)]
        double AngleAuSommet(
                    [MarshalAs(UnmanagedType.Interface), In()] EFIPoint PD,
                    [MarshalAs(UnmanagedType.Interface), In()] EFIPoint PF,
                    [Optional, In(), MarshalAs(UnmanagedType.Struct), DefaultParameterValue(0)] object Normale);
        
        /// <summary>
        /// PAxe follows the same optional pattern as Normale in AngleAuSommet: when it is omitted,
        /// a VARIANT with integer 0 is sent.
        /// </summary>
        [DispId(8)]
        void Rotate(
                    [MarshalAs(UnmanagedType.Interface), In()] EFIVecteur Axe,
                    double alpha,
                    [Optional, In(), MarshalAs(UnmanagedType.Struct), DefaultParameterValue(0)] object PAxe);
        
        /// <summary>
        /// MarshalAs Struct turns the object into a VARIANT. A managed double[] travels as a
        /// SAFEARRAY of doubles, and a boxed scalar travels as a scalar VARIANT.
        /// </summary>
        [DispId(9)]
        void MultMatrix([MarshalAs(UnmanagedType.Struct), In()] object M);
        
        [DispId(10)]
        void FacteurEchelle(double S);
        
        [DispId(11)]
        void Translate([MarshalAs(UnmanagedType.Struct), In()] object T);
        
        [DispId(12)]
        void Polar(
                    [MarshalAs(UnmanagedType.Interface), In()] EFIPoint PC,
                    double angle,
                    double rayon);
        
        [DispId(13)]
        double AngleOX([MarshalAs(UnmanagedType.Interface), In()] EFIPoint P2);
        
        [DispId(14)]
        double Distance2D([MarshalAs(UnmanagedType.Interface), In()] EFIPoint P);
        
        [DispId(15)]
        void Transform([MarshalAs(UnmanagedType.Struct), In()] object XForm);
        
        [DispId(16)]
        void InitFromVariant(
                    [MarshalAs(UnmanagedType.Struct), In()] object V,
                    int startindex);
        
        [DispId(17)]
        void AddVecteur([MarshalAs(UnmanagedType.Interface), In()] EFIVecteur V);
        
        [DispId(18)]
        void AddAlphaVecteur(
                    double alpha,
                    [MarshalAs(UnmanagedType.Interface), In()] EFIVecteur V);
        
        /// <summary>
        /// The returned VARIANT is converted back into a managed object, for example a SAFEARRAY
        /// becomes a System.Array. Callers must cast the result to the shape they expect.
        /// </summary>
        [DispId(19)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToVariant();
        
        /// <summary>
        /// Unlike Transform, XForm is a ref double here, so the server receives a pointer to a
        /// double in the caller's storage instead of a VARIANT. Any value the server writes through
        /// it shows up in the caller's variable.
        /// </summary>
        [DispId(20)]
        void ITransform(ref double XForm);
        
        [DispId(21)]
        void TransformInverse([MarshalAs(UnmanagedType.Struct), In()] object XForm);
        
        [DispId(22)]
        void ITransformInverse(ref double XForm);
        
        [DispId(23)]
        void Mirror([MarshalAs(UnmanagedType.Struct), In()] object plane);
    }
    
    /// <summary>
    ///    Interface IEFIRect
    /// </summary>
    [Guid("76A520EA-73C2-4D6A-8A3A-EE486A6439C7")]
    [InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
    [TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable | System.Runtime.InteropServices.TypeLibTypeFlags.FDual)]
    [ComImport()]
    public interface IEFIRect
    {
        
        /// <summary>
        /// The DispIds of this interface jump from 3 to 10. The jump only affects late-bound
        /// lookups, because vtable slots still follow declaration order.
        /// </summary>
        [DispId(1)]
        void Add([MarshalAs(UnmanagedType.Interface), In()] EFIRect rect);
        
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIRect Copie();
        
        [DispId(3)]
        void Create(double xmin, double xmax, double ymin, double ymax);
        
        /// <summary>
        /// A bool return with no MarshalAs uses the default COM marshaling, a 16-bit VARIANT_BOOL,
        /// so it matches the explicit VariantBool on IEFISpline3.IsLine.
        /// </summary>
        [DispId(10)]
        bool IsIn([MarshalAs(UnmanagedType.Interface), In()] EFIPoint P);
        
        [DispId(11)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine CreatePLine(double Z, int sens);
        
        [DispId(12)]
        void Transform([MarshalAs(UnmanagedType.Struct), In()] object XForm);
        
        [DispId(13)]
        void TransformInverse([MarshalAs(UnmanagedType.Struct), In()] object XForm);
    }
    
    /// <summary>
    ///    Interface IEFIRegion
    /// </summary>
    [Guid("807C55D1-3FCF-43F8-B1DE-88BDD732C04B")]
    [InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
    [TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable | System.Runtime.InteropServices.TypeLibTypeFlags.FDual)]
    [ComImport()]
    public interface IEFIRegion
    {
        
        /// <summary>
        /// The I4 result arrives as an ordinary return value, separate from the HRESULT. Callers
        /// must read it themselves, because only a failing HRESULT raises an exception.
        /// </summary>
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.I4)]
        int Init([MarshalAs(UnmanagedType.Interface), In()] EFIPLine pline);
        
        /// <summary>
        /// Boolean returns a region and also fills retour, an [out] 32-bit integer the caller
        /// receives through the out argument. Operation is a plain integer whose valid values are
        /// defined by the server.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIRegion Boolean(
                    [MarshalAs(UnmanagedType.I4), In()] int Operation,
                    [MarshalAs(UnmanagedType.Interface), In()] EFIRegion region2,
                    [MarshalAs(UnmanagedType.I4)] out int retour);
        
        /// <summary>
        /// col is passed as a raw IDispatch pointer, so the compiler does not check the kind of
        /// collection; only the server decides what it accepts.
        /// </summary>
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.I4)]
        int InitCol([MarshalAs(UnmanagedType.IDispatch), In()] object col);
        
        [DispId(4)]
        bool IsIn([MarshalAs(UnmanagedType.Interface), In()] EFIPoint P);
        
        /// <summary>
        /// This method is named In, while the In() written on parameters is
        /// InteropServices.InAttribute, which marks an argument as flowing only from caller to
        /// server. The two are unrelated.
        /// </summary>
        [DispId(5)]
        void In(
                    [MarshalAs(UnmanagedType.Interface), In()] EFIPLine pline,
                    double TOL,
                    [MarshalAs(UnmanagedType.IDispatch)] object Collection);
        
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.I4)]
        int InitUsine(
                    [MarshalAs(UnmanagedType.Interface), In()] EFIPLine pline,
                    double rayonoutil,
                    [MarshalAs(UnmanagedType.Interface), In()] EFIVecteur Normale);
        
        /// <summary>
        /// Collection has no In attribute but is still an interface pointer passed by value. The
        /// server can add items to it but cannot replace the caller's reference.
        /// </summary>
        [DispId(7)]
        void getColPoche([MarshalAs(UnmanagedType.IDispatch)] object Collection);
        
        [DispId(8)]
        void Out(
                    [MarshalAs(UnmanagedType.Interface), In()] EFIPLine pline,
                    double TOL,
                    [MarshalAs(UnmanagedType.IDispatch)] object Collection);
        
        [DispId(9)]
        [return: MarshalAs(UnmanagedType.I4)]
        int InitTrace([MarshalAs(UnmanagedType.IDispatch), In()] object objet);
        
        [DispId(10)]
        void ToutOuvert();
        
        [DispId(11)]
        void getColPocheNET([MarshalAs(UnmanagedType.IDispatch)] object CollectionNET);
        
        [DispId(12)]
        void Scale(double S);
        
        [DispId(13)]
        void Translate([MarshalAs(UnmanagedType.Struct), In()] object T);
        
        [DispId(14)]
        void MultMatrix([MarshalAs(UnmanagedType.Struct), In()] object M);
        
        [DispId(15)]
        void Transform([MarshalAs(UnmanagedType.Struct), In()] object M);
    }
    
    /// <summary>
    ///    Interface IEFISWBodyMesh
    /// </summary>
    [Guid("A83D16C1-5DF2-40B1-8A75-590303E2AADB")]
    [InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
    [TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible)]
    [ComImport()]
    public interface IEFISWBodyMesh
    {
        
        /// <summary>
        /// This interface is also flagged FNonExtensible, which tells IDispatch clients that its
        /// member set is fixed at run time. UseHighQuality is sent as a VARIANT_BOOL, where true is
        /// -1 and false is 0.
        /// </summary>
        [DispId(1)]
        void LoadBody(
                    [MarshalAs(UnmanagedType.IDispatch), In()] object pBody,
                    double Erreur,
                    double AngleErreur,
                    [MarshalAs(UnmanagedType.VariantBool), In()] bool UseHighQuality);
        
        [DispId(2)]
        void Selection(
                    [MarshalAs(UnmanagedType.Struct), In()] object VSelection,
                    [MarshalAs(UnmanagedType.VariantBool), In()] bool Append);
        
        /// <summary>
        /// LoadBody2 takes the same arguments as LoadBody, with an extra IDispatch pointer, pMDoc,
        /// placed first. Swapping the two object arguments still compiles, because both are typed
        /// as object.
        /// </summary>
        [DispId(4)]
        void LoadBody2(
                    [MarshalAs(UnmanagedType.IDispatch), In()] object pMDoc,
                    [MarshalAs(UnmanagedType.IDispatch), In()] object pBody,
                    double Erreur,
                    double AngleErreur,
                    [MarshalAs(UnmanagedType.VariantBool), In()] bool UseHighQuality);
        
        [DispId(5)]
        void SetSectionPosition(
                    double Position,
                    double A,
                    double C);
        
        [DispId(6)]
        void Set3XRDirection(
                    double A,
                    double C);
        
        [DispId(7)]
        void Set3XRSectionPosition(double Position);
    }
    
    /// <summary>
    ///    Interface IEFISpline3
    /// </summary>
    [Guid("B6AA79EB-C180-4142-94FD-A0FE94EA8E57")]
    [InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
    [TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable | System.Runtime.InteropServices.TypeLibTypeFlags.FDual)]
    [ComImport()]
    public interface IEFISpline3
    {
        
        /// <summary>
        /// V is marshaled as a VARIANT, so a managed array is sent as a SAFEARRAY. The element
        /// layout is whatever the server expects.
        /// </summary>
        [DispId(1)]
        void InitSpline([MarshalAs(UnmanagedType.Struct), In()] object V);
        
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getSegmentApproximation(double Erreur, double lmin);
        
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getEnveloppe();
        
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object TestIntersection();
        
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getArcApproximation(double Erreur, double lmin);
        
        [DispId(6)]
        void InitSplinetdtf(
                    [MarshalAs(UnmanagedType.Struct), In()] object V,
                    double td,
                    double tf);
        
        [DispId(7)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPoint getControlPoint([MarshalAs(UnmanagedType.I4), In()] int ind);
        
        /// <summary>
        /// Uniforme is sent as a VARIANT_BOOL, and PLI is passed as an EFIPLine interface pointer,
        /// not as an array of points.
        /// </summary>
        [DispId(8)]
        void InitInterpolation(
                    [MarshalAs(UnmanagedType.Interface), In()] EFIPLine PLI,
                    [MarshalAs(UnmanagedType.VariantBool), In()] bool Uniforme);
        
        [DispId(9)]
        void InitInterpolationTangente(
                    [MarshalAs(UnmanagedType.Interface), In()] EFIPLine PLI,
                    [MarshalAs(UnmanagedType.Interface), In()] EFIVecteur VTDebut,
                    [MarshalAs(UnmanagedType.Interface), In()] EFIVecteur VTFin,
                    [MarshalAs(UnmanagedType.VariantBool), In()] bool Uniforme);
        
        [DispId(10)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine Decompose();
        
        [DispId(11)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getPolygone();
        
        /// <summary>
        /// The explicit VariantBool attribute gives the same 16-bit encoding that the default bool
        /// marshaling already produces.
        /// </summary>
        [DispId(12)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        bool IsLine();
    }
    
    /// <summary>
    ///    Interface IEFIVecteur
    /// </summary>
    [Guid("DD6D380B-EB60-4404-B9FF-6778B23A48E7")]
    [InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
    [TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable | System.Runtime.InteropServices.TypeLibTypeFlags.FDual)]
    [ComImport()]
    public interface IEFIVecteur
    {
        
        /// <summary>
        /// IEFIVecteur repeats many IEFIPoint members, such as Copie, MultMatrix, Transform,
        /// InitFromVariant, ToVariant and Mirror, but from Transform onward its DispIds differ from
        /// IEFIPoint's. Late-bound code therefore cannot reuse ids across the two interfaces.
        /// </summary>
        [DispId(4)]
        void setVecteur(double X, double Y, double Z);
        
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIVecteur Copie();
        
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIVecteur Vect([MarshalAs(UnmanagedType.Interface), In()] EFIVecteur V2);
        
        [DispId(7)]
        double Scal([MarshalAs(UnmanagedType.Interface), In()] EFIVecteur V2);
        
        /// <summary>
        /// Both arguments are ref doubles passed as pointers. C# requires them to be definitely
        /// assigned before the call, and any values the server stores in them are visible
        /// afterwards.
        /// </summary>
        [DispId(8)]
        void getCA(ref double C, ref double A);
        
        [DispId(9)]
        void Rotate(
                    [MarshalAs(UnmanagedType.Interface), In()] EFIVecteur Axe,
                    double alpha);
        
        [DispId(10)]
        void Normalise();
        
        [DispId(11)]
        void Init(
                    [MarshalAs(UnmanagedType.Interface), In()] EFIPoint PD,
                    [MarshalAs(UnmanagedType.Interface), In()] EFIPoint PF);
        
        [DispId(12)]
        double Norme();
        
        [DispId(13)]
        void MultMatrix([MarshalAs(UnmanagedType.Struct), In()] object M);
        
        [DispId(14)]
        void FacteurEchelle(double S);
        
        [DispId(15)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIVecteur InBase(double C, double A);
        
        [DispId(16)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIVecteur RetourBase(double C, double A);
        
        [DispId(17)]
        double AngleOX();
        
        /// <summary>
        /// DispIds here skip from 17 to 21. Vtable order still comes from the declaration, so
        /// Transform follows AngleOX for early-bound calls.
        /// </summary>
        [DispId(21)]
        void Transform([MarshalAs(UnmanagedType.Struct), In()] object XForm);
        
        [DispId(22)]
        void InitFromVariant(
                    [MarshalAs(UnmanagedType.Struct), In()] object V,
                    int startindex);
        
        [DispId(23)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToVariant();
        
        /// <summary>
        /// ITransform and ITransformInverse take a pointer to a caller-owned double, while
        /// Transform and TransformInverse take a VARIANT. The two forms are not interchangeable at
        /// the call site.
        /// </summary>
        [DispId(24)]
        void ITransform(ref double XForm);
        
        [DispId(25)]
        void TransformInverse([MarshalAs(UnmanagedType.Struct), In()] object XForm);
        
        [DispId(26)]
        void ITransformInverse(ref double XForm);
        
        [DispId(27)]
        void Mirror([MarshalAs(UnmanagedType.Struct), In()] object plane);
    }
    
    /// <summary>
    ///    Interface IGLDraw
    /// </summary>
    [Guid("3C62E934-9792-4ACD-8507-B4F072D487F9")]
    [InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    [TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDual)]
    [ComImport()]
    public interface IGLDraw
    {
        
        /// <summary>
        /// IGLDraw is declared InterfaceIsIUnknown, so its methods sit directly after IUnknown's
        /// three slots. Its DispIds play no part in calls made through this declaration, and it
        /// cannot be driven late-bound from here.
        /// </summary>
        [DispId(1)]
        void Draw(int mode);
        
        [DispId(2)]
        void Draw2D(int mode);
        
        /// <summary>
        /// getRect and getBox each return interface pointers that are wrapped in new runtime
        /// callable wrappers.
        /// </summary>
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIRect getRect();
        
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIBox getBox();
        
        /// <summary>
        /// Droite is sent as a VARIANT. DistanceProjetee and Elevation are ref doubles, so the
        /// caller must supply assigned variables, and any values the server writes into them are
        /// visible after the call.
        /// </summary>
        [DispId(5)]
        void DistanceDroiteDraw3D(
                    [MarshalAs(UnmanagedType.Struct), In()] object Droite,
                    ref double DistanceProjetee,
                    ref double Elevation);
    }
}
#pragma warning restore 1591
