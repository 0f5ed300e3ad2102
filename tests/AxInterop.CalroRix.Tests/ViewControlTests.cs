using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using AxCalroRix;
using Xunit;

// The view controls placed on a form as the designer's code does. The native control does not come
// up here, so the wrappers refuse its members; its events reach the form's handlers through the
// multicaster, which the control's connection point calls.
public class ViewControlTests
{
    static T OnForm<T>(Form form, T control) where T : Control
    {
        ((ISupportInitialize)control).BeginInit();
        form.Controls.Add(control);
        ((ISupportInitialize)control).EndInit();
        return control;
    }

    [Fact]
    public void View2DForwardsEventsAndRefusesMembersWithoutItsControl()
    {
        using (var form = new Form())
        {
            var view = OnForm(form, new AxEFIVue2D());
            var seen = new List<string>();
            view.MouseDownEvent += (s, e) => seen.Add((s == view) + " down " + e.button + " " + e.x + " " + e.y);
            view.MouseLeaveEvent += (s, e) => seen.Add("leave");

            var sink = new AxEFIVue2DEventMulticaster(view);
            sink.MouseDown(1, 2.5, 4);
            sink.MouseLeave();
            sink.MouseMove(1, 1);
            Assert.Equal(new[] { "True down 1 2.5 4", "leave" }, seen);

            var refused = Assert.Throws<AxHost.InvalidActiveXStateException>(() => view.Mode);
            Assert.Contains("Mode", refused.ToString());
            Assert.Throws<AxHost.InvalidActiveXStateException>(() => view.Repaint());
        }
    }

    [Fact]
    public void View3DForwardsEvents()
    {
        using (var form = new Form())
        {
            var view = OnForm(form, new AxEFIVue3D());
            var seen = new List<string>();
            view.MouseUpEvent += (s, e) => seen.Add("up " + e.button + " " + e.x + " " + e.y);
            view.WindowSelectionEvent += (s, e) => seen.Add("window " + e.key + " " + e.box);

            var sink = new AxEFIVue3DEventMulticaster(view);
            sink.MouseUp(2, 10, 20);
            sink.WindowSelection(1, "box", null);
            sink.MouseDown(1, 0, 0);
            Assert.Equal(new[] { "up 2 10 20", "window 1 box" }, seen);
        }
    }
}
