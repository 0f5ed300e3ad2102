/*
 * Holds the controls a subclass adds to CmdControls in Initialize. Activate and Remove are
 * forwarded to each control in list order, with the stored application and cookie. ReActivate
 * rebuilds the whole set, and CompareIDs is the order-insensitive ID check that CmdGroup uses.
 */
using System.Collections.Generic;
using SolidWorks.Interop.sldworks;
// ReSharper disable ExplicitCallerInfoArgument

namespace UiManager
{
    public abstract class UiManagerBase
    {
        private readonly List<ICmdControl> _cmdControls;
        private readonly SldWorks _swApp;
        private readonly int _cookie;

        protected UiManagerBase(SldWorks swApp, int cookie)
        {
            _cmdControls = new List<ICmdControl>();
            _swApp = swApp;
            _cookie = cookie;
        }

        public abstract void Initialize();
                
        protected IList<ICmdControl> CmdControls => _cmdControls;
        protected SldWorks SwApp => _swApp;
        protected int Cookie => _cookie;
        
        public void Activate()
        {
            foreach (var cmdControl in _cmdControls)
            {
                cmdControl.Activate(_swApp, _cookie);
            }
        }

        public void Remove()
        {
            foreach (var cmdControl in _cmdControls)
            {
                cmdControl.Remove(_swApp, _cookie);
            }
        }

        public void ReActivate()
        {
            // Removal runs first, while the old controls are still listed. The list is then
            // cleared before Initialize so that re-added controls are not duplicated.
            Remove();
            _cmdControls.Clear();
            Initialize();
            Activate();
        }

        /// <summary>
        /// Works on sorted copies, so the callers' arrays keep their order. {5,2} against {2,5}
        /// gives true, {2,2} against {2} gives false on count, and duplicates must match in number.
        /// </summary>
        internal static bool CompareIDs(int[] storedIDs, int[] addinIDs)
        {
            var storeList = new List<int>(storedIDs);
            var addinList = new List<int>(addinIDs);

            addinList.Sort();
            storeList.Sort();

            if (addinList.Count != storeList.Count)
            {
                return false;
            }
            // Now compare every member of the list:
            for (var i = 0; i < addinList.Count; i++)
            {
                if (addinList[i] != storeList[i])
                {
                    return false;
                }
            }
            return true;
        }
    }
}
