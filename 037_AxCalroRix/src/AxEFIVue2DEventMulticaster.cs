/*
 * Receives callbacks through the _IEFIVue2DEvents interface and relays each one to the AxEFIVue2D
 * given at construction. Each method packs its arguments into a matching _IEFIVue2DEvents_*Event
 * holder, or an empty EventArgs for MouseLeave, and calls the parent's matching Raise method with
 * the parent itself as sender. The only state is the parent reference, and the methods are virtual
 * so a subclass can override single relays.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using CalroRix;

namespace AxCalroRix
{
	/// <summary>
	/// Handles event multicasting.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	public class AxEFIVue2DEventMulticaster : _IEFIVue2DEvents
	{
		/// <summary>
		/// Every handler dereferences this field, so a null parent makes each event method throw
		/// NullReferenceException.
		/// </summary>
		AxEFIVue2D parent = null;
		
		public AxEFIVue2DEventMulticaster(AxEFIVue2D parent)
		{
			this.parent = parent;
		}

		#region _IEFIVue2DEvents Members

		/// <summary>
		/// The parent is passed as both target and sender, so subscribers see the control, not this
		/// multicaster, as the source.
		/// </summary>
		public virtual void MouseDown(int button, double x, double y)
		{
			_IEFIVue2DEvents_MouseDownEvent args = new _IEFIVue2DEvents_MouseDownEvent(button, x, y);
			parent.RaiseOnMouseDownEvent(parent, args);
		}

		public virtual void PlusProche(double t, object pC, object pP, object v, object a)
		{
			_IEFIVue2DEvents_PlusProcheEvent args = new _IEFIVue2DEvents_PlusProcheEvent(t, pC, pP, v, a);
			parent.RaiseOnPlusProche(parent, args);
		}

		public virtual void MouseMove(double x, double y)
		{
			_IEFIVue2DEvents_MouseMoveEvent args = new _IEFIVue2DEvents_MouseMoveEvent(x, y);
			parent.RaiseOnMouseMoveEvent(parent, args);
		}

		public virtual void MouseUp(int button, double x, double y)
		{
			_IEFIVue2DEvents_MouseUpEvent args = new _IEFIVue2DEvents_MouseUpEvent(button, x, y);
			parent.RaiseOnMouseUpEvent(parent, args);
		}

		public virtual void MouseSelection(object selection)
		{
			_IEFIVue2DEvents_MouseSelectionEvent args = new _IEFIVue2DEvents_MouseSelectionEvent(selection);
			parent.RaiseOnMouseSelection(parent, args);
		}

		public virtual void MouseOn(object m_On)
		{
			_IEFIVue2DEvents_MouseOnEvent args = new _IEFIVue2DEvents_MouseOnEvent(m_On);
			parent.RaiseOnMouseOn(parent, args);
		}

		public virtual void MouseSelectionDblClick(object m_On)
		{
			_IEFIVue2DEvents_MouseSelectionDblClickEvent args = new _IEFIVue2DEvents_MouseSelectionDblClickEvent(m_On);
			parent.RaiseOnMouseSelectionDblClick(parent, args);
		}

		/// <summary>
		/// MouseLeave carries no data, so a fresh empty EventArgs stands in for an argument holder.
		/// </summary>
		public virtual void MouseLeave()
		{
			EventArgs args = new EventArgs();
			parent.RaiseOnMouseLeaveEvent(parent, args);
		}

		public virtual void MouseSelection2(int key, double x, double y, object selection)
		{
			_IEFIVue2DEvents_MouseSelection2Event args = new _IEFIVue2DEvents_MouseSelection2Event(key, x, y, selection);
			parent.RaiseOnMouseSelection2(parent, args);
		}

		/// <summary>
		/// rect and selection are passed on as untyped objects, exactly as received.
		/// </summary>
		public virtual void WindowSelection(int key, object rect, object selection)
		{
			_IEFIVue2DEvents_WindowSelectionEvent args = new _IEFIVue2DEvents_WindowSelectionEvent(key, rect, selection);
			parent.RaiseOnWindowSelectionEvent(parent, args);
		}

		public virtual void MouseOn2(int key, double x, double y, object selection)
		{
			_IEFIVue2DEvents_MouseOn2Event args = new _IEFIVue2DEvents_MouseOn2Event(key, x, y, selection);
			parent.RaiseOnMouseOn2(parent, args);
		}

		#endregion
	}
}
