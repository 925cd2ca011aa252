// The DOM of the stand-in browser engine (see WebBrowser.cs): Mono.WebBrowser.DOM interfaces over
// an HtmlAgilityPack tree. It gives what Mono's HtmlDocument/HtmlElement pass on for the
// program's screens: DocumentElement.OuterHTML (DocumentText), GetElementById,
// GetElementsByTagName, Links, Forms, Body, All, Children, InnerText/InnerHTML/OuterHTML/
// OuterText, TagName, Get/SetAttribute, and InvokeScript for HtmlElement.InvokeMember
// ("click", "submit": a form submit builds the GET or POST from the form's controls and
// navigates). Attribute reads follow Internet Explorer, which the screens were written for:
// a missing attribute reads "", href/src/action read as absolute URLs, "value" of a SELECT is
// its selected option's value, checked/selected/disabled/readonly read "true" or "false".
// Members no screen reaches throw NotImplementedException.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using HtmlAgilityPack;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
    abstract class Node : INode
    {
        internal readonly HtmlNode node;
        internal readonly DomDocument doc;

        protected Node(DomDocument doc, HtmlNode node) { this.doc = doc; this.node = node; }

        /// <summary>
        /// Tree changes and event firing throw NotImplementedException in this stub, whereas a
        /// browser DOM carries them out.
        /// </summary>
        public INode InsertBefore(INode newChild, INode refChild) { throw new NotImplementedException(); }
        public INode ReplaceChild(INode newChild, INode oldChild) { throw new NotImplementedException(); }
        public INode RemoveChild(INode child) { throw new NotImplementedException(); }
        public INode AppendChild(INode child) { throw new NotImplementedException(); }
        public void FireEvent(string eventName) { throw new NotImplementedException(); }
        public void AttachEventHandler(string eventName, EventHandler handler) { throw new NotImplementedException(); }
        public void DetachEventHandler(string eventName, EventHandler handler) { throw new NotImplementedException(); }
        public void AttachEventHandler(string eventName, Delegate handler) { throw new NotImplementedException(); }
        public void DetachEventHandler(string eventName, Delegate handler) { throw new NotImplementedException(); }

        public IAttributeCollection Attributes { get { throw new NotImplementedException(); } }
        public INodeList ChildNodes { get { throw new NotImplementedException(); } }

        // WinForms casts these to IElement (HtmlElement.FirstChild/NextSibling/Parent), so
        // they give elements only.
        public INode FirstChild { get { return doc.Wrap(node.ChildNodes.FirstOrDefault(IsElement)); } }
        public INode LastChild { get { return doc.Wrap(node.ChildNodes.LastOrDefault(IsElement)); } }
        public INode Next {
            get {
                HtmlNode n = node.NextSibling;
                while (n != null && !IsElement(n)) n = n.NextSibling;
                return doc.Wrap(n);
            }
        }
        public INode Previous {
            get {
                HtmlNode n = node.PreviousSibling;
                while (n != null && !IsElement(n)) n = n.PreviousSibling;
                return doc.Wrap(n);
            }
        }
        public INode Parent { get { return IsElement(node.ParentNode) ? doc.Wrap(node.ParentNode) : null; } }
        public string LocalName { get { return node.Name; } }
        public abstract IDocument Owner { get; }
        public abstract NodeType Type { get; }
        public string Value { get { return null; } set { throw new NotImplementedException(); } }
        public IntPtr AccessibleObject { get { return IntPtr.Zero; } }

        /// <summary>
        /// Handlers can be added but are never called in this stub; a browser raises these events
        /// on user input.
        /// </summary>
        public event NodeEventHandler Click { add { } remove { } }
        public event NodeEventHandler DoubleClick { add { } remove { } }
        public event NodeEventHandler KeyDown { add { } remove { } }
        public event NodeEventHandler KeyPress { add { } remove { } }
        public event NodeEventHandler KeyUp { add { } remove { } }
        public event NodeEventHandler MouseDown { add { } remove { } }
        public event NodeEventHandler MouseEnter { add { } remove { } }
        public event NodeEventHandler MouseLeave { add { } remove { } }
        public event NodeEventHandler MouseMove { add { } remove { } }
        public event NodeEventHandler MouseOver { add { } remove { } }
        public event NodeEventHandler MouseUp { add { } remove { } }
        public event NodeEventHandler OnFocus { add { } remove { } }
        public event NodeEventHandler OnBlur { add { } remove { } }

        internal static bool IsElement(HtmlNode n) { return n != null && n.NodeType == HtmlNodeType.Element; }

        internal IEnumerable<HtmlNode> ElementsBelow(string tag)
        {
            bool all = tag == null || tag == "*";
            return node.Descendants().Where(n => IsElement(n) && (all || string.Equals(n.Name, tag, StringComparison.OrdinalIgnoreCase)));
        }
    }

    class DomDocument : Node, IDocument
    {
        readonly WebBrowser browser;
        readonly HtmlNode html;
        readonly Dictionary<HtmlNode, Element> wrappers = new Dictionary<HtmlNode, Element>();
        internal readonly string Url;
        internal readonly string BaseUrl;
        string charset;
        internal Element pending;   // the element whose Owner was asked for last (InvokeMember)

        DomDocument(WebBrowser browser, HtmlAgilityPack.HtmlDocument h, string url, string charset)
            : base(null, h.DocumentNode)
        {
            this.browser = browser;
            Url = url;
            this.charset = charset;
            html = h.DocumentNode.Element("html");
            string baseHref = h.DocumentNode.Descendants("base").Select(b => b.GetAttributeValue("href", null)).FirstOrDefault(v => !string.IsNullOrEmpty(v));
            BaseUrl = baseHref != null ? (WebBrowser.Resolve(url, HtmlEntity.DeEntitize(baseHref).Trim()) ?? url) : url;
        }

        internal static DomDocument Parse(WebBrowser browser, string text, string url, string charset)
        {
            var h = new HtmlAgilityPack.HtmlDocument();
            h.LoadHtml(text);
            if (h.DocumentNode.Element("html") == null) {
                h = new HtmlAgilityPack.HtmlDocument();
                h.LoadHtml("<html>" + text + "</html>");
            }
            return new DomDocument(browser, h, url, charset);
        }

        internal WebBrowser Browser { get { return browser; } }

        internal Element Wrap(HtmlNode n)
        {
            if (!IsElement(n)) return null;
            Element e;
            if (!wrappers.TryGetValue(n, out e)) wrappers[n] = e = new Element(this, n);
            return e;
        }

        internal ElementCollection Collect(IEnumerable<HtmlNode> nodes)
        {
            return new ElementCollection(nodes.Select(n => (IElement)Wrap(n)));
        }

        /// <summary>An attribute URL made absolute against the page, as IE reads it.</summary>
        internal string Resolve(string raw)
        {
            if (raw == null) return "";
            string t = raw.Trim();
            if (t == "" || t.StartsWith("javascript:", StringComparison.OrdinalIgnoreCase)) return t;
            return WebBrowser.Resolve(BaseUrl, t) ?? t;
        }

        // -------------------------------------------------------------- INode

        public override IDocument Owner { get { return null; } }
        public override NodeType Type { get { return NodeType.Document; } }

        // -------------------------------------------------------------- IDocument

        public IAttribute CreateAttribute(string name) { throw new NotImplementedException(); }
        public IElement CreateElement(string tagName) { throw new NotImplementedException(); }

        public IElement GetElementById(string id)
        {
            return Wrap(ElementsBelow("*").FirstOrDefault(n => n.GetAttributeValue("id", null) == id));
        }

        public IElement GetElement(int x, int y) { throw new NotImplementedException(); }
        public IElementCollection GetElementsByTagName(string id) { return Collect(ElementsBelow(id)); }
        public void Write(string text) { throw new NotImplementedException(); }

        /// <summary>WinForms' HtmlElement.InvokeMember(name) arrives here as "eval ('name()');",
        /// right after it asked the element for its Owner.</summary>
        public string InvokeScript(string script)
        {
            Element target = pending;
            pending = null;
            Match m = Regex.Match(script ?? "", @"^\s*eval\s*\('\s*([A-Za-z_]\w*)\s*\(");
            if (!m.Success || target == null) return null;
            return target.Invoke(m.Groups[1].Value);
        }

        /// <summary>
        /// Active, the colour properties, Applets, Background and the other throwing members are
        /// not provided by this stub, while a browser document returns values for them.
        /// </summary>
        public IElement Active { get { throw new NotImplementedException(); } }
        public string ActiveLinkColor { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public IElementCollection Anchors { get { return Collect(ElementsBelow("a").Where(n => n.Attributes["name"] != null)); } }
        public IElementCollection Applets { get { throw new NotImplementedException(); } }
        public string Background { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public string BackColor { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public IElement Body { get { return Wrap(html.Descendants("body").FirstOrDefault() ?? html); } }
        public string Charset { get { return charset; } set { charset = value; } }
        public string Cookie {
            get {
                try { return WebBrowser.CookiesFor(Url); } catch (UriFormatException) { return ""; }
            }
            set { throw new NotImplementedException(); }
        }
        public IElement DocumentElement { get { return Wrap(html); } }
        /// <summary>
        /// Always null in this stub, even for a page that declares a doctype, whereas a browser DOM
        /// returns its doctype node.
        /// </summary>
        public IDocumentType DocType { get { return null; } }
        public string Domain {
            get { Uri u; return Uri.TryCreate(Url, UriKind.Absolute, out u) ? u.Host : ""; }
        }
        public string ForeColor { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public IElementCollection Forms { get { return Collect(ElementsBelow("form")); } }
        public IElementCollection Images { get { return Collect(ElementsBelow("img")); } }
        public IDOMImplementation Implementation { get { throw new NotImplementedException(); } }
        public string LinkColor { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public IElementCollection Links {
            get {
                return Collect(ElementsBelow("*").Where(n => (n.Name == "a" || n.Name == "area") && n.Attributes["href"] != null));
            }
        }
        public IStylesheetList Stylesheets { get { throw new NotImplementedException(); } }
        public string Title {
            get {
                HtmlNode t = html.Descendants("title").FirstOrDefault();
                return t == null ? "" : Regex.Replace(HtmlEntity.DeEntitize(t.InnerText), @"\s+", " ").Trim();
            }
            set { throw new NotImplementedException(); }
        }
        string IDocument.Url { get { return Url; } }
        public string VisitedLinkColor { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public IWindow Window { get { return browser.Window; } }
        /// <summary>
        /// Never raised in this stub, whereas the browser signals when a page finishes loading.
        /// </summary>
        public event EventHandler LoadStopped { add { } remove { } }

        // -------------------------------------------------------------- forms

        /// <summary>Sends form's controls as a browser does (submitter: the pressed button, or
        /// null for form.submit()) and navigates to the answer.</summary>
        internal void Submit(Element form, Element submitter)
        {
            string method = (form.Attr("method") ?? "get").Trim().ToLowerInvariant();
            string action = form.Attr("action");
            string target = string.IsNullOrWhiteSpace(action) ? Url : Resolve(action);
            Encoding enc;
            try { enc = Encoding.GetEncoding(charset ?? "utf-8"); } catch (ArgumentException) { enc = Encoding.UTF8; }

            var pairs = new List<KeyValuePair<string, string>>();
            foreach (HtmlNode n in form.ElementsBelow("*")) {
                Element c = Wrap(n);
                string name = c.Attr("name");
                if (string.IsNullOrEmpty(name) || c.Attr("disabled") != null) continue;
                switch (n.Name) {
                case "input":
                    string type = (c.Attr("type") ?? "text").Trim().ToLowerInvariant();
                    if (type == "submit" || type == "image" || type == "button" || type == "reset") {
                        if (submitter == c && type == "image") {
                            pairs.Add(new KeyValuePair<string, string>(name + ".x", "0"));
                            pairs.Add(new KeyValuePair<string, string>(name + ".y", "0"));
                        } else if (submitter == c && type == "submit") {
                            pairs.Add(new KeyValuePair<string, string>(name, c.Attr("value") ?? ""));
                        }
                    } else if (type == "checkbox" || type == "radio") {
                        if (c.Attr("checked") != null) pairs.Add(new KeyValuePair<string, string>(name, c.Attr("value") ?? "on"));
                    } else if (type == "file") {
                        pairs.Add(new KeyValuePair<string, string>(name, ""));
                    } else {
                        pairs.Add(new KeyValuePair<string, string>(name, c.Attr("value") ?? ""));
                    }
                    break;
                case "select":
                    foreach (Element o in c.SelectedOptions())
                        pairs.Add(new KeyValuePair<string, string>(name, o.GetAttribute("value")));
                    break;
                case "textarea":
                    pairs.Add(new KeyValuePair<string, string>(name, c.GetAttribute("value")));
                    break;
                case "button":
                    if (submitter == c) pairs.Add(new KeyValuePair<string, string>(name, c.Attr("value") ?? ""));
                    break;
                }
            }
            string query = string.Join("&", pairs.Select(p => FormEncode(p.Key, enc) + "=" + FormEncode(p.Value, enc)));
            if (method == "post") {
                browser.Navigate(target, Encoding.ASCII.GetBytes(query), "application/x-www-form-urlencoded", null);
            } else {
                int cut = target.IndexOfAny(new[] { '?', '#' });
                browser.Navigate((cut >= 0 ? target.Substring(0, cut) : target) + "?" + query, null, null, null);
            }
        }

        static string FormEncode(string s, Encoding enc)
        {
            var sb = new StringBuilder();
            foreach (byte b in enc.GetBytes(s ?? "")) {
                char ch = (char)b;
                if ((ch >= 'a' && ch <= 'z') || (ch >= 'A' && ch <= 'Z') || (ch >= '0' && ch <= '9') || "-_.*".IndexOf(ch) >= 0)
                    sb.Append(ch);
                else if (ch == ' ')
                    sb.Append('+');
                else
                    sb.Append('%').Append(((int)b).ToString("X2"));
            }
            return sb.ToString();
        }
    }

    class Element : Node, IElement
    {
        static readonly HashSet<string> BooleanAttributes = new HashSet<string> { "checked", "selected", "disabled", "readonly", "multiple" };
        static readonly HashSet<string> FormTags = new HashSet<string> { "input", "select", "option", "textarea", "button" };

        internal Element(DomDocument doc, HtmlNode node) : base(doc, node) { }

        /// <summary>The attribute as written in the page (entities decoded), or null.</summary>
        internal string Attr(string name)
        {
            HtmlAttribute a = node.Attributes[name.ToLowerInvariant()];
            return a == null ? null : HtmlEntity.DeEntitize(a.Value);
        }

        void SetAttr(string name, string value)
        {
            if (value == null) { node.Attributes.Remove(name); return; }
            node.SetAttributeValue(name, value.Replace("&", "&amp;").Replace("\"", "&quot;"));
        }

        static string Canonical(string name)
        {
            string n = (name ?? "").ToLowerInvariant();
            if (n == "classname") return "class";
            if (n == "htmlfor") return "for";
            return n;
        }

        internal Element Form()
        {
            HtmlNode n = node.ParentNode;
            while (n != null && n.Name != "form") n = n.ParentNode;
            if (n != null) return doc.Wrap(n);
            string id = Attr("form");
            return id == null ? null : doc.GetElementById(id) as Element;
        }

        internal IEnumerable<Element> Options()
        {
            return ElementsBelow("option").Select(doc.Wrap);
        }

        internal List<Element> SelectedOptions()
        {
            List<Element> options = Options().ToList();
            List<Element> selected = options.Where(o => o.Attr("selected") != null).ToList();
            if (selected.Count == 0 && Attr("multiple") == null && options.Count > 0) selected.Add(options[0]);
            else if (selected.Count > 1 && Attr("multiple") == null) selected = new List<Element> { selected[selected.Count - 1] };
            return selected;
        }

        /// <summary>HtmlElement.InvokeMember(method).</summary>
        internal string Invoke(string method)
        {
            switch (method.ToLowerInvariant()) {
            case "click": DoClick(); break;
            case "submit": if (node.Name == "form") doc.Submit(this, null); break;
            }
            return null;
        }

        void DoClick()
        {
            string type = (Attr("type") ?? "").Trim().ToLowerInvariant();
            switch (node.Name) {
            case "a":
            case "area":
                string href = GetAttribute("href");
                if (href != "" && !href.StartsWith("javascript:", StringComparison.OrdinalIgnoreCase))
                    doc.Browser.Navigate(href, null, null, null);
                break;
            case "input":
                if (type == "checkbox") SetAttribute("checked", Attr("checked") == null ? "true" : "false");
                else if (type == "radio") SetAttribute("checked", "true");
                else if (type == "submit" || type == "image") SubmitOwnForm();
                break;
            case "button":
                if (type == "" || type == "submit") SubmitOwnForm();
                break;
            }
        }

        void SubmitOwnForm()
        {
            Element form = Form();
            if (form != null) doc.Submit(form, this);
        }

        // -------------------------------------------------------------- INode

        public override IDocument Owner { get { doc.pending = this; return doc; } }
        public override NodeType Type { get { return NodeType.Element; } }

        // -------------------------------------------------------------- IElement

        public IElement AppendChild(IElement child) { throw new NotImplementedException(); }
        /// <summary>
        /// Focus, Blur and ScrollIntoView do nothing in this stub, whereas a browser moves the
        /// focus or scrolls the page.
        /// </summary>
        public void Blur() { }
        public void Focus() { }
        public void ScrollIntoView(bool alignWithTop) { }

        public bool HasAttribute(string name) { return Attr(Canonical(name)) != null; }

        public string GetAttribute(string name)
        {
            string n = Canonical(name);
            string tag = node.Name;
            if (n == "value") {
                if (tag == "select") {
                    Element o = SelectedOptions().FirstOrDefault();
                    return o == null ? "" : o.GetAttribute("value");
                }
                if (tag == "textarea") return Attr("value") ?? HtmlEntity.DeEntitize(node.InnerText);
                if (tag == "option") return Attr("value") ?? Regex.Replace(HtmlEntity.DeEntitize(node.InnerText), @"\s+", " ").Trim();
                return Attr("value") ?? "";
            }
            if (BooleanAttributes.Contains(n) && FormTags.Contains(tag)) return Attr(n) != null ? "true" : "false";
            if (n == "href" || n == "src" || n == "action") {
                string raw = Attr(n);
                return raw == null ? "" : doc.Resolve(raw);
            }
            return Attr(n) ?? "";
        }

        public void SetAttribute(string name, string value)
        {
            string n = Canonical(name);
            if (BooleanAttributes.Contains(n)) {
                string v = (value ?? "").Trim().ToLowerInvariant();
                bool on = v != "" && v != "false" && v != "0";
                if (on && n == "checked" && (Attr("type") ?? "").ToLowerInvariant() == "radio") {
                    Element form = Form();
                    IEnumerable<HtmlNode> scope = form != null ? form.ElementsBelow("input") : doc.ElementsBelow("input");
                    foreach (HtmlNode other in scope)
                        if (other != node && other.GetAttributeValue("name", null) == node.GetAttributeValue("name", null)
                            && (other.GetAttributeValue("type", "") ?? "").ToLowerInvariant() == "radio")
                            other.Attributes.Remove("checked");
                }
                if (on && n == "selected" && node.Name == "option") {
                    HtmlNode select = node.ParentNode;
                    while (select != null && select.Name != "select") select = select.ParentNode;
                    if (select != null && select.Attributes["multiple"] == null)
                        foreach (HtmlNode o in select.Descendants("option")) o.Attributes.Remove("selected");
                }
                SetAttr(n, on ? n : null);
                return;
            }
            SetAttr(n, value ?? "");
        }

        public IElementCollection All { get { return doc.Collect(ElementsBelow("*")); } }
        public IElementCollection Children { get { return doc.Collect(node.ChildNodes.Where(IsElement)); } }
        public IElementCollection GetElementsByTagName(string id) { return doc.Collect(ElementsBelow(id)); }

        /// <summary>
        /// No layout is done, so every size and offset reads 0 and OffsetParent reads null in this
        /// stub, whereas a rendering browser reports pixel measures.
        /// </summary>
        public int ClientWidth { get { return 0; } }
        public int ClientHeight { get { return 0; } }
        public int ScrollHeight { get { return 0; } }
        public int ScrollWidth { get { return 0; } }
        public int ScrollLeft { get { return 0; } set { } }
        public int ScrollTop { get { return 0; } set { } }
        public int OffsetHeight { get { return 0; } }
        public int OffsetWidth { get { return 0; } }
        public int OffsetLeft { get { return 0; } }
        public int OffsetTop { get { return 0; } }
        public IElement OffsetParent { get { return null; } }

        public string InnerText {
            get { return TextRenderer.Render(node); }
            set {
                node.RemoveAllChildren();
                node.AppendChild(node.OwnerDocument.CreateTextNode(WebBrowser.HtmlEscape(value)));
            }
        }

        public string InnerHTML { get { return node.InnerHtml; } set { node.InnerHtml = value ?? ""; } }

        public string OuterText {
            get { return InnerText; }
            set {
                HtmlNode text = node.OwnerDocument.CreateTextNode(WebBrowser.HtmlEscape(value));
                node.ParentNode.ReplaceChild(text, node);
            }
        }

        public string OuterHTML {
            get { return node.OuterHtml; }
            set {
                if (node.ParentNode == null || node.ParentNode.NodeType == HtmlNodeType.Document) {
                    // WebBrowser.DocumentText = value: the page is replaced.
                    doc.Browser.Render(value ?? "", doc.Url, "text/html");
                    return;
                }
                var h = new HtmlAgilityPack.HtmlDocument();
                h.LoadHtml(value ?? "");
                HtmlNode parent = node.ParentNode;
                foreach (HtmlNode n in h.DocumentNode.ChildNodes.ToList()) parent.InsertBefore(n, node);
                parent.RemoveChild(node);
            }
        }

        public string Style { get { return Attr("style") ?? ""; } set { SetAttr("style", value); } }

        public int TabIndex {
            get { int i; return int.TryParse(Attr("tabindex"), out i) ? i : 0; }
            set { SetAttr("tabindex", value.ToString()); }
        }

        public string TagName { get { return node.Name.ToUpperInvariant(); } }
        public bool Disabled { get { return Attr("disabled") != null; } set { SetAttr("disabled", value ? "disabled" : null); } }
        public System.IO.Stream ContentStream { get { throw new NotImplementedException(); } }
    }

    class ElementCollection : IElementCollection
    {
        readonly List<IElement> items;

        public ElementCollection(IEnumerable<IElement> items) { this.items = items.ToList(); }

        public IElement this[int index] {
            get { return index >= 0 && index < items.Count ? items[index] : null; }
            set { throw new NotImplementedException(); }
        }
        INode INodeList.this[int index] { get { return this[index]; } set { throw new NotImplementedException(); } }
        object IList.this[int index] { get { return this[index]; } set { throw new NotImplementedException(); } }

        public int Count { get { return items.Count; } }
        public bool IsFixedSize { get { return true; } }
        public bool IsReadOnly { get { return true; } }
        public bool IsSynchronized { get { return false; } }
        public object SyncRoot { get { return this; } }
        public int Add(object value) { throw new NotImplementedException(); }
        public void Clear() { throw new NotImplementedException(); }
        public bool Contains(object value) { return items.Contains(value as IElement); }
        public int IndexOf(object value) { return items.IndexOf(value as IElement); }
        public void Insert(int index, object value) { throw new NotImplementedException(); }
        public void Remove(object value) { throw new NotImplementedException(); }
        public void RemoveAt(int index) { throw new NotImplementedException(); }
        public void CopyTo(Array array, int index) { ((ICollection)items).CopyTo(array, index); }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    /// <summary>innerText as Internet Explorer gives it: the visible text, blocks on their own
    /// lines (paragraphs and headings apart by an empty line), cells of a row side by side,
    /// white space collapsed outside PRE, lines ending in CR LF.</summary>
    static class TextRenderer
    {
        static readonly HashSet<string> Hidden = new HashSet<string> {
            "script", "style", "head", "title", "noscript", "template", "meta", "link", "iframe", "object" };
        static readonly HashSet<string> Blocks = new HashSet<string> {
            "address", "article", "aside", "blockquote", "body", "center", "dd", "details", "dir", "div", "dl", "dt",
            "fieldset", "figcaption", "figure", "footer", "form", "header", "hr", "html", "legend", "li", "main", "menu",
            "nav", "ol", "pre", "section", "summary", "table", "tbody", "thead", "tfoot", "tr", "ul", "caption", "option",
            "select", "textarea" };
        static readonly HashSet<string> Paragraphs = new HashSet<string> { "p", "h1", "h2", "h3", "h4", "h5", "h6" };

        class Writer
        {
            public readonly StringBuilder Text = new StringBuilder();
            int breaks;
            bool space;
            bool lineStart = true;

            void Flush()
            {
                if (breaks > 0 && Text.Length > 0) {
                    for (int i = 0; i < breaks; i++) Text.Append("\r\n");
                    lineStart = true;
                }
                breaks = 0;
            }

            public void Word(string w)
            {
                if (w.Length == 0) return;
                Flush();
                if (space && !lineStart) Text.Append(' ');
                space = false;
                Text.Append(w);
                lineStart = false;
            }

            public void Space() { if (!lineStart || breaks == 0) space = true; }
            public void Break(int n) { if (Text.Length > 0) { breaks = Math.Max(breaks, n); space = false; } }

            public void LineBreak()
            {
                Flush();
                Text.Append("\r\n");
                lineStart = true;
                space = false;
            }
        }

        internal static string Render(HtmlNode node)
        {
            var w = new Writer();
            foreach (HtmlNode child in node.ChildNodes) Walk(child, w, node.Name == "pre");
            string s = Regex.Replace(w.Text.ToString(), @"[ \t]+\r\n", "\r\n");
            s = Regex.Replace(s, @"(\r\n){3,}", "\r\n\r\n");
            return s.Trim();
        }

        static void Walk(HtmlNode n, Writer w, bool pre)
        {
            if (n.NodeType == HtmlNodeType.Text) {
                string t = HtmlEntity.DeEntitize(((HtmlTextNode)n).Text);
                if (pre) {
                    string[] lines = t.Replace("\r\n", "\n").Split('\n');
                    for (int i = 0; i < lines.Length; i++) {
                        if (i > 0) w.LineBreak();
                        w.Word(lines[i]);
                    }
                    return;
                }
                if (t.Length > 0 && char.IsWhiteSpace(t[0])) w.Space();
                string[] words = t.Split(new[] { ' ', '\t', '\r', '\n', '\f', '\u00a0' }, StringSplitOptions.RemoveEmptyEntries);
                for (int i = 0; i < words.Length; i++) {
                    if (i > 0) w.Space();
                    w.Word(words[i]);
                }
                if (t.Length > 0 && char.IsWhiteSpace(t[t.Length - 1])) w.Space();
                return;
            }
            if (n.NodeType != HtmlNodeType.Element) return;
            string name = n.Name;
            if (Hidden.Contains(name)) return;
            if (name == "input" && (n.GetAttributeValue("type", "") ?? "").ToLowerInvariant() == "hidden") return;
            if (name == "br") { w.LineBreak(); return; }
            bool block = Blocks.Contains(name), para = Paragraphs.Contains(name);
            if (para) w.Break(2); else if (block) w.Break(1);
            if (name == "td" || name == "th") w.Space();
            foreach (HtmlNode child in n.ChildNodes) Walk(child, w, pre || name == "pre");
            if (para) w.Break(2); else if (block) w.Break(1);
            if (name == "td" || name == "th") w.Space();
        }
    }
}
