/*
 * Sends each node of an XML tree, while a compiled XSLT query runs, to the handler chosen for its
 * kind and qualified name. Element names are compared as pairs of atomized-name indices: one for
 * the local name and one for the namespace. The root and every listed element go to a dedicated
 * handler. Other elements have their children dispatched recursively in document order. Attribute,
 * text and whitespace nodes have their string value written to the runtime output, and other node
 * kinds write nothing. ex handles one listed element by walking two fixed child paths and passing
 * single-attribute sequences built by SelectAttributeNodes to b and c in a fixed order; every
 * method shares only the XmlQueryRuntime it is given.
 */
using System.Xml.Xsl;
using System.Xml.Xsl.Runtime;
using System.Xml.XPath;

public static partial class eldevan {
    #pragma warning disable 1591

    /// <summary>
    /// Builds a sequence holding zero or one node: the attribute of node whose local name is
    /// atomized name localNameIndex and whose namespace is atomized name 1. Every lookup made
    /// through this helper uses that same namespace index. When the attribute is missing, the
    /// result is an empty sequence, never null, so callers can pass it on without checking.
    /// </summary>
    private static XmlQueryNodeSequence SelectAttributeNodes(XmlQueryRuntime runtime, XPathNavigator node, int localNameIndex) {
        // Passing null gives CreateOrReuse nothing to reuse, so a new sequence is created. Each
        // call therefore returns its own result, and a later lookup cannot overwrite one already
        // handed to b or c.
        XmlQueryNodeSequence sequence = XmlQueryNodeSequence.CreateOrReuse(null);
        // MoveToAttribute moves the navigator it is called on. Working on a clone leaves node
        // where it was, which matters because node is often the Current of an iterator that the
        // caller is still advancing.
        XPathNavigator navigator = node.Clone();
        // MoveToAttribute returns false and leaves navigator unmoved when there is no match, so
        // nothing is added. On success, AddClone stores a copy, so later moves of this local
        // navigator cannot change the stored node.
        if (navigator.MoveToAttribute(runtime.GetAtomizedName(localNameIndex), runtime.GetAtomizedName(1)))
            sequence.AddClone(navigator);
        // A missing attribute returns an empty sequence here. ex passes it on unchanged, so b or c
        // are still called, with nothing in the sequence.
        return sequence;
    }

    /// <summary>
    /// Handler for the element that ey maps to case 143. It makes calls in a strict order. First
    /// come the grandchildren reached through children 573 and then 574, in document order. Next
    /// comes node's own attribute 105. Then come the grandchildren reached through children 308 and
    /// then 298. Last comes node's attribute 585. All child names here are matched in namespace
    /// 544.
    /// </summary>
    private static void ex(XmlQueryRuntime runtime, XPathNavigator node) {
        // ElementContentIterator is a struct. It is zero-initialised and then set up by Create,
        // which must run before the first MoveNext. Each nesting level has its own iterator,
        // because calling Create again on the outer one would restart it.
        ElementContentIterator it1_1 = default(ElementContentIterator);
        // Only element children with local name 573 in namespace 544 are visited. Text, comments
        // and elements with any other name are skipped.
        it1_1.Create(node, runtime.GetAtomizedName(573), runtime.GetAtomizedName(544));
        // If node has no matching child, MoveNext is false at once, and this whole first walk
        // makes no calls.
        while (it1_1.MoveNext()) {
            // A fresh inner iterator is created for each outer match, so the grandchild walk
            // restarts for every child element 573.
            ElementContentIterator it2_1 = default(ElementContentIterator);
            // The inner walk starts from the current child, so grandchildren come out grouped
            // under their parent. For example, child A with grandchildren A1 and A2, followed by
            // child B with B1, gives the order A1, A2, B1.
            it2_1.Create(it1_1.Current, runtime.GetAtomizedName(574), runtime.GetAtomizedName(544));
            while (it2_1.MoveNext()) {
                // b is called twice for each grandchild, for attribute 309 and then attribute 12,
                // whether or not either exists. A grandchild carrying only attribute 12 leads to b
                // with an empty sequence, then b with one node.
                b(runtime, SelectAttributeNodes(runtime, it2_1.Current, 309));
                // Attribute 12 is read from the same grandchild as the call above, so the two
                // calls stay paired per grandchild.
                b(runtime, SelectAttributeNodes(runtime, it2_1.Current, 12));
            }
        }
        // This runs only after the whole first walk is done. It reads an attribute of node itself,
        // not of a descendant, so its call always follows every call made for the first path.
        c(runtime, SelectAttributeNodes(runtime, node, 105));
        // A new iterator is used for the second path, so the finished first walk leaves no state
        // behind here.
        ElementContentIterator it3_1 = default(ElementContentIterator);
        // Second path: children named 308 in namespace 544.
        it3_1.Create(node, runtime.GetAtomizedName(308), runtime.GetAtomizedName(544));
        // As in the first walk, no matching child means the loop body and all five lookups are
        // skipped.
        while (it3_1.MoveNext()) {
            ElementContentIterator it4_1 = default(ElementContentIterator);
            // Grandchildren named 298 under each child 308 are visited, grouped by parent in
            // document order.
            it4_1.Create(it3_1.Current, runtime.GetAtomizedName(298), runtime.GetAtomizedName(544));
            while (it4_1.MoveNext()) {
                // Each grandchild gets five lookups in a fixed order: 571, 309 and 572 go to b,
                // then 310 and 12 go to c. Attributes 309 and 12 are read here too, but from
                // elements on this path, and this time 12 goes to c rather than b.
                b(runtime, SelectAttributeNodes(runtime, it4_1.Current, 571));
                b(runtime, SelectAttributeNodes(runtime, it4_1.Current, 309));
                b(runtime, SelectAttributeNodes(runtime, it4_1.Current, 572));
                c(runtime, SelectAttributeNodes(runtime, it4_1.Current, 310));
                c(runtime, SelectAttributeNodes(runtime, it4_1.Current, 12));
            }
        }
        // This final lookup again reads from node itself, so it comes after every call made for
        // the second path.
        c(runtime, SelectAttributeNodes(runtime, node, 585));
    }
    /// <summary>
    /// Chooses what to do with one node. An element whose local name and namespace match a listed
    /// pair goes to that pair's handler. The root goes to its own handler. Anything else falls to
    /// the default branch, which either recurses into the children or writes the node's text.
    /// </summary>
    private static void ey(XmlQueryRuntime runtime, XPathNavigator node) {
        // The output writer is fetched once. Only the default branch uses it, to write the string
        // values of text-like nodes.
        XmlQueryOutput o = runtime.Output;
        // The tests run from top to bottom and stop at the first match, so every node gets exactly
        // one case number. The same local name in different namespaces gives different cases: name
        // 136 in namespace 544 gives 135, in 312 gives 84, in 296 gives 79, and in 137 gives 33.
        // An element matching no pair, or any node kind other than Element or Root, gives -1 and
        // falls to default.
        switch ((node.NodeType == XPathNodeType.Element) ? (
            runtime.IsQNameEqual(node, 557, 544) ? 143 :
            runtime.IsQNameEqual(node, 558, 544) ? 142 :
            runtime.IsQNameEqual(node, 578, 544) ? 141 :
            runtime.IsQNameEqual(node, 577, 544) ? 140 :
            runtime.IsQNameEqual(node, 576, 544) ? 139 :
            runtime.IsQNameEqual(node, 196, 544) ? 138 :
            runtime.IsQNameEqual(node, 575, 544) ? 137 :
            runtime.IsQNameEqual(node, 86, 544) ? 136 :
            runtime.IsQNameEqual(node, 136, 544) ? 135 :
            runtime.IsQNameEqual(node, 45, 544) ? 134 :
            runtime.IsQNameEqual(node, 43, 544) ? 133 :
            runtime.IsQNameEqual(node, 556, 544) ? 132 :
            runtime.IsQNameEqual(node, 555, 544) ? 131 :
            runtime.IsQNameEqual(node, 543, 544) ? 130 :
            runtime.IsQNameEqual(node, 537, 487) ? 129 :
            runtime.IsQNameEqual(node, 536, 487) ? 128 :
            runtime.IsQNameEqual(node, 535, 487) ? 127 :
            runtime.IsQNameEqual(node, 534, 487) ? 126 :
            runtime.IsQNameEqual(node, 515, 487) ? 125 :
            runtime.IsQNameEqual(node, 514, 487) ? 124 :
            runtime.IsQNameEqual(node, 488, 487) ? 123 :
            runtime.IsQNameEqual(node, 486, 487) ? 122 :
            runtime.IsQNameEqual(node, 586, 487) ? 121 :
            runtime.IsQNameEqual(node, 484, 366) ? 120 :
            runtime.IsQNameEqual(node, 477, 366) ? 119 :
            runtime.IsQNameEqual(node, 367, 366) ? 118 :
            runtime.IsQNameEqual(node, 468, 366) ? 117 :
            runtime.IsQNameEqual(node, 467, 366) ? 116 :
            runtime.IsQNameEqual(node, 387, 366) ? 115 :
            runtime.IsQNameEqual(node, 386, 366) ? 114 :
            runtime.IsQNameEqual(node, 385, 366) ? 113 :
            runtime.IsQNameEqual(node, 432, 366) ? 112 :
            runtime.IsQNameEqual(node, 421, 366) ? 111 :
            runtime.IsQNameEqual(node, 420, 366) ? 110 :
            runtime.IsQNameEqual(node, 419, 366) ? 109 :
            runtime.IsQNameEqual(node, 384, 366) ? 108 :
            runtime.IsQNameEqual(node, 404, 366) ? 107 :
            runtime.IsQNameEqual(node, 403, 366) ? 106 :
            runtime.IsQNameEqual(node, 402, 366) ? 105 :
            runtime.IsQNameEqual(node, 401, 366) ? 104 :
            runtime.IsQNameEqual(node, 254, 366) ? 103 :
            runtime.IsQNameEqual(node, 250, 366) ? 102 :
            runtime.IsQNameEqual(node, 368, 366) ? 101 :
            runtime.IsQNameEqual(node, 365, 366) ? 100 :
            runtime.IsQNameEqual(node, 587, 366) ? 99 :
            runtime.IsQNameEqual(node, 330, 359) ? 98 :
            runtime.IsQNameEqual(node, 588, 359) ? 97 :
            runtime.IsQNameEqual(node, 356, 327) ? 96 :
            runtime.IsQNameEqual(node, 354, 327) ? 95 :
            runtime.IsQNameEqual(node, 332, 327) ? 94 :
            runtime.IsQNameEqual(node, 351, 327) ? 93 :
            runtime.IsQNameEqual(node, 349, 327) ? 92 :
            runtime.IsQNameEqual(node, 331, 327) ? 91 :
            runtime.IsQNameEqual(node, 330, 327) ? 90 :
            runtime.IsQNameEqual(node, 326, 327) ? 89 :
            runtime.IsQNameEqual(node, 589, 327) ? 88 :
            runtime.IsQNameEqual(node, 321, 312) ? 87 :
            runtime.IsQNameEqual(node, 320, 312) ? 86 :
            runtime.IsQNameEqual(node, 313, 312) ? 85 :
            runtime.IsQNameEqual(node, 136, 312) ? 84 :
            runtime.IsQNameEqual(node, 590, 312) ? 83 :
            runtime.IsQNameEqual(node, 298, 296) ? 82 :
            runtime.IsQNameEqual(node, 297, 296) ? 81 :
            runtime.IsQNameEqual(node, 308, 296) ? 80 :
            runtime.IsQNameEqual(node, 136, 296) ? 79 :
            runtime.IsQNameEqual(node, 591, 296) ? 78 :
            runtime.IsQNameEqual(node, 592, 282) ? 77 :
            runtime.IsQNameEqual(node, 196, 279) ? 76 :
            runtime.IsQNameEqual(node, 593, 279) ? 75 :
            runtime.IsQNameEqual(node, 594, 595) ? 74 :
            runtime.IsQNameEqual(node, 273, 270) ? 73 :
            runtime.IsQNameEqual(node, 269, 270) ? 72 :
            runtime.IsQNameEqual(node, 596, 270) ? 71 :
            runtime.IsQNameEqual(node, 263, 247) ? 70 :
            runtime.IsQNameEqual(node, 254, 247) ? 69 :
            runtime.IsQNameEqual(node, 251, 247) ? 68 :
            runtime.IsQNameEqual(node, 250, 247) ? 67 :
            runtime.IsQNameEqual(node, 249, 247) ? 66 :
            runtime.IsQNameEqual(node, 45, 247) ? 65 :
            runtime.IsQNameEqual(node, 248, 247) ? 64 :
            runtime.IsQNameEqual(node, 43, 247) ? 63 :
            runtime.IsQNameEqual(node, 597, 247) ? 62 :
            runtime.IsQNameEqual(node, 598, 599) ? 61 :
            runtime.IsQNameEqual(node, 196, 227) ? 60 :
            runtime.IsQNameEqual(node, 226, 227) ? 59 :
            runtime.IsQNameEqual(node, 600, 227) ? 58 :
            runtime.IsQNameEqual(node, 209, 204) ? 57 :
            runtime.IsQNameEqual(node, 208, 204) ? 56 :
            runtime.IsQNameEqual(node, 207, 204) ? 55 :
            runtime.IsQNameEqual(node, 205, 204) ? 54 :
            runtime.IsQNameEqual(node, 203, 204) ? 53 :
            runtime.IsQNameEqual(node, 601, 204) ? 52 :
            runtime.IsQNameEqual(node, 200, 201) ? 51 :
            runtime.IsQNameEqual(node, 602, 201) ? 50 :
            runtime.IsQNameEqual(node, 196, 185) ? 49 :
            runtime.IsQNameEqual(node, 184, 185) ? 48 :
            runtime.IsQNameEqual(node, 183, 146) ? 47 :
            runtime.IsQNameEqual(node, 182, 146) ? 46 :
            runtime.IsQNameEqual(node, 181, 146) ? 45 :
            runtime.IsQNameEqual(node, 150, 146) ? 44 :
            runtime.IsQNameEqual(node, 179, 146) ? 43 :
            runtime.IsQNameEqual(node, 174, 146) ? 42 :
            runtime.IsQNameEqual(node, 173, 146) ? 41 :
            runtime.IsQNameEqual(node, 149, 146) ? 40 :
            runtime.IsQNameEqual(node, 148, 146) ? 39 :
            runtime.IsQNameEqual(node, 147, 146) ? 38 :
            runtime.IsQNameEqual(node, 151, 146) ? 37 :
            runtime.IsQNameEqual(node, 145, 146) ? 36 :
            runtime.IsQNameEqual(node, 603, 146) ? 35 :
            runtime.IsQNameEqual(node, 86, 137) ? 34 :
            runtime.IsQNameEqual(node, 136, 137) ? 33 :
            runtime.IsQNameEqual(node, 604, 137) ? 32 :
            runtime.IsQNameEqual(node, 131, 129) ? 31 :
            runtime.IsQNameEqual(node, 128, 129) ? 30 :
            runtime.IsQNameEqual(node, 605, 129) ? 29 :
            runtime.IsQNameEqual(node, 606, 607) ? 28 :
            runtime.IsQNameEqual(node, 608, 609) ? 27 :
            runtime.IsQNameEqual(node, 116, 44) ? 26 :
            runtime.IsQNameEqual(node, 49, 44) ? 25 :
            runtime.IsQNameEqual(node, 111, 44) ? 24 :
            runtime.IsQNameEqual(node, 110, 44) ? 23 :
            runtime.IsQNameEqual(node, 108, 44) ? 22 :
            runtime.IsQNameEqual(node, 48, 44) ? 21 :
            runtime.IsQNameEqual(node, 106, 44) ? 20 :
            runtime.IsQNameEqual(node, 47, 44) ? 19 :
            runtime.IsQNameEqual(node, 83, 44) ? 18 :
            runtime.IsQNameEqual(node, 82, 44) ? 17 :
            runtime.IsQNameEqual(node, 90, 44) ? 16 :
            runtime.IsQNameEqual(node, 89, 44) ? 15 :
            runtime.IsQNameEqual(node, 81, 44) ? 14 :
            runtime.IsQNameEqual(node, 46, 44) ? 13 :
            runtime.IsQNameEqual(node, 73, 44) ? 12 :
            runtime.IsQNameEqual(node, 45, 44) ? 11 :
            runtime.IsQNameEqual(node, 53, 44) ? 10 :
            runtime.IsQNameEqual(node, 43, 44) ? 9 :
            runtime.IsQNameEqual(node, 610, 44) ? 8 :
            runtime.IsQNameEqual(node, 26, 27) ? 7 :
            runtime.IsQNameEqual(node, 611, 27) ? 6 :
            runtime.IsQNameEqual(node, 612, 613) ? 5 :
            runtime.IsQNameEqual(node, 16, 17) ? 4 :
            runtime.IsQNameEqual(node, 614, 17) ? 3 :
            runtime.IsQNameEqual(node, 615, 9) ? 2 :
            runtime.IsQNameEqual(node, 616, 617) ? 1 :
            runtime.IsQNameEqual(node, 618, 619) ? 0 : -1) : ((node.NodeType == XPathNodeType.Root) ? 145 : -1)) {
            // Each case calls one handler and returns at once, so ey never walks the children of a
            // matched element or of the root itself; any further walking is up to that handler.
            // This case is reached by element 618 in namespace 619, the last test in the chain.
            case 0 :
                {
                    e(runtime, node);
                    return;
                }
            case 1 :
                {
                    f(runtime, node);
                    return;
                }
            case 2 :
                {
                    g(runtime, node);
                    return;
                }
            case 3 :
                {
                    h(runtime, node);
                    return;
                }
            case 4 :
                {
                    i(runtime, node);
                    return;
                }
            case 5 :
                {
                    j(runtime, node);
                    return;
                }
            case 6 :
                {
                    k(runtime, node);
                    return;
                }
            case 7 :
                {
                    l(runtime, node);
                    return;
                }
            case 8 :
                {
                    m(runtime, node);
                    return;
                }
            case 9 :
                {
                    n(runtime, node);
                    return;
                }
            case 10 :
                {
                    // The call is qualified as eldevan.o because inside ey the local variable o,
                    // an XmlQueryOutput, hides the method of the same name. An unqualified
                    // o(runtime, node) would resolve to that variable and would not compile.
                    eldevan.o(runtime, node);
                    return;
                }
            case 11 :
                {
                    p(runtime, node);
                    return;
                }
            case 12 :
                {
                    q(runtime, node);
                    return;
                }
            case 13 :
                {
                    r(runtime, node);
                    return;
                }
            case 14 :
                {
                    t(runtime, node);
                    return;
                }
            case 15 :
                {
                    u(runtime, node);
                    return;
                }
            case 16 :
                {
                    v(runtime, node);
                    return;
                }
            case 17 :
                {
                    w(runtime, node);
                    return;
                }
            case 18 :
                {
                    x(runtime, node);
                    return;
                }
            case 19 :
                {
                    y(runtime, node);
                    return;
                }
            case 20 :
                {
                    z(runtime, node);
                    return;
                }
            case 21 :
                {
                    aa(runtime, node);
                    return;
                }
            case 22 :
                {
                    ab(runtime, node);
                    return;
                }
            case 23 :
                {
                    ac(runtime, node);
                    return;
                }
            case 24 :
                {
                    ad(runtime, node);
                    return;
                }
            case 25 :
                {
                    ae(runtime, node);
                    return;
                }
            case 26 :
                {
                    af(runtime, node);
                    return;
                }
            case 27 :
                {
                    ag(runtime, node);
                    return;
                }
            case 28 :
                {
                    ah(runtime, node);
                    return;
                }
            case 29 :
                {
                    ai(runtime, node);
                    return;
                }
            case 30 :
                {
                    aj(runtime, node);
                    return;
                }
            case 31 :
                {
                    ak(runtime, node);
                    return;
                }
            case 32 :
                {
                    al(runtime, node);
                    return;
                }
            case 33 :
                {
                    am(runtime, node);
                    return;
                }
            case 34 :
                {
                    an(runtime, node);
                    return;
                }
            case 35 :
                {
                    ao(runtime, node);
                    return;
                }
            case 36 :
                {
                    ap(runtime, node);
                    return;
                }
            case 37 :
                {
                    aq(runtime, node);
                    return;
                }
            case 38 :
                {
                    ar(runtime, node);
                    return;
                }
            case 39 :
                {
                    at(runtime, node);
                    return;
                }
            case 40 :
                {
                    au(runtime, node);
                    return;
                }
            case 41 :
                {
                    av(runtime, node);
                    return;
                }
            case 42 :
                {
                    aw(runtime, node);
                    return;
                }
            case 43 :
                {
                    ax(runtime, node);
                    return;
                }
            case 44 :
                {
                    ay(runtime, node);
                    return;
                }
            case 45 :
                {
                    az(runtime, node);
                    return;
                }
            case 46 :
                {
                    ba(runtime, node);
                    return;
                }
            case 47 :
                {
                    bb(runtime, node);
                    return;
                }
            case 48 :
                {
                    bd(runtime, node);
                    return;
                }
            case 49 :
                {
                    be(runtime, node);
                    return;
                }
            case 50 :
                {
                    bf(runtime, node);
                    return;
                }
            case 51 :
                {
                    bg(runtime, node);
                    return;
                }
            case 52 :
                {
                    bh(runtime, node);
                    return;
                }
            case 53 :
                {
                    bi(runtime, node);
                    return;
                }
            case 54 :
                {
                    bj(runtime, node);
                    return;
                }
            case 55 :
                {
                    bk(runtime, node);
                    return;
                }
            case 56 :
                {
                    bl(runtime, node);
                    return;
                }
            case 57 :
                {
                    bm(runtime, node);
                    return;
                }
            case 58 :
                {
                    bn(runtime, node);
                    return;
                }
            case 59 :
                {
                    bo(runtime, node);
                    return;
                }
            case 60 :
                {
                    bp(runtime, node);
                    return;
                }
            case 61 :
                {
                    // Reached only by element 598 in namespace 599. No other pair in the chain
                    // uses that namespace index.
                    bq(runtime, node);
                    return;
                }
            case 62 :
                {
                    br(runtime, node);
                    return;
                }
            case 63 :
                {
                    bs(runtime, node);
                    return;
                }
            case 64 :
                {
                    bt(runtime, node);
                    return;
                }
            case 65 :
                {
                    bu(runtime, node);
                    return;
                }
            case 66 :
                {
                    bv(runtime, node);
                    return;
                }
            case 67 :
                {
                    bw(runtime, node);
                    return;
                }
            case 68 :
                {
                    bx(runtime, node);
                    return;
                }
            case 69 :
                {
                    bz(runtime, node);
                    return;
                }
            case 70 :
                {
                    ca(runtime, node);
                    return;
                }
            case 71 :
                {
                    cb(runtime, node);
                    return;
                }
            case 72 :
                {
                    cc(runtime, node);
                    return;
                }
            case 73 :
                {
                    cd(runtime, node);
                    return;
                }
            case 74 :
                {
                    ce(runtime, node);
                    return;
                }
            case 75 :
                {
                    cf(runtime, node);
                    return;
                }
            case 76 :
                {
                    cg(runtime, node);
                    return;
                }
            case 77 :
                {
                    ch(runtime, node);
                    return;
                }
            case 78 :
                {
                    ci(runtime, node);
                    return;
                }
            case 79 :
                {
                    cj(runtime, node);
                    return;
                }
            case 80 :
                {
                    ck(runtime, node);
                    return;
                }
            case 81 :
                {
                    cl(runtime, node);
                    return;
                }
            case 82 :
                {
                    cm(runtime, node);
                    return;
                }
            case 83 :
                {
                    cn(runtime, node);
                    return;
                }
            case 84 :
                {
                    co(runtime, node);
                    return;
                }
            case 85 :
                {
                    cp(runtime, node);
                    return;
                }
            case 86 :
                {
                    cq(runtime, node);
                    return;
                }
            case 87 :
                {
                    cr(runtime, node);
                    return;
                }
            case 88 :
                {
                    cs(runtime, node);
                    return;
                }
            case 89 :
                {
                    ct(runtime, node);
                    return;
                }
            case 90 :
                {
                    // Name 330 in namespace 327 comes here. The same local name in namespace 359
                    // is tested earlier and goes to case 98, so the two elements never share a
                    // handler.
                    cu(runtime, node);
                    return;
                }
            case 91 :
                {
                    cv(runtime, node);
                    return;
                }
            case 92 :
                {
                    cw(runtime, node);
                    return;
                }
            case 93 :
                {
                    cx(runtime, node);
                    return;
                }
            case 94 :
                {
                    cy(runtime, node);
                    return;
                }
            case 95 :
                {
                    cz(runtime, node);
                    return;
                }
            case 96 :
                {
                    da(runtime, node);
                    return;
                }
            case 97 :
                {
                    db(runtime, node);
                    return;
                }
            case 98 :
                {
                    dc(runtime, node);
                    return;
                }
            case 99 :
                {
                    dd(runtime, node);
                    return;
                }
            case 100 :
                {
                    de(runtime, node);
                    return;
                }
            case 101 :
                {
                    df(runtime, node);
                    return;
                }
            case 102 :
                {
                    dg(runtime, node);
                    return;
                }
            case 103 :
                {
                    dh(runtime, node);
                    return;
                }
            case 104 :
                {
                    di(runtime, node);
                    return;
                }
            case 105 :
                {
                    dj(runtime, node);
                    return;
                }
            case 106 :
                {
                    dk(runtime, node);
                    return;
                }
            case 107 :
                {
                    dl(runtime, node);
                    return;
                }
            case 108 :
                {
                    dm(runtime, node);
                    return;
                }
            case 109 :
                {
                    dn(runtime, node);
                    return;
                }
            case 110 :
                {
                    dp(runtime, node);
                    return;
                }
            case 111 :
                {
                    dq(runtime, node);
                    return;
                }
            case 112 :
                {
                    dr(runtime, node);
                    return;
                }
            case 113 :
                {
                    ds(runtime, node);
                    return;
                }
            case 114 :
                {
                    dt(runtime, node);
                    return;
                }
            case 115 :
                {
                    du(runtime, node);
                    return;
                }
            case 116 :
                {
                    dv(runtime, node);
                    return;
                }
            case 117 :
                {
                    dw(runtime, node);
                    return;
                }
            case 118 :
                {
                    dx(runtime, node);
                    return;
                }
            case 119 :
                {
                    dy(runtime, node);
                    return;
                }
            case 120 :
                {
                    dz(runtime, node);
                    return;
                }
            case 121 :
                {
                    ea(runtime, node);
                    return;
                }
            case 122 :
                {
                    eb(runtime, node);
                    return;
                }
            case 123 :
                {
                    ec(runtime, node);
                    return;
                }
            case 124 :
                {
                    ed(runtime, node);
                    return;
                }
            case 125 :
                {
                    ee(runtime, node);
                    return;
                }
            case 126 :
                {
                    ef(runtime, node);
                    return;
                }
            case 127 :
                {
                    eg(runtime, node);
                    return;
                }
            case 128 :
                {
                    eh(runtime, node);
                    return;
                }
            case 129 :
                {
                    ei(runtime, node);
                    return;
                }
            case 130 :
                {
                    ek(runtime, node);
                    return;
                }
            case 131 :
                {
                    el(runtime, node);
                    return;
                }
            case 132 :
                {
                    em(runtime, node);
                    return;
                }
            case 133 :
                {
                    en(runtime, node);
                    return;
                }
            case 134 :
                {
                    eo(runtime, node);
                    return;
                }
            case 135 :
                {
                    ep(runtime, node);
                    return;
                }
            case 136 :
                {
                    eq(runtime, node);
                    return;
                }
            case 137 :
                {
                    er(runtime, node);
                    return;
                }
            case 138 :
                {
                    es(runtime, node);
                    return;
                }
            case 139 :
                {
                    et(runtime, node);
                    return;
                }
            case 140 :
                {
                    eu(runtime, node);
                    return;
                }
            case 141 :
                {
                    ev(runtime, node);
                    return;
                }
            case 142 :
                {
                    ew(runtime, node);
                    return;
                }
            case 143 :
                {
                    // Element 557 in namespace 544 is the first test in the chain and leads to ex,
                    // the handler defined above.
                    ex(runtime, node);
                    return;
                }
            case 144 :
                {
                    bc(runtime, node);
                    return;
                }
            case 145 :
                {
                    // The root is recognised by its node type, not by name. Every document node
                    // therefore lands here and never reaches the default branch below.
                    ej(runtime, node);
                    return;
                }
            default :
                {
                    // 508 sets bits 2 to 8, which covers every XPathNodeType after Element. For
                    // Element (1), 1<<1 is 2 and 2 & 508 is 0, so it goes to case 0. For Text (4),
                    // 1<<4 is 16 and 16 & 508 is 16, so it goes to default. Root is already taken
                    // by case 145, so only elements not in the list reach case 0.
                    switch ((1 << (int)node.NodeType) & 508) {
                        case 0 : { // Root or Element: process the children
                            // ContentIterator walks the child nodes of node in document order
                            // (elements, text, comments, processing instructions), not its
                            // attributes. Each child goes back through ey, so an unlisted element
                            // passes its children through: listed descendants still reach their
                            // handlers and text below it is still written. Recursion depth grows
                            // with how deeply unlisted elements are nested.
                            ContentIterator it = default(ContentIterator);
                            it.Create(node);
                            while (it.MoveNext()) ey(runtime, it.Current);
                            // Leaves the inner switch. The return below then ends ey, so nothing
                            // else is written for this element.
                            break;
                        }
                        // This branch is reached by Attribute, Namespace, Text,
                        // SignificantWhitespace, Whitespace, ProcessingInstruction and Comment
                        // nodes.
                        default :
                            // 395 sets bits 0, 1, 3, 7 and 8: Root, Element, Namespace,
                            // ProcessingInstruction and Comment. A zero result means Attribute,
                            // Text, SignificantWhitespace or Whitespace, and those write their
                            // value. Whitespace (6) gives 64 & 395 = 0, so it is written. Comment
                            // (8) gives 256 & 395 = 256, so nothing is written.
                            if (((1 << (int)node.NodeType) & 395) == 0)
                            o.WriteString(node.Value);
                            // Namespace, comment and processing-instruction nodes fall through to
                            // this point having written nothing.
                            break;
                    }
                    // Every path through default ends here, just as every named case returns
                    // straight after its handler.
                    return;
                }
        }
    }
}
