using SolidWorks.Interop.sldworks;
// ReSharper disable ExplicitCallerInfoArgument

namespace UiManager
{
    /// <summary>
    /// The contract each host UI element follows. Both calls receive the same app and cookie, and
    /// Remove is expected to follow Activate.
    /// </summary>
    public interface ICmdControl
    {
        /// <summary>
        /// Activate the user interface object.
        /// </summary>
        /// <param name="swApp">The SOLIDWORKS Application object.</param>
        /// <param name="cookie">The Add-in cookie.</param>
        void Activate(SldWorks swApp, int cookie);

        /// <summary>
        /// Remove the user interface object.
        /// </summary>
        /// <param name="swApp">The SOLIDWORKS Application object.</param>
        /// <param name="cookie">The Add-in cookie</param>
        void Remove(SldWorks swApp, int cookie);
    }
}
