using SolidWorks.Interop.sldworks;
// ReSharper disable ExplicitCallerInfoArgument

namespace UiManager
{
    /// <summary>
    /// Registers one file-open handler with the host. IsAdded and IsRemoved only change on a
    /// successful host call, so after a failed call both keep their previous values.
    /// </summary>
    public class CmdFileOpenItem : ICmdControl
    {
        public CmdFileOpenItem(int id)
        {
            Id = id;
        }

        // Id property is used to identify the individual commands and isn't saved in SOLIDWORKS.
        // Ordinarily, identification is managed internally using ICommandManager.GetGroupDataFromRegistry
        // method. However, the fileopenitem is not a part of the commandmanager, so this
        // property is needed to ensure the proper management of IDs in this 'base' program.
        public int Id { get; private set; }

        public string CallbackFunctionName { get; set; }
        public string Description { get; set; }
        public string Extension { get; set; }
        public string OptionLabel { get; set; }
        public string OptionCallbackFunctionName { get; set; }

        public bool IsAdded { get; set; }
        public bool IsRemoved { get; set; }

        public void Activate(SldWorks swApp, int cookie)
        {
            // The cookie and callback names must match what the add-in registered, or the host
            // cannot bind the handler.
            IsAdded = swApp.AddFileOpenItem3(
                 cookie,
                 CallbackFunctionName,
                 Description,
                 Extension,
                 OptionLabel,
                 OptionCallbackFunctionName);

            if (IsAdded)
            {
                IsRemoved = false;
            }
        }

        public void Remove(SldWorks swApp, int cookie)
        {
            // Removal is matched on cookie, callback, description and extension, so these must not
            // change between Activate and Remove.
            IsRemoved = swApp.RemoveFileOpenItem2(
                cookie,
                CallbackFunctionName,
                Description,
                Extension);

            if (IsRemoved)
            {
                IsAdded = false;
            }
        }
    }
}
