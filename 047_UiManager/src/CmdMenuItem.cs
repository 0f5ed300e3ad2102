/*
 * Adds one menu item to the host menus for each document type listed in DocumentTypeOption, and
 * removes it again, keeping per-type state in dictionaries keyed by document type. The constructor
 * seeds all four types so lookups in Activate and Remove find a key: every Position gets the
 * default, every CommandId is -1 and every IsRemoved is false. A CommandId of -1 marks a type
 * whose item is not currently added.
 */
using System.Collections.Generic;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;
// ReSharper disable ExplicitCallerInfoArgument

namespace UiManager
{
    public class CmdMenuItem : ICmdControl
    {
        /// <summary>
        /// Fixed order in which Activate and Remove visit the types.
        /// </summary>
        private readonly swDocumentTypes_e[] _docTypes;

        public CmdMenuItem(int id, int defaultPosition)
        {
            Id = id;
            Position = new Dictionary<swDocumentTypes_e, int>
            {
                {swDocumentTypes_e.swDocNONE, defaultPosition },
                {swDocumentTypes_e.swDocPART, defaultPosition },
                {swDocumentTypes_e.swDocASSEMBLY, defaultPosition },
                {swDocumentTypes_e.swDocDRAWING, defaultPosition }
            };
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
        public string Name { get; set; }

        // @ is appended to Name in FullMenuName
        public string MenuName { get; set; }
        /// <summary>
        /// For Name "Run" and MenuName "Tools" this yields "Run@Tools". The same string is sent
        /// when adding and removing, so both properties must stay the same between the two calls.
        /// </summary>
        internal string FullMenuName => Name + "@" + MenuName;
        /// <summary>
        /// The setter can replace the dictionary. A replacement missing the key for a listed
        /// doctype makes Position[doctype] in Activate throw KeyNotFoundException.
        /// </summary>
        public IDictionary <swDocumentTypes_e, int> Position { get; set; }
        public string CallbackFunctionName { get; set; }
        public string EnableCallbackFunctionName { get; set; }
        public string Hint { get; set; }

        // file path to a bitmap for menu images - should be a file path to a BMP bitmap. 
        public string BitmapFilePath { get; set; }
        
        
        internal IDictionary<swDocumentTypes_e, int> CommandId { get; private set; }
        internal IDictionary<swDocumentTypes_e, bool> IsRemoved { get; private set; }
        
        public void Activate(SldWorks swApp, int cookie)
        {
            foreach (swDocumentTypes_e doctype in _docTypes)
            {
                var type = doctype;
                // DocumentTypeOption must be set before Activate or Remove, as Array.Exists throws
                // on null. Types not in it are skipped and keep their state.
                if (System.Array.Exists(DocumentTypeOption, p => p == type))
                {
                    CommandId[doctype] = swApp.AddMenuItem4((int)doctype, cookie, FullMenuName, Position[doctype],
                        CallbackFunctionName, EnableCallbackFunctionName, Hint, BitmapFilePath);
                    
                    // A result of -1 leaves IsRemoved at its previous value for this type.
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
                    // Unlike adding, removal passes no cookie; only the type, the full menu name
                    // and the callback identify the item.
                    IsRemoved[doctype] = swApp.RemoveMenu((int)doctype, FullMenuName, CallbackFunctionName);
                    if (IsRemoved[doctype])
                    {
                        // Resetting to -1 returns the type to the not-added state set by the
                        // constructor.
                        CommandId[doctype] = -1;
                    }
                }
            }
        }
    }
}
