/*
 * Builds one command group in the host from its CmdItem list, then makes sure each part, assembly
 * and drawing document has a command tab showing the group's commands. Activate first compares the
 * item IDs with those the host stored for the group Id. A mismatch marks the group as changed:
 * that flag is passed to CreateCommandGroup2 and forces the tabs to be rebuilt. During Activate
 * each item's Index and CommandId are written back onto its CmdItem. Remove goes through the
 * command manager kept by Activate, so Activate must run before Remove.
 */
using System;
using System.Collections.Generic;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;
// ReSharper disable ExplicitCallerInfoArgument

namespace UiManager
{
    public class CmdGroup : ICmdControl
    {
        /// <summary>
        /// Set only in Activate and reused by Remove.
        /// </summary>
        private CommandManager _commandManager;
        public CmdGroup(int id)
        {
            Items = new List<CmdItem>();
            Id = id;
        }

        internal int Id { get; }

        public List<CmdItem> Items { get; }
        public string Title { get; set; }
        public string Tooltip { get; set; }
        public string Hint { get; set; }
        public int Position { get; set; }
        public string[] IconList { get; set; }
        public string[] MainIconList { get; set; }
        public bool HasToolbar { get; set; }
        public bool HasMenu { get; set; }
        public swDocTemplateTypes_e ShowInDocumentType { get; set; }

        internal int CreateCommandErrors { get; set; }
        /// <summary>
        /// Typed view of the raw error code returned by CreateCommandGroup2, for reading the
        /// result.
        /// </summary>
        internal swCreateCommandGroupErrors CreateCommandErrorsEnumValue => (swCreateCommandGroupErrors)CreateCommandErrors;
        internal bool IsActivated { get; set; }

        internal bool IsRemoved { get; set; }
        internal int RemoveCommandErrors { get; set; }
        
        public void Activate(SldWorks swApp, int cookie)
        {
            _commandManager = swApp.GetCommandManager(cookie);

            var userDef = false;

            // info holds the item IDs stored by the host the last time this group was created; hasStoredIds
            // is false when nothing is stored yet.
            var hasStoredIds = _commandManager.GetGroupDataFromRegistry(Id, out var info);

            var addinIDs = new List<int>();
            foreach (CmdItem item in Items)
            {
                // Spacers are included too, each adding -1 to the list, since CmdItem.Spacer
                // creates them with that Id.
                addinIDs.Add(item.Id);
            }

            // CompareIDs sorts both lists, so order is ignored. Stored {3,1,2} against items
            // {1,2,3} match and userDef stays false, while items {1,2} differ in count and userDef
            // becomes true. With nothing stored, userDef stays false.
            if (hasStoredIds && !UiManagerBase.CompareIDs((int[])info, addinIDs.ToArray()))
            {
                userDef = true;
            }

            var cmdGroupErr = 0;
            var cmdGroup = _commandManager.CreateCommandGroup2(
                Id, Title, Tooltip, Hint, Position, userDef, ref cmdGroupErr);
            CreateCommandErrors = cmdGroupErr;

            cmdGroup.IconList = IconList;
            cmdGroup.MainIconList = MainIconList;
            cmdGroup.HasToolbar = HasToolbar;
            cmdGroup.HasMenu = HasMenu;
            cmdGroup.ShowInDocumentType = (int)ShowInDocumentType;
            foreach (var item in Items)
            {
                if (item.IsSpacer)
                {
                    // The returned index is kept so get_CommandID can later be looked up for this
                    // item.
                    item.Index = cmdGroup.AddSpacer2(-1, (int) item.SpacerMenuToolbarOption);
                }
                else
                {
                    item.Index = cmdGroup.AddCommandItem2(
                        item.Name, 
                        item.Position,
                        item.Hint, 
                        item.Tooltip,
                        item.ImageListIndex, 
                        item.CallbackFunctionName,
                        item.EnableCallbackFunctionName, 
                        item.Id,
                        (int) item.MenuToolbarOption);
                }
            }

            cmdGroup.set_MenuPosition(1, 3);
            cmdGroup.set_MenuPosition(2, 5);
            cmdGroup.set_MenuPosition(4, 5);
            cmdGroup.set_MenuPosition(8, 5);
            cmdGroup.set_MenuPosition(16, 5);

            // IsRemoved is cleared only on success, so a failed activation leaves the earlier
            // flags unchanged.
            IsActivated = cmdGroup.Activate();
            if (IsActivated)
            {
                IsRemoved = false;
            }

            // Identify the command ids in the tab box for each CmdItem
            foreach (CmdItem item in Items)
            {
                // Runs after the group is activated and uses the Index recorded while adding, so
                // spacers are looked up here as well.
                item.CommandId = cmdGroup.get_CommandID(item.Index);
            }

            // swDocNONE is not in this list, so no tab is created for the no-document state.
            foreach (swDocumentTypes_e doctype in new[] { swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocPART })
            {
                var commandTab = _commandManager.GetCommandTab((int)doctype, Title);
                // If IDs don't match, reset the tab. 
                if (commandTab != null & !hasStoredIds | userDef)
                {
                    _commandManager.RemoveCommandTab(commandTab);
                    commandTab = null;
                }

                #region Command Tabs
                // An existing tab that got past the check above is left as it is, so its layout is
                // not rebuilt.
                if (commandTab == null)
                {
                    commandTab = _commandManager.AddCommandTab((int)doctype, Title);
                    var commandTabBox = commandTab.AddCommandTabBox();

                    var cmdIDs = new List<int>();
                    var textDisplayStyles = new List<int>();

                    //Now, enumerate only the items that are to be present
                    //in this CommandTab.
                    foreach (var cmdItem in Items)
                    {
                        if (cmdItem.IsSpacer)
                        {
                            // Skip, because spacers do not
                            // have CommandTabDocTypeOption.
                            continue;
                        }
                        // Every non-spacer item needs CommandTabDocTypeOption set, because
                        // Array.Exists throws ArgumentNullException on a null array. An item whose
                        // array lacks this doctype is left off this tab.
                        if (Array.Exists(cmdItem.CommandTabDocTypeOption, p => p == doctype))
                        {
                            cmdIDs.Add(cmdGroup.get_CommandID(cmdItem.Index));
                            textDisplayStyles.Add((int) cmdItem.CommandTabButtonTextDisplayOption);
                        }
                    }
                    // The two lists are parallel: entry i of textDisplayStyles applies to the
                    // command at entry i of cmdIDs.
                    commandTabBox.AddCommands(cmdIDs.ToArray(), textDisplayStyles.ToArray());
                }
                #endregion
            }
        }
        public void Remove(SldWorks swApp, int cookie)
        {
            RemoveCommandErrors = _commandManager.RemoveCommandGroup2(Id, true);
            // Only a return code of 1 counts as removed. Any other code leaves IsActivated as it
            // was and stays readable in RemoveCommandErrors.
            IsRemoved = RemoveCommandErrors == 1;
            if (IsRemoved)
            {
                IsActivated = false;
            }
        }
    }
}
