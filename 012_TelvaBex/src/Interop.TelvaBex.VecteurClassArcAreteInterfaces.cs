/*
 * Declares managed bindings for one creatable COM class and several COM interfaces so that .NET
 * code can create and call them; none of the members has a managed body. Each member is
 * InternalCall with MethodCodeType.Runtime, so the CLR forwards the call across COM. Doubles and
 * ints pass by value, interface-typed arguments pass as interface pointers, and object arguments
 * pass as VARIANTs. The interfaces are dual and dispatchable: early-bound calls use vtable slots
 * in declaration order, and late-bound IDispatch calls use the DispId numbers. Calls chain by
 * handing returned EFIVecteur, EFIPoint and EFIPLine references to other calls, and any state
 * lives in the COM objects.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace TelvaBex
{
    
    /// <summary>
    /// A ComImport class marked FCanCreate, so `new EFIVecteurClass()` asks COM to create the
    /// object registered under this Guid and wraps it in a runtime callable wrapper that can be
    /// cast to the three listed interfaces. With ClassInterfaceType.None no class interface is
    /// exposed, so COM clients see only those interfaces. No PreserveSig is applied anywhere, so a
    /// failing HRESULT from any member is thrown as an exception, and each declared return type is
    /// the method's retval.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("B74CCEE8-DC14-4865-B43F-911698CFA4C4")]
    [ComImport]
    public class EFIVecteurClass : IEFIVecteur, EFIVecteur, IEFIAttributList
    {
        /// <summary>
        /// Late-bound callers reach this member as DispId 4. Changing a DispId here silently sends
        /// such calls to whichever member now owns the number.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void setVecteur(double X, double Y, double Z);

        /// <summary>
        /// The result comes back as an interface pointer wrapped in a runtime callable wrapper, so
        /// the caller holds an EFIVecteur reference, not managed data.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern EFIVecteur Copie();

        /// <summary>
        /// V2 is marshalled as an interface pointer; a null reference goes across as a null
        /// pointer, and the result is a fresh EFIVecteur reference.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern EFIVecteur Vect([MarshalAs(UnmanagedType.Interface)] EFIVecteur V2);

        /// <summary>
        /// Takes the same kind of argument as Vect but returns a plain double instead of an
        /// interface.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern double Scal([MarshalAs(UnmanagedType.Interface)] EFIVecteur V2);

        /// <summary>
        /// Both parameters are ref, so COM receives the addresses of the caller's two variables and
        /// can write into them. C# requires both to be assigned before the call, for example
        /// `double c = 0, a = 0; v.getCA(ref c, ref a);`.
        /// </summary>
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void getCA(ref double C, ref double A);

        /// <summary>
        /// Takes two arguments here; IEFIArrete.Rotate further down adds an optional third VARIANT
        /// argument.
        /// </summary>
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Rotate([MarshalAs(UnmanagedType.Interface)] EFIVecteur Axe, double alpha);

        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Normalise();

        /// <summary>
        /// Takes two EFIPoint references, a different interface type from EFIVecteur, so vector
        /// objects cannot be passed here without a cast that COM accepts.
        /// </summary>
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] EFIPoint PD, [MarshalAs(UnmanagedType.Interface)] EFIPoint PF);

        [DispId(12)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern double Norme();

        /// <summary>
        /// M travels as a VARIANT. A managed double[] becomes a VARIANT holding a SAFEARRAY of
        /// doubles (VT_ARRAY | VT_R8), and a boxed double becomes VT_R8.
        /// </summary>
        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void MultMatrix([MarshalAs(UnmanagedType.Struct)] object M);

        /// <summary>
        /// The scalar goes by value as a double; IEFIArrete has a member of the same name and
        /// signature at DispId 26.
        /// </summary>
        [DispId(14)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void FacteurEchelle(double S);

        /// <summary>
        /// Returns a new EFIVecteur reference rather than void. The C and A parameters have the
        /// same names and types as getCA's outputs, but here they are passed by value.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern EFIVecteur InBase(double C, double A);

        /// <summary>
        /// Same signature as InBase, but at DispId 16. Late-bound callers that confuse 15 and 16
        /// get the other method with no error.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern EFIVecteur RetourBase(double C, double A);

        [DispId(17)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern double AngleOX();

        /// <summary>
        /// The transform arrives as a VARIANT. ITransform below takes the same kind of operation
        /// through a pointer to a double instead.
        /// </summary>
        [DispId(21)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Transform([MarshalAs(UnmanagedType.Struct)] object XForm);

        /// <summary>
        /// Pairs a VARIANT with an int start index, so the VARIANT can carry more values than are
        /// read from it.
        /// </summary>
        [DispId(22)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void InitFromVariant([MarshalAs(UnmanagedType.Struct)] object V, int startindex);

        /// <summary>
        /// The returned VARIANT is unmarshalled to an object; an array-valued VARIANT reaches
        /// managed code as a managed array.
        /// </summary>
        [DispId(23)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern object ToVariant();

        /// <summary>
        /// ref double passes the address of one double variable, not a VARIANT, so no SAFEARRAY is
        /// built.
        /// </summary>
        [DispId(24)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void ITransform(ref double XForm);

        /// <summary>
        /// Attribute order does not matter; this member binds the same way as those that list
        /// DispId first.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(25)]
        public virtual extern void TransformInverse([MarshalAs(UnmanagedType.Struct)] object XForm);

        /// <summary>
        /// The ref counterpart of TransformInverse, just as ITransform is the counterpart of
        /// Transform.
        /// </summary>
        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void ITransformInverse(ref double XForm);

        /// <summary>
        /// plane travels as a VARIANT. IEFIArrete.Mirror takes the same shape of argument but sits
        /// at DispId 40.
        /// </summary>
        [DispId(27)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Mirror([MarshalAs(UnmanagedType.Struct)] object plane);

        /// <summary>
        /// This member and the three after it carry no DispId. They are bound through the interface
        /// they implement, and IEFIAttribut values cross as interface pointers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Set([MarshalAs(UnmanagedType.Interface)] IEFIAttribut Attribut);

        /// <summary>
        /// A null interface pointer returned by COM becomes a null reference, so check the result
        /// before using it.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern IEFIAttribut Get(int ID);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Remove(int ID);

        /// <summary>
        /// The destination is typed IEFIAttributList, which this class itself implements, so
        /// another EFIVecteurClass instance is an acceptable argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void CopieVers([MarshalAs(UnmanagedType.Interface)] IEFIAttributList AttlDest);
    }

    /// <summary>
    /// Because this is a ComImport interface, the order of its members fixes vtable slots.
    /// Inserting or reordering members breaks early-bound calls, while late-bound calls keep
    /// working through the DispIds.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("8ECD4F49-701A-42E9-8338-CC830F18CAB1")]
    [ComImport]
    public interface IEFIArc
    {
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void setCentre(double X, double Y, double Z);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(4)]
        void setNormale(double X, double Y, double Z);

        /// <summary>
        /// Returns an int, while IEFIAreteCercle.Init3Points has the same parameters and returns
        /// void, so code written against one does not compile unchanged against the other.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(6)]
        int Init3Points([MarshalAs(UnmanagedType.Interface)] EFIPoint P1, [MarshalAs(UnmanagedType.Interface)] EFIPoint P2, [MarshalAs(UnmanagedType.Interface)] EFIPoint P3);
    }

    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("B90AE3BB-A804-4CD5-9D83-E01E1F5B1189")]
    [ComImport]
    public interface IEFIArcEllipse
    {
        /// <summary>
        /// Takes all of its input as one VARIANT. InitArcEllipse2 below takes its input as five
        /// points and a double.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void InitArcEllipse([MarshalAsAttribute(UnmanagedType.Struct)] object V);

        /// <summary>
        /// This member and getArcApproximation share the (double, double) signature and the
        /// EFIPLine result, and differ only by DispId 2 versus 3.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getSegmentApproximation(double Erreur, double lmin);

        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        EFIPLine getArcApproximation(double Erreur, double lmin);

        /// <summary>
        /// sens is a double, not a bool or an int, so a value like 1.0 or -1.0 goes across as VT_R8
        /// under late binding.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void InitArcEllipse2([MarshalAs(UnmanagedType.Interface)] EFIPoint Depart, [MarshalAs(UnmanagedType.Interface)] EFIPoint Fin, [MarshalAs(UnmanagedType.Interface)] EFIPoint Centre, [MarshalAs(UnmanagedType.Interface)] EFIPoint Major, [MarshalAs(UnmanagedType.Interface)] EFIPoint Minor, double sens);
    }

    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("4EA16506-2214-4927-BA89-D73AE659DA6D")]
    [ComImport]
    public interface IEFIArcHelice
    {
        /// <summary>
        /// Same signatures as IEFIArc.setCentre and setNormale, but at DispIds 4 and 5 instead of 3
        /// and 4. Late-bound callers must use each interface's own numbers.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void setCentre(double X, double Y, double Z);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(5)]
        void setNormale(double X, double Y, double Z);

        /// <summary>
        /// Takes the same two leading doubles as ApproximationCentreOutil, plus an int and a
        /// double; the int values this method accepts are not defined here.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        EFIPLine ApproximationContournage(double Erreur, double lmin, int Type, double rayonoutil);

        [DispId(9)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        EFIPLine ApproximationCentreOutil(double Erreur, double lmin);
    }

    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("717875FF-958C-44A1-977F-3C710D2BA1F8")]
    [ComImport]
    public interface IEFIArcParabole
    {
        /// <summary>
        /// Laid out like IEFIArcEllipse: DispId 1 initialises from a VARIANT, 2 and 3 return
        /// EFIPLine approximations, and 4 initialises from points.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void InitArcParabole([MarshalAsAttribute(UnmanagedType.Struct)] object V);

        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        EFIPLine getSegmentApproximation(double Erreur, double lmin);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getArcApproximation(double Erreur, double lmin);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void InitArcParabole2([MarshalAs(UnmanagedType.Interface)] EFIPoint Depart, [MarshalAs(UnmanagedType.Interface)] EFIPoint Fin, [MarshalAs(UnmanagedType.Interface)] EFIPoint Apex, [MarshalAs(UnmanagedType.Interface)] EFIPoint Focal);
    }

    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("E5FDDD46-6585-4E55-8633-4C8E631064A4")]
    [ComImport]
    public interface IEFIAreteCercle
    {
        /// <summary>
        /// The same centre and normal setters as the arc interfaces, here at DispIds 1 and 2.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void setCentre(double X, double Y, double Z);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(2)]
        void setNormale(double X, double Y, double Z);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Init3Points([MarshalAs(UnmanagedType.Interface)] EFIPoint P1, [MarshalAs(UnmanagedType.Interface)] EFIPoint P2, [MarshalAs(UnmanagedType.Interface)] EFIPoint P3);

        /// <summary>
        /// nb is an int passed by value, and the result is an EFIPLine reference.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        EFIPLine Cut(int nb);

        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Debug();

        /// <summary>
        /// The bool result is marshalled from a COM boolean, and the EFIPLine argument goes across
        /// as an interface pointer.
        /// </summary>
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool InitApproximation([MarshalAs(UnmanagedType.Interface)] EFIPLine PL);

        /// <summary>
        /// Mixes three argument kinds, a vector interface, a point interface and a plain double, in
        /// that fixed order.
        /// </summary>
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void InitNormaleCentreRayon([MarshalAs(UnmanagedType.Interface)] EFIVecteur VN, [MarshalAs(UnmanagedType.Interface)] EFIPoint PC, double R);
    }

    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("64DED062-13FD-43B5-B4BF-B96A055FCE4F")]
    [ComImport]
    public interface IEFIArrete
    {
        /// <summary>
        /// The largest interface here. Many of its transforms take VARIANT arguments, so managed
        /// arrays or boxed numbers must be shaped to what the COM side reads.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ChangeType(int Type);

        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void setDepart(double X, double Y, double Z);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(9)]
        void setFin(double X, double Y, double Z);

        /// <summary>
        /// Returns EFIArrete rather than IEFIArrete, so the copy is typed through a different
        /// interface from this one.
        /// </summary>
        [DispId(10)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        EFIArrete Copie();

        [DispId(12)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool IsOn([MarshalAs(UnmanagedType.Interface)] EFIPoint P);

        /// <summary>
        /// Both arguments are marshalled as IDispatch pointers, so any object exposing IDispatch
        /// can be passed. The method returns nothing, so any result must reach the caller through
        /// those objects or this object's state.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(13)]
        void Intersection([MarshalAs(UnmanagedType.IDispatch)] object objet, [MarshalAs(UnmanagedType.IDispatch)] object Collection);

        [DispId(14)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Insere([MarshalAs(UnmanagedType.IDispatch)] object objet);

        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        double getAngleSommet([MarshalAs(UnmanagedType.Interface)] EFIPoint P);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(16)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIVecteur getNormale();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(18)]
        void Init([MarshalAs(UnmanagedType.Struct)] object V);

        /// <summary>
        /// When Tangente or DeriveSeconde is omitted, C# passes the boxed int 0, which arrives as a
        /// VT_I4 VARIANT. Both are by-value VARIANTs marked In, so nothing written into them
        /// returns to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(19)]
        EFIPoint Eval(double T, [DefaultParameterValue(0), MarshalAs(UnmanagedType.Struct), In, Optional] object Tangente, [DefaultParameterValue(0), MarshalAs(UnmanagedType.Struct), In, Optional] object DeriveSeconde);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(20)]
        double getLongueur();

        /// <summary>
        /// PAxe is optional and defaults to a VT_I4 zero, so two-argument calls compile unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(21)]
        void Rotate([MarshalAs(UnmanagedType.Interface)] EFIVecteur Axe, double alpha, [DefaultParameterValue(0), MarshalAs(UnmanagedType.Struct), In, Optional] object PAxe);

        [DispId(22)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getApproximation();

        [DispId(23)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Retourne();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(24)]
        void MultMatrix([MarshalAs(UnmanagedType.Struct)] object M);

        [DispId(25)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Translate([MarshalAs(UnmanagedType.Struct)] object T);

        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void FacteurEchelle(double S);

        /// <summary>
        /// The reverse direction of Eval in types: Eval maps a double to an EFIPoint, and this
        /// member maps an EFIPoint to a double.
        /// </summary>
        [DispId(27)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        double Parametre([MarshalAs(UnmanagedType.Interface)] EFIPoint P);

        [DispId(28)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool IsValid();

        [DispId(29)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Debug();

        [DispId(30)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Transform([MarshalAs(UnmanagedType.Struct)] object XForm);

        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(31)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        EFIPoint PlusLoinDirection([MarshalAs(UnmanagedType.Interface)] EFIVecteur Direction);

        /// <summary>
        /// This member and SegmenteTournage each take a single double and return an EFIPLine, under
        /// DispIds 33 and 34.
        /// </summary>
        [DispId(33)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine SegmenteTout(double Pas);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(34)]
        EFIPLine SegmenteTournage(double Erreur);

        [DispId(35)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool IsSame([MarshalAs(UnmanagedType.Interface)] EFIArrete Arete);

        [DispId(36)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void InsereParametre(double T);

        /// <summary>
        /// Returns a new EFIArrete reference; decalage goes by value as a double.
        /// </summary>
        [DispId(37)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        EFIArrete Offset(double decalage);

        /// <summary>
        /// VN is ref, so COM receives a pointer to the caller's interface reference and may replace
        /// it. After the call the variable can point to a different object, or to one that was null
        /// before.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(38)]
        bool IsPlane([MarshalAs(UnmanagedType.Interface)] ref EFIVecteur VN);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(39)]
        void ProjectOnPlane([MarshalAs(UnmanagedType.Struct)] object Plan);

        [DispId(40)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Mirror([MarshalAs(UnmanagedType.Struct)] object plane);

        /// <summary>
        /// The same name as EFIVecteurClass.TransformInverse but at DispId 41 instead of 25, so
        /// late-bound numbers are not shared across types.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(41)]
        void TransformInverse([MarshalAs(UnmanagedType.Struct)] object XForm);
    }

    /// <summary>
    /// Two parameterless calls at DispIds 4 and 5. A late-bound caller that swaps the numbers gets
    /// the opposite call with no error.
    /// </summary>
    [Guid("335F34C8-E545-483F-B323-D80FE1F1D412")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface IEFIAttGLSelection
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(4)]
        void Enable();

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Disable();
    }

    /// <summary>
    /// FNonExtensible means the IDispatch side exposes only the members it declares, so late-bound
    /// name lookups for anything else fail.
    /// </summary>
    [Guid("46EF97EF-62C8-4FE7-AEA3-0E30B42C6E66")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface IEFIAttSWSelArete
    {
        /// <summary>
        /// The same name as IEFIArrete.Retourne but at DispId 4 instead of 23.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(4)]
        void Retourne();
    }
}
