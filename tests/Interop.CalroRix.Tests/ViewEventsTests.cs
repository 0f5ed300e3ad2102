using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using CalroRix;
using Xunit;

// The 2D view's events as the runtime joins them for a caller: `view.MouseDown += h` on the view goes
// to the event provider named by _IEFIVue2DEvents_Event, which advises one sink helper per handler
// on the view's connection point. The view here is a connection point of its own that fires to
// the advised sinks, as the native control does.
public class ViewEventsTests
{
    sealed class ViewSource : IConnectionPointContainer, IConnectionPoint
    {
        public readonly Dictionary<int, _IEFIVue2DEvents> Sinks = new Dictionary<int, _IEFIVue2DEvents>();
        public Guid AskedFor;
        int next = 1;
        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) { AskedFor = riid; ppCP = this; }
        public void Advise(object pUnkSink, out int pdwCookie) { pdwCookie = next++; Sinks.Add(pdwCookie, (_IEFIVue2DEvents)pUnkSink); }
        public void Unadvise(int dwCookie) { Sinks.Remove(dwCookie); }
        public void MouseDown(int button, double x, double y) { foreach (var s in new List<_IEFIVue2DEvents>(Sinks.Values)) s.MouseDown(button, x, y); }
        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { throw new NotSupportedException(); }
        public void GetConnectionInterface(out Guid pIID) { throw new NotSupportedException(); }
        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { throw new NotSupportedException(); }
        public void EnumConnections(out IEnumConnections ppEnum) { throw new NotSupportedException(); }
    }

    static _IEFIVue2DEvents_Event ProviderFor(object view)
    {
        var attr = (ComEventInterfaceAttribute)Attribute.GetCustomAttribute(typeof(_IEFIVue2DEvents_Event), typeof(ComEventInterfaceAttribute));
        Assert.Equal(typeof(_IEFIVue2DEvents), attr.SourceInterface);
        return (_IEFIVue2DEvents_Event)Activator.CreateInstance(attr.EventProvider, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new[] { view }, null);
    }

    [Fact]
    public void HandlersGetTheViewsEventsUntilRemovedOrDisposed()
    {
        var view = new ViewSource();
        var events = ProviderFor(view);
        var seen = new List<string>();
        _IEFIVue2DEvents_MouseDownEventHandler first = (b, x, y) => seen.Add("first " + b + " " + x + " " + y);
        _IEFIVue2DEvents_MouseDownEventHandler second = (b, x, y) => seen.Add("second " + b);

        events.MouseDown += first;
        events.MouseDown += second;
        Assert.Equal(typeof(_IEFIVue2DEvents).GUID, view.AskedFor);
        Assert.Equal(2, view.Sinks.Count);
        view.MouseDown(1, 2.5, 3);
        Assert.Equal(new[] { "first 1 2.5 3", "second 1" }, seen);

        // A helper answers only the event it was made for.
        events.MouseMove += (x, y) => seen.Add("move");
        view.MouseDown(2, 0, 0);
        Assert.Equal(4, seen.Count);

        events.MouseDown -= first;
        view.MouseDown(3, 0, 0);
        Assert.Equal("second 3", seen[seen.Count - 1]);
        Assert.Equal(5, seen.Count);

        ((IDisposable)events).Dispose();
        Assert.Empty(view.Sinks);
    }
}
