/*
 * Writes text to the query output by walking XPath navigators over an XML document. Each method
 * reads a fixed list of attributes or child elements of its context node, in a fixed order, and
 * hands each result to b, c or ey. Every attribute read follows one pattern: a fresh node sequence
 * gets a clone of the attribute when it exists and stays empty when it does not. The sequence is
 * passed on either way, so the callee gets one call per listed attribute. Child elements are
 * visited in document order and each is passed to ey; ej is the only method here that writes text
 * directly.
 */
using System.Xml.XPath;
using System.Xml.Xsl.Runtime;

public static partial class eldevan {
    /// <summary>
    /// Reads five attributes of context, all looked up with namespace name 1, in the order 540,
    /// 538, 541, 542, 539. The first three go to b and the last two to c; the calls happen in block
    /// order, so moving a block reorders the calls.
    /// </summary>
    private static void ei(XmlQueryRuntime runtime, XPathNavigator context) {
        {
            // CreateOrReuse(null) yields a new empty sequence, so nothing from an earlier block
            // can end up in this one.
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            // The attribute move is made on the navigator returned here, not on context; each
            // block fetches its own from SyncToNavigator(null, context) before moving.
            XPathNavigator attribute = SyncToNavigator(null, context);
            // MoveToAttribute returns false and leaves the navigator where it was when the
            // attribute is missing; nodes then stays empty.
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(540), runtime.GetAtomizedName(1))) {
                // AddClone stores a copy of the navigator's position, so the stored node does not
                // follow any later move of attribute.
                nodes.AddClone(attribute);
            }
            // b is called even when nodes is empty, so each listed attribute gives exactly one
            // call whether or not the element carries it.
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(538), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(541), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(542), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            // From this block on the sequences go to c instead of b; the way they are built is
            // unchanged.
            c(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(539), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
    }

    /// <summary>
    /// Writes "|", then passes each element child of the document root matching local name 543 and
    /// namespace name 544 to ey, then writes "||". The root has at most one element child, the
    /// document element, so ey runs at most once. When that element's name does not match, ey never
    /// runs and this method writes only "|" and "||", which is "|||".
    /// </summary>
    private static void ej(XmlQueryRuntime runtime, XPathNavigator context) {
        XmlQueryOutput output = runtime.Output;
        output.WriteString("|");
        ElementContentIterator children = default(ElementContentIterator);
        XPathNavigator root = SyncToNavigator(null, context);
        // MoveToRoot makes the search start at the document root whatever node context is on, so
        // the result does not depend on where ej is called from.
        root.MoveToRoot();
        // The default struct must be set up with Create before MoveNext is called; the two
        // atomized names are the local name and the namespace name to match.
        children.Create(root, runtime.GetAtomizedName(543), runtime.GetAtomizedName(544));
        while (children.MoveNext()) {
            ey(runtime, children.Current);
        }
        // The closing "||" is written after all ey calls, so anything ey writes lies between the
        // two markers.
        output.WriteString("||");
    }

    /// <summary>
    /// Handles seventeen attributes of context and then seven groups of child elements. Attributes
    /// go to b or c in the listed order, one call per attribute whether present or not. The child
    /// groups follow, and each group visits every matching child before the next group starts.
    /// Children therefore reach ey grouped by name, not in their mixed document order.
    /// </summary>
    private static void ek(XmlQueryRuntime runtime, XPathNavigator context) {
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(34), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(224), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(120), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(229), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(545), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(546), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(547), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(294), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(548), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(399), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(549), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(295), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(550), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(551), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(552), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(553), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(554), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
        {
            // Each group builds a new iterator over context's children; all seven groups match
            // namespace name 544, the one ej also uses. For children named 556, 555, 556 in that
            // order, ey sees the 555 child first and then both 556 children.
            ElementContentIterator children = default(ElementContentIterator);
            children.Create(context, runtime.GetAtomizedName(555), runtime.GetAtomizedName(544));
            while (children.MoveNext()) {
                // children.Current is only valid until the next MoveNext, so ey receives it within
                // the loop body.
                ey(runtime, children.Current);
            }
        }
        {
            ElementContentIterator children = default(ElementContentIterator);
            children.Create(context, runtime.GetAtomizedName(556), runtime.GetAtomizedName(544));
            while (children.MoveNext()) {
                ey(runtime, children.Current);
            }
        }
        {
            ElementContentIterator children = default(ElementContentIterator);
            children.Create(context, runtime.GetAtomizedName(43), runtime.GetAtomizedName(544));
            while (children.MoveNext()) {
                ey(runtime, children.Current);
            }
        }
        {
            ElementContentIterator children = default(ElementContentIterator);
            children.Create(context, runtime.GetAtomizedName(45), runtime.GetAtomizedName(544));
            while (children.MoveNext()) {
                ey(runtime, children.Current);
            }
        }
        {
            ElementContentIterator children = default(ElementContentIterator);
            children.Create(context, runtime.GetAtomizedName(136), runtime.GetAtomizedName(544));
            while (children.MoveNext()) {
                ey(runtime, children.Current);
            }
        }
        {
            ElementContentIterator children = default(ElementContentIterator);
            children.Create(context, runtime.GetAtomizedName(557), runtime.GetAtomizedName(544));
            while (children.MoveNext()) {
                ey(runtime, children.Current);
            }
        }
        {
            // Last group: a child whose name matches none of the seven groups is never passed to
            // ey.
            ElementContentIterator children = default(ElementContentIterator);
            children.Create(context, runtime.GetAtomizedName(558), runtime.GetAtomizedName(544));
            while (children.MoveNext()) {
                ey(runtime, children.Current);
            }
        }
    }

    /// <summary>
    /// Passes attributes 559, 560 and 114 of context to b in that order, one call each, with an
    /// empty sequence for any missing attribute.
    /// </summary>
    private static void el(XmlQueryRuntime runtime, XPathNavigator context) {
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(559), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(560), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(114), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
    }

    /// <summary>
    /// Passes attribute 561 of context to b. Then, for each child element named 562, it passes that
    /// child's attribute 563 to b. A child lacking 563 still gives one b call, with an empty
    /// sequence, so b is called once plus once per matching child.
    /// </summary>
    private static void em(XmlQueryRuntime runtime, XPathNavigator context) {
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(561), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        ElementContentIterator children = default(ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(562), runtime.GetAtomizedName(544));
        // childNodes and childAttribute start null and are handed back to CreateOrReuse and
        // SyncToNavigator on each pass, so the loop works with the objects from the previous pass
        // instead of starting from null each time.
        XmlQueryNodeSequence childNodes = null;
        XPathNavigator childAttribute = null;
        while (children.MoveNext()) {
            // Given the previous sequence, CreateOrReuse clears it. A child without attribute 563
            // therefore yields an empty sequence rather than the last child's value.
            childNodes = XmlQueryNodeSequence.CreateOrReuse(childNodes);
            // The navigator is resynced to the current child before moving, because on the
            // previous pass it may have been left on that child's attribute.
            childAttribute = SyncToNavigator(childAttribute, children.Current);
            if (childAttribute.MoveToAttribute(runtime.GetAtomizedName(563), runtime.GetAtomizedName(1))) {
                childNodes.AddClone(childAttribute);
            }
            // The same sequence is cleared and refilled on the next pass, so it holds this child's
            // value only for this call to b.
            b(runtime, childNodes);
        }
    }

    /// <summary>
    /// Reads attributes 300 and 175 first, the same two that open eo, then 564 to b and 565 to c.
    /// Each gets one call, with an empty sequence when the attribute is missing.
    /// </summary>
    private static void en(XmlQueryRuntime runtime, XPathNavigator context) {
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(300), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(175), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(564), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(565), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
    }

    /// <summary>
    /// Reads seven attributes. 300, 175 and 566 go to b, then 253 and 252 go to c (253 before 252),
    /// then 567 and 568 go to b. Each gets one call whether present or not.
    /// </summary>
    private static void eo(XmlQueryRuntime runtime, XPathNavigator context) {
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(300), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(175), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(566), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(253), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(252), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            c(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(567), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
        {
            XmlQueryNodeSequence nodes = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator attribute = SyncToNavigator(null, context);
            if (attribute.MoveToAttribute(runtime.GetAtomizedName(568), runtime.GetAtomizedName(1))) {
                nodes.AddClone(attribute);
            }
            b(runtime, nodes);
        }
    }

    /// <summary>
    /// Passes every child element of context with local name 86 and namespace name 544 to ey in
    /// document order. With no such child, ey is never called and the method has no effect.
    /// </summary>
    private static void ep(XmlQueryRuntime runtime, XPathNavigator context) {
        ElementContentIterator children = default(ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(86), runtime.GetAtomizedName(544));
        while (children.MoveNext()) {
            ey(runtime, children.Current);
        }
    }
}
