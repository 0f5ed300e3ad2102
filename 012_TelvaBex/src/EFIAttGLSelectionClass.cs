namespace TelvaBex
{
    using System.Runtime.InteropServices;
    // EFIAttGLSelectionClass
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((short)(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate))]
    [System.Runtime.InteropServices.GuidAttribute("67A42C5C-712D-4AC2-8C12-54C3A5B5B7AA")]
    public class EFIAttGLSelectionClass : IEFIAttGLSelection, EFIAttGLSelection
    {
        // Methodes
[System.Runtime.InteropServices.DispIdAttribute(4)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Enable();
/// <summary>
/// Disable pairs with Enable at DispId 4. Both return void, so neither reports whether the state
/// changed.
/// </summary>
[System.Runtime.InteropServices.DispIdAttribute(5)]
[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Disable();
    }
}
