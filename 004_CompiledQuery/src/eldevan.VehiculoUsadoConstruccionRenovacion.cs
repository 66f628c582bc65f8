public static partial class eldevan {
    
    /// <summary>
    /// For the context element i, bd reads ten attributes one at a time, puts each into its own
    /// node sequence, and hands each sequence to b or c in a fixed order. It then walks the child
    /// elements of i that match one qualified name and passes each one to ey. All the attribute
    /// calls for i finish before any child is visited.
    /// </summary>
    private static void bd(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator i) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
        {
            // Each braced block keeps the runtime in a local and builds its sequence from nothing.
            // Because the braces scope the locals, every block can reuse the names sequence, tail
            // and navigator without a clash.
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            // CreateOrReuse gets the default (null) value, so it returns a new empty sequence
            // instead of clearing an older one. Each b or c call therefore gets a sequence that no
            // other block touches.
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            // The attribute lookup below moves the navigator returned here, not i. Each block asks
            // for its own navigator, so every lookup starts again from the context element.
            navigator = SyncToNavigator(navigator, i);
            // MoveToAttribute takes a local name and a namespace URI, here entries 34 and 1 of the
            // runtime's atomized name table. Every attribute lookup in these methods uses entry 1
            // as the namespace. The call returns false when the attribute is absent. An element
            // can hold at most one attribute with a given qualified name, so the sequence ends up
            // with zero or one node.
            if (navigator.MoveToAttribute(s.GetAtomizedName(34), s.GetAtomizedName(1))) {
                // AddClone stores a copy of the navigator's position. The stored node stays on the
                // attribute even if this navigator object is moved or dropped later.
                tail.AddClone(navigator);
                tail = sequence;
            }
            // b is called whether or not the attribute was found. When the attribute is missing, b
            // gets an empty sequence, so any handling of that case lies with b.
            b(runtime, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime0 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            // Same pattern as the block above, with entry 186 as the local name. Blocks run in
            // source order, so reordering them changes the order in which b and c receive the
            // attributes.
            if (navigator.MoveToAttribute(s.GetAtomizedName(186), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime0, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime1 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(187), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime1, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime2 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(188), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime2, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime3 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(189), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime3, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime4 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(190), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime4, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime5 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(191), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime5, sequence);
        }
        {
            // The next three blocks (entries 192, 193 and 194) pass their sequences to c instead
            // of b. The callee for each attribute is fixed in code, so moving an attribute between
            // the two groups means changing the call, not the lookup.
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime6 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(192), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            c(runtime6, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime7 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(193), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            c(runtime7, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime8 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(194), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            c(runtime8, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime9 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(195), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            // The tenth block, entry 195, goes back to b. It runs after the three c calls, so the
            // calls to b are not contiguous.
            b(runtime9, sequence);
        }
        // ElementContentIterator is a struct. Create sets it up over the children of i and keeps
        // only element children whose local name and namespace match entries 196 and 185.
        System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children.Create(i, s.GetAtomizedName(196), s.GetAtomizedName(185));
        // MoveNext advances in document order and returns false once no matching child is left. If
        // no child matches, the body never runs and bd ends after the attribute blocks. Current is
        // the matching child and goes to ey with the same runtime: three matching children give
        // three ey calls, in document order.
        while (children.MoveNext()) {
            ey(s, children.Current);
        }
    }
    
    /// <summary>
    /// be handles three attributes of i and no child elements. Entries 197 and 139 go to b, then
    /// 198 goes to c. Each is built as a zero-or-one-node sequence in the same way as in bd.
    /// </summary>
    private static void be(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator i) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            // Entry 197 is be's first attribute. be never reads entry 34, which bd, bf and bh all
            // read first.
            if (navigator.MoveToAttribute(s.GetAtomizedName(197), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime0 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(139), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime0, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime1 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(198), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            // Unlike the two blocks before it, the sequence for entry 198 goes to c. c is still
            // called when the attribute is missing, and gets an empty sequence in that case.
            c(runtime1, sequence);
        }
    }
    
    /// <summary>
    /// bf has the same shape as bd on a smaller scale. Two attributes (entry 34, then 199) both go
    /// to b. One pass follows over the child elements that match entries 200 and 201, and each
    /// match is sent to ey.
    /// </summary>
    private static void bf(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator i) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            // This is the same attribute as the first lookup in bd and bh, so all three methods
            // hand the same name to b first.
            if (navigator.MoveToAttribute(s.GetAtomizedName(34), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime0 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(199), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime0, sequence);
        }
        System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        // The child filter here uses namespace entry 201, not the 185 used in bd. A child whose
        // local name matches entry 200 but whose namespace differs is not passed to ey.
        children.Create(i, s.GetAtomizedName(200), s.GetAtomizedName(201));
        while (children.MoveNext()) {
            ey(s, children.Current);
        }
    }
    
    /// <summary>
    /// bg reads nine attributes of i and has no child loop. The calls go to b once, then to c five
    /// times (entries 154 through 158), then to b three times (159, 160 and 162). The method
    /// computes nothing else from what it reads, so changes here usually mean changing which callee
    /// gets which entry, or the order of the blocks.
    /// </summary>
    private static void bg(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator i) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            // Entry 153 is the first lookup, and its sequence reaches b before any call to c.
            if (navigator.MoveToAttribute(s.GetAtomizedName(153), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime0 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(154), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            // This starts the group that goes to c. The five blocks are independent, so a missing
            // attribute in one does not skip the others; each c call simply gets an empty
            // sequence.
            c(runtime0, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime1 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(155), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            c(runtime1, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime2 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(156), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            c(runtime2, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime3 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(157), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            c(runtime3, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime4 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(158), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            c(runtime4, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime5 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(159), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            // The last three attributes go back to b. They run after all five c calls.
            b(runtime5, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime6 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(160), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime6, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime7 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(162), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            // The final block uses entry 162 for the local name. When b returns, bg ends without
            // visiting any children.
            b(runtime7, sequence);
        }
    }
    
    /// <summary>
    /// bh sends two attributes (entry 34, then 202) to b. It then makes two separate passes over
    /// the children of i, both in namespace entry 204, with local names 203 and 205. Because the
    /// passes run one after the other, ey sees every child of the first name before any child of
    /// the second. Children ordered X1, Y1, X2 (X matching 203, Y matching 205) reach ey as X1, X2,
    /// Y1.
    /// </summary>
    private static void bh(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator i) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(34), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime, sequence);
        }
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime0 = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(202), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime0, sequence);
        }
        // In this first pass, children that match neither name are never passed to ey by this
        // method.
        System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children.Create(i, s.GetAtomizedName(203), s.GetAtomizedName(204));
        while (children.MoveNext()) {
            ey(s, children.Current);
        }
        // The second iterator is a separate struct started afresh from i. It scans all children
        // again from the start instead of continuing where the first pass stopped.
        System.Xml.Xsl.Runtime.ElementContentIterator moreChildren = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        moreChildren.Create(i, s.GetAtomizedName(205), s.GetAtomizedName(204));
        while (moreChildren.MoveNext()) {
            ey(s, moreChildren.Current);
        }
    }
    
    /// <summary>
    /// bi sends one attribute (entry 206) to b. It then makes two child passes in namespace entry
    /// 204, with local names 207 and then 208, and sends each match to ey. As in bh, the grouping
    /// follows the names, not document order across the two passes.
    /// </summary>
    private static void bi(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator i) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(206), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime, sequence);
        }
        // A child matching 207 reaches ey only in this loop. An element has a single local name,
        // so no child is passed to ey twice across the two loops.
        System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children.Create(i, s.GetAtomizedName(207), s.GetAtomizedName(204));
        while (children.MoveNext()) {
            ey(s, children.Current);
        }
        // The second pass uses entry 208, which bj also uses for its second pass.
        System.Xml.Xsl.Runtime.ElementContentIterator moreChildren = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        moreChildren.Create(i, s.GetAtomizedName(208), s.GetAtomizedName(204));
        while (moreChildren.MoveNext()) {
            ey(s, moreChildren.Current);
        }
    }
    
    /// <summary>
    /// bj has the same structure as bi. It reads attribute 206 and ends with a pass over children
    /// named by entry 208. Only its first child pass differs: it uses local name 209 instead of
    /// 207.
    /// </summary>
    private static void bj(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator i) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
        {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime = s;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence tail = sequence;
            System.Xml.XPath.XPathNavigator navigator = default(System.Xml.XPath.XPathNavigator);
            navigator = SyncToNavigator(navigator, i);
            if (navigator.MoveToAttribute(s.GetAtomizedName(206), s.GetAtomizedName(1))) {
                tail.AddClone(navigator);
                tail = sequence;
            }
            b(runtime, sequence);
        }
        System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        // All children matching 209 are handed to ey before any child matching 208, however they
        // are interleaved in the document.
        children.Create(i, s.GetAtomizedName(209), s.GetAtomizedName(204));
        while (children.MoveNext()) {
            ey(s, children.Current);
        }
        // This is the second pass, in the same namespace entry 204. If neither name matches any
        // child, bj does nothing beyond the b call for attribute 206.
        System.Xml.Xsl.Runtime.ElementContentIterator moreChildren = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        moreChildren.Create(i, s.GetAtomizedName(208), s.GetAtomizedName(204));
        while (moreChildren.MoveNext()) {
            ey(s, moreChildren.Current);
        }
    }
}
