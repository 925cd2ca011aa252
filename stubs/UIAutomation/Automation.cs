// Stand-in for Windows UI Automation (System.Windows.Automation, UIAutomationClient), which
// Mono lacks. Plain stand-in: there are no other programs' windows to read here, so an element
// found from a window handle has no descendants.
using System;
using System.Collections;
using System.Collections.Generic;

namespace System.Windows.Automation
{
    public enum TreeScope { Element = 1, Children = 2, Descendants = 4, Subtree = 7 }

    public sealed class AutomationProperty { }

    public sealed class ControlType
    {
        public static readonly ControlType Pane = new ControlType();
    }

    public class Condition { }

    public class PropertyCondition : Condition
    {
        public PropertyCondition(AutomationProperty property, object value) { }
    }

    public sealed class AutomationElementCollection : IEnumerable
    {
        private readonly List<AutomationElement> items = new List<AutomationElement>();
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public sealed class AutomationElement
    {
        public static readonly AutomationProperty ControlTypeProperty = new AutomationProperty();

        public struct AutomationElementInformation
        {
            public string Name { get; internal set; }
        }

        public AutomationElementInformation Current { get; private set; }

        public static AutomationElement FromHandle(IntPtr hwnd) { return new AutomationElement(); }

        public AutomationElementCollection FindAll(TreeScope scope, Condition condition)
        {
            return new AutomationElementCollection();
        }
    }
}
