/*
 * Adds a pop-up menu item for each document type in DocumentTypeOption, and removes it again,
 * recording per type the returned command ID and whether removal succeeded. The constructor seeds
 * every type with CommandId -1 and IsRemoved false, so the dictionaries always hold all four keys.
 * Activate and Remove walk the same fixed list of types and skip any type not named in
 * DocumentTypeOption.
 */
using System.Collections.Generic;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;
// ReSharper disable ExplicitCallerInfoArgument

namespace UiManager
{
    public class CmdMenuPopupItem : ICmdControl
    {
        /// <summary>
        /// Fixed order in which Activate and Remove visit the types.
        /// </summary>
        private readonly swDocumentTypes_e[] _docTypes;

        public CmdMenuPopupItem(int id)
        {
            Id = id;
            CommandId = new Dictionary<swDocumentTypes_e, int>
            {
                {swDocumentTypes_e.swDocNONE, -1 },
                {swDocumentTypes_e.swDocPART, -1 },
                {swDocumentTypes_e.swDocASSEMBLY, -1 },
                {swDocumentTypes_e.swDocDRAWING, -1 }
            };
            IsRemoved = new Dictionary<swDocumentTypes_e, bool>
            {
                {swDocumentTypes_e.swDocNONE, false },
                {swDocumentTypes_e.swDocPART, false },
                {swDocumentTypes_e.swDocASSEMBLY, false },
                {swDocumentTypes_e.swDocDRAWING, false }
            };
            _docTypes = new[] {
                swDocumentTypes_e.swDocNONE,
                swDocumentTypes_e.swDocPART,
                swDocumentTypes_e.swDocASSEMBLY,
                swDocumentTypes_e.swDocDRAWING
            };
        }
        
        internal int Id { get; private set; }
        public swDocumentTypes_e[] DocumentTypeOption { get; set; }
        
        /// <summary>
        /// Cast to int and sent with both the add and the remove call.
        /// </summary>
        public swSelectType_e SelectType { get; set; }
        // SelectTypeName is a space-delimited string which determines the SelectType.
        // Include SM_SELECT_ALL (recommended), only one of the following (or none),
        // and any combination of the others:
        // SM_SELECT_ALL, SM_SELECT_FACE, SM_SELECT_VERTEX, SM_SELECT_EDGE,
        // SM_SELECT_COMP, SM_SELECT_DIMENSION, SM_SELECT_ANNOTATION
        public string SelectTypeName { get; set; }

        public string Name { get; set; }
        public string CallbackFunctionName { get; set; }
        public string EnableCallbackFunctionName { get; set; }
        public string Hint { get; set; }
        public string CustomNames { get; set; }

        internal IDictionary<swDocumentTypes_e, int> CommandId { get; private set; }
        internal IDictionary<swDocumentTypes_e, bool> IsRemoved { get; private set; }
        
        public void Activate(SldWorks swApp, int cookie)
        {
            foreach (swDocumentTypes_e doctype in _docTypes)
            {
                var type = doctype;
                // A null DocumentTypeOption makes Array.Exists throw, so it must be set before
                // Activate or Remove.
                if (System.Array.Exists(DocumentTypeOption, p => p == type))
                {
                    CommandId[doctype] = swApp.AddMenuPopupItem3((int)doctype, cookie, (int)SelectType, Name,
                        CallbackFunctionName, EnableCallbackFunctionName, Hint, CustomNames);
                    
                    // When the host returns -1, the type keeps its earlier removal state.
                    if (CommandId[doctype] != -1)
                    {
                        IsRemoved[doctype] = false;
                    }
                }
            }
        }

        public void Remove(SldWorks swApp, int cookie)
        {
            foreach (swDocumentTypes_e doctype in _docTypes)
            {
                var type = doctype;
                if (System.Array.Exists(DocumentTypeOption, p => p == type))
                {
                    // Sends the same select type, name, callbacks, hint and custom names as
                    // Activate. Changing any of these properties between the two calls means
                    // removal sends values other than those that were added.
                    IsRemoved[doctype] = swApp.RemoveMenuPopupItem2((int)doctype, cookie, (int)SelectType, Name,
                        CallbackFunctionName, EnableCallbackFunctionName, Hint, CustomNames);
                    if (IsRemoved[doctype])
                    {
                        // Back to the not-added value the constructor used.
                        CommandId[doctype] = -1;
                    }
                }
            }
        }
    }
}
