/*
 * Walks the attributes and some child elements of one context element, in a fixed order, and hands
 * each part to the helpers b, c and ey. Each of the methods ah through aq looks up a fixed list of
 * attributes by atomized name. Each lookup result goes into its own node sequence, which holds
 * either that attribute or nothing, and that sequence is passed to b or c; which helper gets which
 * attribute is set per lookup. Several of the methods then visit child elements that match a local
 * name and a namespace, and pass each match to ey in document order. The only thing shared between
 * calls is the runtime, whose atomized name table supplies every name compared here.
 */
using System.CodeDom.Compiler;
using System.Xml.Schema;
using System.Xml.Xsl;
using System.Xml.Xsl.Runtime;
using System.Xml.XPath;

public static partial class eldevan {
    /// <summary>
    /// Makes seven attribute lookups on context and passes each result to b, and visits no
    /// children. Index 34 is the first lookup here, as it is in ai and ao, so those three methods
    /// begin by passing the same attribute to b.
    /// </summary>
    private static void ah(XmlQueryRuntime runtime, XPathNavigator context) {
        // Because null is passed to CreateOrReuse, no sequence is reused, so each lookup gets a
        // new, empty sequence. The sequence already handed to b is therefore never cleared or
        // refilled by the next lookup.
        XmlQueryNodeSequence attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        // Each lookup has to start from the context element itself, because a successful
        // MoveToAttribute leaves the navigator on the attribute and not on the element. The
        // navigator is therefore synced back to context before every lookup.
        XPathNavigator attribute = SyncToNavigator(null, context);
        // Both arguments are indexes into the runtime's atomized name table, so the attribute is
        // matched on local name and namespace together. Namespace index 1 is the same for every
        // attribute lookup in this file. On a miss, MoveToAttribute returns false and the sequence
        // stays empty.
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(34), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        // b is called even when the attribute is absent, so it receives a sequence with zero or
        // one node, never more.
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        // The lookups use name indexes 121 to 126 in that order. The order of the calls to b is
        // the only thing that tells these attributes apart for b, so swapping two blocks changes
        // what b sees first.
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(121), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(122), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(123), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(124), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(125), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(126), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);
    }

    /// <summary>
    /// Passes two attributes to b, first 34 and then 127, and after that passes each matching child
    /// element to ey. All attributes are handled before any child is visited.
    /// </summary>
    private static void ai(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryNodeSequence attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        XPathNavigator attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(34), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(127), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        // ElementContentIterator is a struct, so default gives an unstarted iterator, and Create
        // must run before the first MoveNext.
        ElementContentIterator children = default(ElementContentIterator);
        // Create selects the child elements of context whose local name is index 128 and whose
        // namespace is index 129. aj uses the same namespace index 129 with a different local
        // name. The children matched here are not filtered by anything else.
        children.Create(context, runtime.GetAtomizedName(128), runtime.GetAtomizedName(129));
        // MoveNext returns false at once when no child matches, and ey is then never called.
        // Otherwise ey gets each match in document order.
        while (children.MoveNext())
            ey(runtime, children.Current);
    }

    /// <summary>
    /// Passes attribute 130 to b, then gives each child named 131 in namespace 129 to ey, in
    /// document order.
    /// </summary>
    private static void aj(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryNodeSequence attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        XPathNavigator attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(130), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        ElementContentIterator children = default(ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(131), runtime.GetAtomizedName(129));
        while (children.MoveNext())
            ey(runtime, children.Current);
    }

    /// <summary>
    /// Passes attributes 132 and 12 to b, in that order, and has no child loop.
    /// </summary>
    private static void ak(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryNodeSequence attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        XPathNavigator attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(132), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(12), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);
    }

    /// <summary>
    /// Makes five attribute lookups and then runs one child loop. The third attribute, index 133,
    /// goes to c instead of b. The attribute at index 0 comes first here, before index 5.
    /// </summary>
    private static void al(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryNodeSequence attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        XPathNavigator attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(0), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(5), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(133), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        // The lookup pattern is the same as for the others, but the sequence goes to c. Moving
        // this attribute to b, or the reverse, changes which helper handles it.
        c(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(134), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(135), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        ElementContentIterator children = default(ElementContentIterator);
        // Children use namespace index 137, which am also uses. The children here have local name
        // 136 and those in am have local name 86.
        children.Create(context, runtime.GetAtomizedName(136), runtime.GetAtomizedName(137));
        while (children.MoveNext())
            ey(runtime, children.Current);
    }

    /// <summary>
    /// Has no attribute lookups. It only passes each child named 86 in namespace 137 to ey.
    /// </summary>
    private static void am(XmlQueryRuntime runtime, XPathNavigator context) {
        ElementContentIterator children = default(ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(86), runtime.GetAtomizedName(137));
        while (children.MoveNext())
            ey(runtime, children.Current);
    }

    /// <summary>
    /// Makes seven lookups, on indexes 138 to 144. Only index 143 goes to c; every other result
    /// goes to b.
    /// </summary>
    private static void an(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryNodeSequence attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        XPathNavigator attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(138), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(139), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(140), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(141), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(142), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(143), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        // This is the one lookup in an that is routed to c.
        c(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(144), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);
    }

    /// <summary>
    /// Passes attribute 34 to b, then runs five separate child loops over local names 145 to 150.
    /// All five share namespace index 146.
    /// </summary>
    private static void ao(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryNodeSequence attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        XPathNavigator attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(34), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        // The five loops run one after another, so ey gets every child named 145 before any child
        // named 147, whatever order those children have in the document. A single iterator over
        // several names would instead give an interleaved, document-ordered result.
        ElementContentIterator children = default(ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(145), runtime.GetAtomizedName(146));
        while (children.MoveNext())
            ey(runtime, children.Current);

        // Assigning default resets the struct before it is created again for the next local name.
        // Without that reset, Create would start from whatever state the previous loop left
        // behind.
        children = default(ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(147), runtime.GetAtomizedName(146));
        while (children.MoveNext())
            ey(runtime, children.Current);

        children = default(ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(148), runtime.GetAtomizedName(146));
        while (children.MoveNext())
            ey(runtime, children.Current);

        children = default(ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(149), runtime.GetAtomizedName(146));
        while (children.MoveNext())
            ey(runtime, children.Current);

        children = default(ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(150), runtime.GetAtomizedName(146));
        while (children.MoveNext())
            ey(runtime, children.Current);
    }

    /// <summary>
    /// Visits only children named 151 in namespace 146, the same namespace as in ao, and passes
    /// each of them to ey.
    /// </summary>
    private static void ap(XmlQueryRuntime runtime, XPathNavigator context) {
        ElementContentIterator children = default(ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(151), runtime.GetAtomizedName(146));
        while (children.MoveNext())
            ey(runtime, children.Current);
    }

    /// <summary>
    /// Makes eleven attribute lookups and visits no children. Indexes 152 and 153 go to b, 154 to
    /// 158 go to c, and 159 to 162 go to b.
    /// </summary>
    private static void aq(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryNodeSequence attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        XPathNavigator attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(152), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(153), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(154), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        // The five consecutive calls to c cover indexes 154, 155, 156, 157 and 158. Each call
        // still gets its own sequence, so c sees the attributes one at a time, never together.
        c(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(155), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        c(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(156), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        c(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(157), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        c(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(158), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        c(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(159), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        // From here on the results go back to b, for indexes 159 to 162.
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(160), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(161), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);

        attributes = XmlQueryNodeSequence.CreateOrReuse(null);
        attribute = SyncToNavigator(null, context);
        // The final lookup, index 162, ends the method; nothing is returned, and a missing
        // attribute still produces a call to b with an empty sequence.
        if (attribute.MoveToAttribute(runtime.GetAtomizedName(162), runtime.GetAtomizedName(1)))
            attributes.AddClone(attribute);
        b(runtime, attributes);
    }
}
