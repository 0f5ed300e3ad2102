namespace TelvaBex
{
    using System;
    using System.Runtime.InteropServices;
    // EFIArreteClass
    [System.Runtime.InteropServices.GuidAttribute("0687088A-7131-4C9C-A8C1-8AD05BE4D70C")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class EFIArreteClass : IEFIArrete, EFIArrete, IEFIAttributList
    {
/// <summary>
/// Every member of this ComImport class is extern InternalCall, so the runtime routes calls to the
/// COM object. No managed body can be added. Type is a library-defined int.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(5)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void ChangeType(int Type);
/// <summary>
/// This takes raw X, Y, Z doubles rather than a EFIPoint. The same applies to setFin.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(8)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void setDepart(double X, double Y, double Z);
[System.Runtime.InteropServices.DispIdAttribute(9)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void setFin(double X, double Y, double Z);
/// <summary>
/// The return value is an EFIArrete interface pointer, so callers receive it through that
/// interface, not this class.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(10)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIArrete Copie();
[System.Runtime.InteropServices.DispIdAttribute(12)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsOn([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint P);
/// <summary>
/// Both arguments are marshalled as IDispatch. The method returns nothing, so any output can only
/// reach the caller through the objects passed in.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(13)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Intersection([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object objet, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object Collection);
/// <summary>
/// objet is marshalled as IDispatch, so its runtime type is not checked at compile time.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(14)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Insere([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object objet);
[System.Runtime.InteropServices.DispIdAttribute(15)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern double getAngleSommet([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint P);
[System.Runtime.InteropServices.DispIdAttribute(16)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIVecteur getNormale();
/// <summary>
/// V is a VARIANT. Whatever boxed value is passed is forwarded unchanged for the library to
/// interpret.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(18)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Init([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object V);
/// <summary>
/// Tangente and DeriveSeconde are optional with a default of 0. A C# caller that omits them sends a
/// boxed 0 in the VARIANT, not a missing-argument marker.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(19)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPoint Eval(double T, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0)] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object Tangente, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0)] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object DeriveSeconde);
[System.Runtime.InteropServices.DispIdAttribute(20)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern double getLongueur();
/// <summary>
/// PAxe is optional with a default of 0, so an omitted axis point is sent as the value 0.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(21)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Rotate([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIVecteur Axe, double alpha, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0)] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object PAxe);
/// <summary>
/// Unlike the arc approximations, this takes no Erreur or lmin. The polyline is produced from the
/// edge alone.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(22)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPLine getApproximation();
[System.Runtime.InteropServices.DispIdAttribute(23)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Retourne();
/// <summary>
/// M is a VARIANT. Matrix layout is not checked on the managed side.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(24)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void MultMatrix([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object M);
/// <summary>
/// T is a VARIANT, not three doubles as in setDepart.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(25)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Translate([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object T);
[System.Runtime.InteropServices.DispIdAttribute(26)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void FacteurEchelle(double S);
[System.Runtime.InteropServices.DispIdAttribute(27)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern double Parametre([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIPoint P);
[System.Runtime.InteropServices.DispIdAttribute(28)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsValid();
[System.Runtime.InteropServices.DispIdAttribute(29)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Debug();
/// <summary>
/// Transform and TransformInverse both take XForm as a VARIANT. Keep their DispIds, 30 and 41,
/// paired correctly.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(30)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Transform([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object XForm);
[System.Runtime.InteropServices.DispIdAttribute(31)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPoint PlusLoinDirection([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIVecteur Direction);
/// <summary>
/// SegmenteTout takes a step Pas, while SegmenteTournage takes Erreur. The two doubles are not
/// interchangeable even though both compile.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(33)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPLine SegmenteTout(double Pas);
[System.Runtime.InteropServices.DispIdAttribute(34)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIPLine SegmenteTournage(double Erreur);
/// <summary>
/// Arete is passed as an EFIArrete interface pointer and compared by the library, not by
/// managed equality.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(35)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsSame([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] EFIArrete Arete);
[System.Runtime.InteropServices.DispIdAttribute(36)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void InsereParametre(double T);
[System.Runtime.InteropServices.DispIdAttribute(37)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EFIArrete Offset(double decalage);
/// <summary>
/// Because VN is ref, the library may replace the caller's variable. Pass a variable whose value
/// may change, not a shared vector that must stay intact.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(38)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsPlane([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] ref EFIVecteur VN);
/// <summary>
/// Plan is a VARIANT, and so is Mirror's plane argument. Their expected contents are checked only
/// by the library.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(39)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void ProjectOnPlane([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object Plan);
[System.Runtime.InteropServices.DispIdAttribute(40)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Mirror([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object plane);
[System.Runtime.InteropServices.DispIdAttribute(41)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void TransformInverse([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object XForm);
/// <summary>
/// Set, Get, Remove and CopieVers implement IEFIAttributList and carry no DispId here. Their
/// signatures must keep matching that interface.
/// </summary>
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Set([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] IEFIAttribut Attribut);
/// <summary>
/// Get looks an attribute up by its integer ID. Remove uses the same ID.
/// </summary>
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern IEFIAttribut Get(int ID);
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Remove(int ID);
/// <summary>
/// This copies from this edge's attribute list into AttlDest, not the other way round.
/// </summary>
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void CopieVers([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] IEFIAttributList AttlDest);
    }
}
