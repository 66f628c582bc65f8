/*
 * Each method reads a fixed list of attributes from a context node and hands each lookup result to
 * b or c, one call per attribute, in the order the code lists them. Names come from the runtime's
 * atomized-name table by index. Every attribute lookup pairs a varying local-name index with the
 * same namespace index, 1. bz, cb and cc then hand each matching child element to ey, and cf does
 * the same for matching descendants, so ey always runs after all of that method's attribute calls.
 * cf has one extra lookup that runs only when attribute 0 reads exactly "1.1". The methods keep no
 * shared fields; the runtime passed in is their only common state.
 */
using System;
using System.Xml.Xsl;
using System.Xml.XPath;
using System.Xml.Xsl.Runtime;

public static partial class eldevan {
    
    /// <summary>
    /// Makes ten attribute lookups on context in the order written: the first and last three go to
    /// b, and the six in between go to c. A missing attribute does not skip its call, because b or
    /// c still runs with an empty sequence, so both must accept an input holding no node.
    /// </summary>
    private static void bx(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime0 = runtime;
        XmlQueryNodeSequence attributes0 = null;
        attributes0 = XmlQueryNodeSequence.CreateOrReuse(attributes0);
        XmlQueryNodeSequence tail0 = attributes0;
        XPathNavigator navigator0 = null;
        // Syncing to context first means the attribute search starts on the context node itself. A
        // successful MoveToAttribute leaves this navigator on the attribute, which is why each
        // later lookup takes its own navigator instead of reusing this one.
        navigator0 = SyncToNavigator(navigator0, context);
        // The local name is entry 153 and the namespace is entry 1, and both must match for the
        // move to succeed. On failure the navigator stays where it was and nothing is added to the
        // sequence.
        if (navigator0.MoveToAttribute(runtime.GetAtomizedName(153), runtime.GetAtomizedName(1))) {
            // At most one node enters the sequence, since an XML element cannot carry two
            // attributes with the same local name and namespace.
            tail0.AddClone(navigator0);
            tail0 = attributes0;
        }
        // Runs whether or not the attribute was found, so b sees a sequence of zero or one
        // attribute node.
        b(runtime0, attributes0);
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = null;
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence tail1 = attributes1;
        XPathNavigator navigator1 = null;
        navigator1 = SyncToNavigator(navigator1, context);
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(255), runtime.GetAtomizedName(1))) {
            tail1.AddClone(navigator1);
            tail1 = attributes1;
        }
        // The six lookups for entries 255, 256, 156, 157, 158 and 159 go to c instead of b. Moving
        // a call between b and c changes which routine receives that attribute, not whether the
        // attribute is looked up.
        c(runtime1, attributes1);
        XmlQueryRuntime runtime2 = runtime;
        XmlQueryNodeSequence attributes2 = null;
        attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
        XmlQueryNodeSequence tail2 = attributes2;
        XPathNavigator navigator2 = null;
        navigator2 = SyncToNavigator(navigator2, context);
        if (navigator2.MoveToAttribute(runtime.GetAtomizedName(256), runtime.GetAtomizedName(1))) {
            tail2.AddClone(navigator2);
            tail2 = attributes2;
        }
        c(runtime2, attributes2);
        XmlQueryRuntime runtime3 = runtime;
        XmlQueryNodeSequence attributes3 = null;
        attributes3 = XmlQueryNodeSequence.CreateOrReuse(attributes3);
        XmlQueryNodeSequence tail3 = attributes3;
        XPathNavigator navigator3 = null;
        navigator3 = SyncToNavigator(navigator3, context);
        if (navigator3.MoveToAttribute(runtime.GetAtomizedName(156), runtime.GetAtomizedName(1))) {
            tail3.AddClone(navigator3);
            tail3 = attributes3;
        }
        c(runtime3, attributes3);
        XmlQueryRuntime runtime4 = runtime;
        XmlQueryNodeSequence attributes4 = null;
        attributes4 = XmlQueryNodeSequence.CreateOrReuse(attributes4);
        XmlQueryNodeSequence tail4 = attributes4;
        XPathNavigator navigator4 = null;
        navigator4 = SyncToNavigator(navigator4, context);
        if (navigator4.MoveToAttribute(runtime.GetAtomizedName(157), runtime.GetAtomizedName(1))) {
            tail4.AddClone(navigator4);
            tail4 = attributes4;
        }
        c(runtime4, attributes4);
        XmlQueryRuntime runtime5 = runtime;
        XmlQueryNodeSequence attributes5 = null;
        attributes5 = XmlQueryNodeSequence.CreateOrReuse(attributes5);
        XmlQueryNodeSequence tail5 = attributes5;
        XPathNavigator navigator5 = null;
        navigator5 = SyncToNavigator(navigator5, context);
        if (navigator5.MoveToAttribute(runtime.GetAtomizedName(158), runtime.GetAtomizedName(1))) {
            tail5.AddClone(navigator5);
            tail5 = attributes5;
        }
        c(runtime5, attributes5);
        XmlQueryRuntime runtime6 = runtime;
        XmlQueryNodeSequence attributes6 = null;
        attributes6 = XmlQueryNodeSequence.CreateOrReuse(attributes6);
        XmlQueryNodeSequence tail6 = attributes6;
        XPathNavigator navigator6 = null;
        navigator6 = SyncToNavigator(navigator6, context);
        if (navigator6.MoveToAttribute(runtime.GetAtomizedName(159), runtime.GetAtomizedName(1))) {
            tail6.AddClone(navigator6);
            tail6 = attributes6;
        }
        c(runtime6, attributes6);
        XmlQueryRuntime runtime7 = runtime;
        XmlQueryNodeSequence attributes7 = null;
        attributes7 = XmlQueryNodeSequence.CreateOrReuse(attributes7);
        XmlQueryNodeSequence tail7 = attributes7;
        XPathNavigator navigator7 = null;
        navigator7 = SyncToNavigator(navigator7, context);
        if (navigator7.MoveToAttribute(runtime.GetAtomizedName(160), runtime.GetAtomizedName(1))) {
            tail7.AddClone(navigator7);
            tail7 = attributes7;
        }
        // The last three lookups, for entries 160, 161 and 162, go back to b.
        b(runtime7, attributes7);
        XmlQueryRuntime runtime8 = runtime;
        XmlQueryNodeSequence attributes8 = null;
        attributes8 = XmlQueryNodeSequence.CreateOrReuse(attributes8);
        XmlQueryNodeSequence tail8 = attributes8;
        XPathNavigator navigator8 = null;
        navigator8 = SyncToNavigator(navigator8, context);
        if (navigator8.MoveToAttribute(runtime.GetAtomizedName(161), runtime.GetAtomizedName(1))) {
            tail8.AddClone(navigator8);
            tail8 = attributes8;
        }
        b(runtime8, attributes8);
        XmlQueryRuntime runtime9 = runtime;
        XmlQueryNodeSequence attributes9 = null;
        attributes9 = XmlQueryNodeSequence.CreateOrReuse(attributes9);
        XmlQueryNodeSequence tail9 = attributes9;
        XPathNavigator navigator9 = null;
        navigator9 = SyncToNavigator(navigator9, context);
        if (navigator9.MoveToAttribute(runtime.GetAtomizedName(162), runtime.GetAtomizedName(1))) {
            tail9.AddClone(navigator9);
            tail9 = attributes9;
        }
        // No child walk follows, so bx reads nothing below the context node except these
        // attributes.
        b(runtime9, attributes9);
    }
    
    /// <summary>
    /// Makes six attribute lookups (entries 257 to 262): the first and last go to b and the four
    /// between go to c. It then walks the context's child elements, and this order ensures every
    /// attribute call finishes before ey sees the first child.
    /// </summary>
    private static void bz(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime0 = runtime;
        XmlQueryNodeSequence attributes0 = null;
        attributes0 = XmlQueryNodeSequence.CreateOrReuse(attributes0);
        XmlQueryNodeSequence tail0 = attributes0;
        XPathNavigator navigator0 = null;
        navigator0 = SyncToNavigator(navigator0, context);
        if (navigator0.MoveToAttribute(runtime.GetAtomizedName(257), runtime.GetAtomizedName(1))) {
            tail0.AddClone(navigator0);
            tail0 = attributes0;
        }
        // The attribute at entry 257 is forwarded to b before anything else from this node is
        // read.
        b(runtime0, attributes0);
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = null;
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence tail1 = attributes1;
        XPathNavigator navigator1 = null;
        navigator1 = SyncToNavigator(navigator1, context);
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(258), runtime.GetAtomizedName(1))) {
            tail1.AddClone(navigator1);
            tail1 = attributes1;
        }
        c(runtime1, attributes1);
        XmlQueryRuntime runtime2 = runtime;
        XmlQueryNodeSequence attributes2 = null;
        attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
        XmlQueryNodeSequence tail2 = attributes2;
        XPathNavigator navigator2 = null;
        navigator2 = SyncToNavigator(navigator2, context);
        if (navigator2.MoveToAttribute(runtime.GetAtomizedName(259), runtime.GetAtomizedName(1))) {
            tail2.AddClone(navigator2);
            tail2 = attributes2;
        }
        c(runtime2, attributes2);
        XmlQueryRuntime runtime3 = runtime;
        XmlQueryNodeSequence attributes3 = null;
        attributes3 = XmlQueryNodeSequence.CreateOrReuse(attributes3);
        XmlQueryNodeSequence tail3 = attributes3;
        XPathNavigator navigator3 = null;
        navigator3 = SyncToNavigator(navigator3, context);
        if (navigator3.MoveToAttribute(runtime.GetAtomizedName(260), runtime.GetAtomizedName(1))) {
            tail3.AddClone(navigator3);
            tail3 = attributes3;
        }
        c(runtime3, attributes3);
        XmlQueryRuntime runtime4 = runtime;
        XmlQueryNodeSequence attributes4 = null;
        attributes4 = XmlQueryNodeSequence.CreateOrReuse(attributes4);
        XmlQueryNodeSequence tail4 = attributes4;
        XPathNavigator navigator4 = null;
        navigator4 = SyncToNavigator(navigator4, context);
        if (navigator4.MoveToAttribute(runtime.GetAtomizedName(261), runtime.GetAtomizedName(1))) {
            tail4.AddClone(navigator4);
            tail4 = attributes4;
        }
        c(runtime4, attributes4);
        XmlQueryRuntime runtime5 = runtime;
        XmlQueryNodeSequence attributes5 = null;
        attributes5 = XmlQueryNodeSequence.CreateOrReuse(attributes5);
        XmlQueryNodeSequence tail5 = attributes5;
        XPathNavigator navigator5 = null;
        navigator5 = SyncToNavigator(navigator5, context);
        if (navigator5.MoveToAttribute(runtime.GetAtomizedName(262), runtime.GetAtomizedName(1))) {
            tail5.AddClone(navigator5);
            tail5 = attributes5;
        }
        b(runtime5, attributes5);
        // ElementContentIterator yields only direct element children whose local name (entry 263)
        // and namespace (entry 247) both match, in document order. Text, comments and deeper
        // descendants are skipped, and with no matching child the loop body never runs.
        ElementContentIterator children = new ElementContentIterator();
        children.Create(context, runtime.GetAtomizedName(263), runtime.GetAtomizedName(247));
        // MoveNext must succeed before Current is read. Each matching child becomes the context
        // node for one ey call.
        while (children.MoveNext()) {
            ey(runtime, children.Current);
        }
    }
    
    /// <summary>
    /// Makes four lookups and no child walk: entry 212 goes to b, then entries 214, 264 and 265 go
    /// to c.
    /// </summary>
    private static void ca(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime0 = runtime;
        XmlQueryNodeSequence attributes0 = null;
        attributes0 = XmlQueryNodeSequence.CreateOrReuse(attributes0);
        XmlQueryNodeSequence tail0 = attributes0;
        XPathNavigator navigator0 = null;
        navigator0 = SyncToNavigator(navigator0, context);
        if (navigator0.MoveToAttribute(runtime.GetAtomizedName(212), runtime.GetAtomizedName(1))) {
            tail0.AddClone(navigator0);
            tail0 = attributes0;
        }
        b(runtime0, attributes0);
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = null;
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence tail1 = attributes1;
        XPathNavigator navigator1 = null;
        navigator1 = SyncToNavigator(navigator1, context);
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(214), runtime.GetAtomizedName(1))) {
            tail1.AddClone(navigator1);
            tail1 = attributes1;
        }
        c(runtime1, attributes1);
        XmlQueryRuntime runtime2 = runtime;
        XmlQueryNodeSequence attributes2 = null;
        attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
        XmlQueryNodeSequence tail2 = attributes2;
        XPathNavigator navigator2 = null;
        navigator2 = SyncToNavigator(navigator2, context);
        if (navigator2.MoveToAttribute(runtime.GetAtomizedName(264), runtime.GetAtomizedName(1))) {
            tail2.AddClone(navigator2);
            tail2 = attributes2;
        }
        c(runtime2, attributes2);
        XmlQueryRuntime runtime3 = runtime;
        XmlQueryNodeSequence attributes3 = null;
        attributes3 = XmlQueryNodeSequence.CreateOrReuse(attributes3);
        XmlQueryNodeSequence tail3 = attributes3;
        XPathNavigator navigator3 = null;
        navigator3 = SyncToNavigator(navigator3, context);
        if (navigator3.MoveToAttribute(runtime.GetAtomizedName(265), runtime.GetAtomizedName(1))) {
            tail3.AddClone(navigator3);
            tail3 = attributes3;
        }
        c(runtime3, attributes3);
    }
    
    /// <summary>
    /// Makes two lookups to b (entries 34 and 266) and two to c (entries 267 and 268), then walks
    /// the matching children. cd also reads entry 268 but passes it to b, so the same attribute
    /// name goes to different routines depending on which method reads it.
    /// </summary>
    private static void cb(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime0 = runtime;
        XmlQueryNodeSequence attributes0 = null;
        attributes0 = XmlQueryNodeSequence.CreateOrReuse(attributes0);
        XmlQueryNodeSequence tail0 = attributes0;
        XPathNavigator navigator0 = null;
        navigator0 = SyncToNavigator(navigator0, context);
        if (navigator0.MoveToAttribute(runtime.GetAtomizedName(34), runtime.GetAtomizedName(1))) {
            tail0.AddClone(navigator0);
            tail0 = attributes0;
        }
        b(runtime0, attributes0);
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = null;
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence tail1 = attributes1;
        XPathNavigator navigator1 = null;
        navigator1 = SyncToNavigator(navigator1, context);
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(266), runtime.GetAtomizedName(1))) {
            tail1.AddClone(navigator1);
            tail1 = attributes1;
        }
        b(runtime1, attributes1);
        XmlQueryRuntime runtime2 = runtime;
        XmlQueryNodeSequence attributes2 = null;
        attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
        XmlQueryNodeSequence tail2 = attributes2;
        XPathNavigator navigator2 = null;
        navigator2 = SyncToNavigator(navigator2, context);
        if (navigator2.MoveToAttribute(runtime.GetAtomizedName(267), runtime.GetAtomizedName(1))) {
            tail2.AddClone(navigator2);
            tail2 = attributes2;
        }
        c(runtime2, attributes2);
        XmlQueryRuntime runtime3 = runtime;
        XmlQueryNodeSequence attributes3 = null;
        attributes3 = XmlQueryNodeSequence.CreateOrReuse(attributes3);
        XmlQueryNodeSequence tail3 = attributes3;
        XPathNavigator navigator3 = null;
        navigator3 = SyncToNavigator(navigator3, context);
        if (navigator3.MoveToAttribute(runtime.GetAtomizedName(268), runtime.GetAtomizedName(1))) {
            tail3.AddClone(navigator3);
            tail3 = attributes3;
        }
        c(runtime3, attributes3);
        // The child walk uses namespace entry 270, the same one cc uses, with local name entry
        // 269. Each match reaches ey only after all four attribute calls have run.
        ElementContentIterator children = new ElementContentIterator();
        children.Create(context, runtime.GetAtomizedName(269), runtime.GetAtomizedName(270));
        while (children.MoveNext()) {
            ey(runtime, children.Current);
        }
    }
    
    /// <summary>
    /// Makes one lookup to b (entry 271) and one to c (entry 272), then calls ey for each child
    /// element named by entry 273 in namespace entry 270.
    /// </summary>
    private static void cc(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime0 = runtime;
        XmlQueryNodeSequence attributes0 = null;
        attributes0 = XmlQueryNodeSequence.CreateOrReuse(attributes0);
        XmlQueryNodeSequence tail0 = attributes0;
        XPathNavigator navigator0 = null;
        navigator0 = SyncToNavigator(navigator0, context);
        if (navigator0.MoveToAttribute(runtime.GetAtomizedName(271), runtime.GetAtomizedName(1))) {
            tail0.AddClone(navigator0);
            tail0 = attributes0;
        }
        b(runtime0, attributes0);
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = null;
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence tail1 = attributes1;
        XPathNavigator navigator1 = null;
        navigator1 = SyncToNavigator(navigator1, context);
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(272), runtime.GetAtomizedName(1))) {
            tail1.AddClone(navigator1);
            tail1 = attributes1;
        }
        c(runtime1, attributes1);
        // An element with no matching children still gets both attribute calls, and ey is simply
        // never reached.
        ElementContentIterator children = new ElementContentIterator();
        children.Create(context, runtime.GetAtomizedName(273), runtime.GetAtomizedName(270));
        while (children.MoveNext()) {
            ey(runtime, children.Current);
        }
    }
    
    /// <summary>
    /// Makes a single lookup, entry 268, and passes it to b. Compare cb, which sends the same entry
    /// to c.
    /// </summary>
    private static void cd(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime0 = runtime;
        XmlQueryNodeSequence attributes0 = null;
        attributes0 = XmlQueryNodeSequence.CreateOrReuse(attributes0);
        XmlQueryNodeSequence tail0 = attributes0;
        XPathNavigator navigator0 = null;
        navigator0 = SyncToNavigator(navigator0, context);
        if (navigator0.MoveToAttribute(runtime.GetAtomizedName(268), runtime.GetAtomizedName(1))) {
            tail0.AddClone(navigator0);
            tail0 = attributes0;
        }
        b(runtime0, attributes0);
    }
    
    /// <summary>
    /// Makes six lookups: the first five (entries 0, 274, 168, 275 and 276) go to b, and only the
    /// last (entry 277) goes to c.
    /// </summary>
    private static void ce(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime0 = runtime;
        XmlQueryNodeSequence attributes0 = null;
        attributes0 = XmlQueryNodeSequence.CreateOrReuse(attributes0);
        XmlQueryNodeSequence tail0 = attributes0;
        XPathNavigator navigator0 = null;
        navigator0 = SyncToNavigator(navigator0, context);
        // Entry 0 with namespace 1 is the attribute cf compares with "1.1". Here it is only
        // forwarded, with no value check.
        if (navigator0.MoveToAttribute(runtime.GetAtomizedName(0), runtime.GetAtomizedName(1))) {
            tail0.AddClone(navigator0);
            tail0 = attributes0;
        }
        b(runtime0, attributes0);
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = null;
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence tail1 = attributes1;
        XPathNavigator navigator1 = null;
        navigator1 = SyncToNavigator(navigator1, context);
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(274), runtime.GetAtomizedName(1))) {
            tail1.AddClone(navigator1);
            tail1 = attributes1;
        }
        b(runtime1, attributes1);
        XmlQueryRuntime runtime2 = runtime;
        XmlQueryNodeSequence attributes2 = null;
        attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
        XmlQueryNodeSequence tail2 = attributes2;
        XPathNavigator navigator2 = null;
        navigator2 = SyncToNavigator(navigator2, context);
        if (navigator2.MoveToAttribute(runtime.GetAtomizedName(168), runtime.GetAtomizedName(1))) {
            tail2.AddClone(navigator2);
            tail2 = attributes2;
        }
        b(runtime2, attributes2);
        XmlQueryRuntime runtime3 = runtime;
        XmlQueryNodeSequence attributes3 = null;
        attributes3 = XmlQueryNodeSequence.CreateOrReuse(attributes3);
        XmlQueryNodeSequence tail3 = attributes3;
        XPathNavigator navigator3 = null;
        navigator3 = SyncToNavigator(navigator3, context);
        if (navigator3.MoveToAttribute(runtime.GetAtomizedName(275), runtime.GetAtomizedName(1))) {
            tail3.AddClone(navigator3);
            tail3 = attributes3;
        }
        b(runtime3, attributes3);
        XmlQueryRuntime runtime4 = runtime;
        XmlQueryNodeSequence attributes4 = null;
        attributes4 = XmlQueryNodeSequence.CreateOrReuse(attributes4);
        XmlQueryNodeSequence tail4 = attributes4;
        XPathNavigator navigator4 = null;
        navigator4 = SyncToNavigator(navigator4, context);
        if (navigator4.MoveToAttribute(runtime.GetAtomizedName(276), runtime.GetAtomizedName(1))) {
            tail4.AddClone(navigator4);
            tail4 = attributes4;
        }
        b(runtime4, attributes4);
        XmlQueryRuntime runtime5 = runtime;
        XmlQueryNodeSequence attributes5 = null;
        attributes5 = XmlQueryNodeSequence.CreateOrReuse(attributes5);
        XmlQueryNodeSequence tail5 = attributes5;
        XPathNavigator navigator5 = null;
        navigator5 = SyncToNavigator(navigator5, context);
        if (navigator5.MoveToAttribute(runtime.GetAtomizedName(277), runtime.GetAtomizedName(1))) {
            tail5.AddClone(navigator5);
            tail5 = attributes5;
        }
        // The only c call in ce comes last, after all five b calls.
        c(runtime5, attributes5);
    }
    
    /// <summary>
    /// Differs from the other methods in two ways: one lookup depends on an attribute's value, and
    /// it visits matching descendants at any depth instead of direct children only. Its locals are
    /// declared at the top, but each is used the same way as in the other methods.
    /// </summary>
    private static void cf(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryNodeSequence attributes0 = null;
        XPathNavigator navigator0 = null;
        XmlQueryNodeSequence attributes1 = null;
        XPathNavigator navigator1 = null;
        XPathNavigator versionNavigator = null;
        XmlQueryNodeSequence attributes2 = null;
        XPathNavigator navigator2 = null;
        // Created up front but set up only after every attribute call, so the descendant walk
        // cannot begin before b has seen all the attributes.
        DescendantIterator descendants = new DescendantIterator();
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime0 = runtime;
        attributes0 = XmlQueryNodeSequence.CreateOrReuse(attributes0);
        XmlQueryNodeSequence tail0 = attributes0;
        navigator0 = SyncToNavigator(navigator0, context);
        if (navigator0.MoveToAttribute(runtime.GetAtomizedName(0), runtime.GetAtomizedName(1))) {
            tail0.AddClone(navigator0);
            tail0 = attributes0;
        }
        // Attribute 0 goes to b unconditionally, and the test below reads it a second time through
        // a separate navigator.
        b(runtime0, attributes0);
        XmlQueryRuntime runtime1 = runtime;
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence tail1 = attributes1;
        navigator1 = SyncToNavigator(navigator1, context);
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(21), runtime.GetAtomizedName(1))) {
            tail1.AddClone(navigator1);
            tail1 = attributes1;
        }
        b(runtime1, attributes1);
        // The value test uses a separate navigator synced to context, because navigator0 may
        // already sit on attribute 0 after its own successful move.
        versionNavigator = SyncToNavigator(versionNavigator, context);
        // The && short-circuits, so Value is read only after the move succeeds. string.Equals here
        // is ordinal and case-sensitive: "1.1" passes, while "1.10", " 1.1" or a missing attribute
        // fail. When the test fails, entry 278 is never looked up and b gets no call for it.
        if (versionNavigator.MoveToAttribute(runtime.GetAtomizedName(0), runtime.GetAtomizedName(1)) && (string.Equals(versionNavigator.Value, "1.1") == true)) {
            XmlQueryRuntime runtime2 = runtime;
            attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
            XmlQueryNodeSequence tail2 = attributes2;
            navigator2 = SyncToNavigator(navigator2, context);
            // Entry 278 is searched only on this branch. If the attribute is absent, b still runs,
            // with an empty sequence.
            if (navigator2.MoveToAttribute(runtime.GetAtomizedName(278), runtime.GetAtomizedName(1))) {
                tail2.AddClone(navigator2);
                tail2 = attributes2;
            }
            b(runtime2, attributes2);
        }
        // Passing false leaves out the context node itself. Only descendants at any depth that
        // pass name filter 0 reach ey, in document order, and a match nested inside another match
        // is visited in its own turn.
        descendants.Create(context, runtime.GetNameFilter(0), false);
        while (descendants.MoveNext()) {
            ey(runtime, descendants.Current);
        }
    }
    
    /// <summary>
    /// Makes three lookups and no child walk: the first two (entries 197 and 139) go to b, and the
    /// last (entry 198) goes to c.
    /// </summary>
    private static void cg(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime0 = runtime;
        XmlQueryNodeSequence attributes0 = null;
        attributes0 = XmlQueryNodeSequence.CreateOrReuse(attributes0);
        XmlQueryNodeSequence tail0 = attributes0;
        XPathNavigator navigator0 = null;
        navigator0 = SyncToNavigator(navigator0, context);
        if (navigator0.MoveToAttribute(runtime.GetAtomizedName(197), runtime.GetAtomizedName(1))) {
            tail0.AddClone(navigator0);
            tail0 = attributes0;
        }
        b(runtime0, attributes0);
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = null;
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence tail1 = attributes1;
        XPathNavigator navigator1 = null;
        navigator1 = SyncToNavigator(navigator1, context);
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(139), runtime.GetAtomizedName(1))) {
            tail1.AddClone(navigator1);
            tail1 = attributes1;
        }
        b(runtime1, attributes1);
        XmlQueryRuntime runtime2 = runtime;
        XmlQueryNodeSequence attributes2 = null;
        attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
        XmlQueryNodeSequence tail2 = attributes2;
        XPathNavigator navigator2 = null;
        navigator2 = SyncToNavigator(navigator2, context);
        if (navigator2.MoveToAttribute(runtime.GetAtomizedName(198), runtime.GetAtomizedName(1))) {
            tail2.AddClone(navigator2);
            tail2 = attributes2;
        }
        // As in every method here, the c call runs even when attribute 198 is absent, and it
        // receives an empty sequence.
        c(runtime2, attributes2);
    }
}
