// Stand-in for Windows UI Automation (System.Windows.Automation, UIAutomationClient), which
// Mono lacks; only the members 004's RemoteSupport calls. The elements are the X11 windows of
// $DISPLAY: a window handle is an X window id, as the user32 stand-in (stubs/native) hands out.
// As UI Automation shows a plain Windows window, each window is a Pane named by its window text,
// here its WM_NAME. FindAll walks the window tree (XQueryTree), each window's children in the
// order they were made.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace System.Windows.Automation
{
    public enum TreeScope { Element = 1, Children = 2, Descendants = 4, Subtree = 7 }

    public sealed class AutomationProperty { }

    public sealed class ControlType
    {
        public static readonly ControlType Pane = new ControlType();
    }

    public class Condition
    {
        internal virtual bool Matches(AutomationElement element) { return true; }
    }

    public class PropertyCondition : Condition
    {
        private readonly AutomationProperty property;
        private readonly object value;

        public PropertyCondition(AutomationProperty property, object value)
        {
            this.property = property;
            this.value = value;
        }

        // every element is a window, so a Pane
        internal override bool Matches(AutomationElement element)
        {
            return property == AutomationElement.ControlTypeProperty && Equals(value, ControlType.Pane);
        }
    }

    public sealed class AutomationElementCollection : IEnumerable
    {
        private readonly List<AutomationElement> items;
        internal AutomationElementCollection(List<AutomationElement> items) { this.items = items; }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public sealed class AutomationElement
    {
        public static readonly AutomationProperty ControlTypeProperty = new AutomationProperty();

        public struct AutomationElementInformation
        {
            public string Name { get; internal set; }
        }

        private readonly IntPtr window;

        private AutomationElement(IntPtr window, string name)
        {
            this.window = window;
            Current = new AutomationElementInformation { Name = name };
        }

        public AutomationElementInformation Current { get; private set; }

        public static AutomationElement FromHandle(IntPtr hwnd)
        {
            var found = new List<AutomationElement>();
            X.Walk(hwnd, TreeScope.Element, new Condition(), found);
            return found.Count > 0 ? found[0] : new AutomationElement(hwnd, "");
        }

        public AutomationElementCollection FindAll(TreeScope scope, Condition condition)
        {
            var found = new List<AutomationElement>();
            X.Walk(window, scope, condition, found);
            return new AutomationElementCollection(found);
        }

        // libX11, with a connection of its own for each walk
        private static class X
        {
            [DllImport("libX11.so.6")] static extern IntPtr XOpenDisplay(IntPtr name);
            [DllImport("libX11.so.6")] static extern int XCloseDisplay(IntPtr display);
            [DllImport("libX11.so.6")] static extern int XQueryTree(IntPtr display, IntPtr w, out IntPtr root, out IntPtr parent, out IntPtr children, out uint count);
            [DllImport("libX11.so.6")] static extern int XFetchName(IntPtr display, IntPtr w, out IntPtr name);
            [DllImport("libX11.so.6")] static extern int XFree(IntPtr data);
            [DllImport("libX11.so.6")] static extern IntPtr XSetErrorHandler(ErrorHandler handler);
            [DllImport("libX11.so.6", EntryPoint = "XSetErrorHandler")] static extern IntPtr XSetErrorHandler(IntPtr handler);

            delegate int ErrorHandler(IntPtr display, IntPtr error);
            // a window that has gone meanwhile is an X error, which would end the process
            static readonly ErrorHandler ignore = (d, e) => 0;
            static readonly object gate = new object();

            internal static void Walk(IntPtr window, TreeScope scope, Condition condition, List<AutomationElement> found)
            {
                lock (gate)
                {
                    IntPtr display = XOpenDisplay(IntPtr.Zero);
                    if (display == IntPtr.Zero) return;
                    IntPtr old = XSetErrorHandler(ignore);
                    try
                    {
                        if ((scope & TreeScope.Element) != 0) Add(display, window, condition, found);
                        if ((scope & (TreeScope.Children | TreeScope.Descendants)) != 0)
                            Below(display, window, (scope & TreeScope.Descendants) != 0, condition, found);
                    }
                    finally
                    {
                        XSetErrorHandler(old);
                        XCloseDisplay(display);
                    }
                }
            }

            static void Below(IntPtr display, IntPtr window, bool all, Condition condition, List<AutomationElement> found)
            {
                IntPtr root, parent, children; uint count;
                if (XQueryTree(display, window, out root, out parent, out children, out count) == 0) return;
                var kids = new IntPtr[count];
                if (count > 0) Marshal.Copy(children, kids, 0, (int)count);
                if (children != IntPtr.Zero) XFree(children);
                foreach (IntPtr kid in kids)   // bottom first: the order they were made
                {
                    Add(display, kid, condition, found);
                    if (all) Below(display, kid, true, condition, found);
                }
            }

            static void Add(IntPtr display, IntPtr window, Condition condition, List<AutomationElement> found)
            {
                var element = new AutomationElement(window, Name(display, window));
                if (condition.Matches(element)) found.Add(element);
            }

            // WM_NAME is Latin-1 text (ICCCM STRING); a window without one has the empty name
            static string Name(IntPtr display, IntPtr window)
            {
                IntPtr name;
                if (XFetchName(display, window, out name) == 0 || name == IntPtr.Zero) return "";
                var bytes = new List<byte>();
                for (int i = 0; Marshal.ReadByte(name, i) != 0; i++) bytes.Add(Marshal.ReadByte(name, i));
                XFree(name);
                return Encoding.GetEncoding(28591).GetString(bytes.ToArray());
            }
        }
    }
}
