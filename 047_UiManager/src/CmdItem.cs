using SolidWorks.Interop.swconst;
// ReSharper disable ExplicitCallerInfoArgument

namespace UiManager
{
    /// <summary>
    /// Describes one command or spacer in a CmdGroup. Id stays the same from session to session,
    /// while Index and CommandId are filled in by CmdGroup.Activate.
    /// </summary>
    public class CmdItem
    {
        /// <summary>
        /// Initializes a Spacer to the list of CmdItems in this group.
        /// </summary>
        /// <param name="menuToolbarOption">Any value of swCommandItemType_e besides 
        /// swMainMenuItem; If this value is swMainMenuItem, a normal  
        /// command item will be created. </param>
        public static CmdItem Spacer(swCommandItemType_e menuToolbarOption) => new CmdItem(id: -1)
        {
            IsSpacer = true,
            SpacerMenuToolbarOption = menuToolbarOption
        };

        public CmdItem(int id)
        {
            Id = id;
        }

        // Id property is used to track commands. It doesn't
        // correspond to the index value required for SOLIDWORKS API calls,
        // therefore it isn't publicly available. However, the UIManager uses
        // ICommandManager.GetGroupDataFromRegistry to store and retrieve these
        // IDs, keeping track of a CommandGroup based on the IDs it contains. 
        internal int Id { get; private set; }

        // True if this item is to be an empty spacer rather than a command.
        internal bool IsSpacer { get; private set; }

        // Index of the CmdItem. The index is required for calls to
        // SOLIDWORKS application. 
        internal int Index { get; set; }
        /// <summary>
        /// The host's runtime command ID, read after the group is activated; it is not the same as
        /// Id or Index.
        /// </summary>
        internal int CommandId { get; set; }
        public string Name { get; set; }
        public int Position { get; set; }
        public string Hint { get; set; }
        public string Tooltip { get; set; }
        /// <summary>
        /// Index into the group's IconList strips.
        /// </summary>
        public int ImageListIndex { get; set; }
        public string CallbackFunctionName { get; set; }
        public string EnableCallbackFunctionName { get; set; }
        public swCommandItemType_e MenuToolbarOption { get; set; }
        
        // CommandTabDocTypeOption is neccesary for commands
        // that should be shared over multiple Command Tabs.
        // Array format is to allow the user to enter multiple
        // swDocumentTypes_e as permitted by the SOLIDWORKS API.
        public swDocumentTypes_e[] CommandTabDocTypeOption { get; set; }
        // Used to determine which text options are displayed for the given command button 
        // in Command Manager tabs.
        public swCommandTabButtonTextDisplay_e CommandTabButtonTextDisplayOption { get; set; }
        // Menu/toolbar option used when this item is created as a spacer.
        internal swCommandItemType_e SpacerMenuToolbarOption { get; set; }
    }
}
