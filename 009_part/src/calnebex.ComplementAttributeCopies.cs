/*
 * Gathers selected attributes of a context node, each named by an index into the runtime's
 * atomized names, and passes them one at a time to CopyAttribute or CopyAttributeValue. Every
 * lookup follows the same pattern. It creates or reuses a node sequence and gets a navigator from
 * ctxt through SyncToNavigator. It tries MoveToAttribute with the indexed local name and the
 * namespace name at index 1, adds the attribute to the sequence if it is found, and then hands the
 * sequence to a helper whether it is empty or not. The order of the blocks fixes the order of the
 * helper calls. CopyMetadataAttributes also repeats the pattern on two kinds of child elements.
 * CopyVersionedContent adds one attribute that depends on a value and finishes by calling
 * WrapTemplate on matching descendants.
 */
using System;
using System.Xml.Schema;
using System.Xml.Xsl;
using System.Xml.Xsl.Runtime;
using System.Xml.XPath;


public static partial class calnebex
{
    
    /// <summary>
    /// Runs three lookups on ctxt itself, then the same three-lookup pattern on each child element
    /// of two element kinds. Child element names use the namespace at index 48, while every
    /// attribute lookup uses the namespace at index 1. All calls for one child finish before the
    /// next child is visited, and the first child kind is finished before the second begins.
    /// </summary>
    private static void CopyMetadataAttributes(XmlQueryRuntime sing_meta_data, XPathNavigator ctxt)
    {
        XmlQueryOutput output = sing_meta_data.Output;
        XmlQueryRuntime runtime = sing_meta_data;
        XmlQueryNodeSequence seq_1 = default(XmlQueryNodeSequence);
        // CreateOrReuse with a null sequence returns a new empty one. It stays empty unless the
        // attribute below is found, and CopyAttribute is called either way, so that helper must
        // accept a zero-length sequence.
        seq_1 = XmlQueryNodeSequence.CreateOrReuse(seq_1);
        XmlQueryNodeSequence seq_2 = seq_1;
        XPathNavigator nav_7 = default(XPathNavigator);
        // MoveToAttribute moves the navigator it is called on. The lookup therefore runs on the
        // navigator returned here, not on ctxt, and ctxt is passed unchanged to the later blocks.
        nav_7 = SyncToNavigator(nav_7, ctxt);
        // On a miss, MoveToAttribute returns false and leaves the navigator where it was. For
        // example, a node without this attribute produces an empty sequence and still one
        // CopyAttribute call.
        if (nav_7.MoveToAttribute(sing_meta_data.GetAtomizedName(21), sing_meta_data.GetAtomizedName(1)))
        {
            // AddClone stores a copy of the navigator's current position, so later moves of nav_7
            // do not change the node held in the sequence.
            seq_2.AddClone(nav_7);
            seq_2 = seq_1;
        }

        // This call comes first, so this attribute is always passed before the two that follow
        // from ctxt and before any child element attributes.
        CopyAttribute(runtime, seq_1);
        XmlQueryRuntime runtime_1 = sing_meta_data;
        XmlQueryNodeSequence seq_3 = default(XmlQueryNodeSequence);
        seq_3 = XmlQueryNodeSequence.CreateOrReuse(seq_3);
        XmlQueryNodeSequence seq_4 = seq_3;
        XPathNavigator nav_8 = default(XPathNavigator);
        nav_8 = SyncToNavigator(nav_8, ctxt);
        // Same pattern for a second name. Each block has its own sequence and navigator, so a
        // found attribute from one block never leaks into the next.
        if (nav_8.MoveToAttribute(sing_meta_data.GetAtomizedName(45), sing_meta_data.GetAtomizedName(1)))
        {
            seq_4.AddClone(nav_8);
            seq_4 = seq_3;
        }

        CopyAttribute(runtime_1, seq_3);
        XmlQueryRuntime runtime_2 = sing_meta_data;
        XmlQueryNodeSequence seq_5 = default(XmlQueryNodeSequence);
        seq_5 = XmlQueryNodeSequence.CreateOrReuse(seq_5);
        XmlQueryNodeSequence seq_6 = seq_5;
        XPathNavigator nav_9 = default(XPathNavigator);
        nav_9 = SyncToNavigator(nav_9, ctxt);
        // The third attribute of ctxt. It completes the ctxt-level calls before the first child
        // walk begins.
        if (nav_9.MoveToAttribute(sing_meta_data.GetAtomizedName(46), sing_meta_data.GetAtomizedName(1)))
        {
            seq_6.AddClone(nav_9);
            seq_6 = seq_5;
        }

        CopyAttribute(runtime_2, seq_5);
        // ElementContentIterator is a struct. Create sets it to walk the child elements of ctxt
        // whose local name and namespace match the two atomized names, in document order. With no
        // matching child, the loop body never runs and no further calls are made for this kind.
        ElementContentIterator iter_1 = default(ElementContentIterator);
        iter_1.Create(ctxt, sing_meta_data.GetAtomizedName(47), sing_meta_data.GetAtomizedName(48));
        // These are declared outside the loop so each iteration reuses them. CreateOrReuse clears
        // an existing sequence and returns it, which means the sequence given to CopyAttribute in
        // one iteration is emptied at the start of the next.
        XmlQueryNodeSequence seq_9 = default(XmlQueryNodeSequence);
        XPathNavigator nav_10 = default(XPathNavigator);
        XmlQueryNodeSequence seq_10 = default(XmlQueryNodeSequence);
        XPathNavigator nav_11 = default(XPathNavigator);
        XmlQueryNodeSequence seq_11 = default(XmlQueryNodeSequence);
        XPathNavigator nav_12 = default(XPathNavigator);
        // Each pass handles one matching child. Three children, for example, give nine helper
        // calls in child order, three per child.
        while (iter_1.MoveNext())
        {
            XmlQueryRuntime runtime_3 = sing_meta_data;
            seq_9 = XmlQueryNodeSequence.CreateOrReuse(seq_9);
            XmlQueryNodeSequence seq_12 = seq_9;
            // The navigator is synced to the current child rather than to ctxt, so the attributes
            // come from each child element in turn.
            nav_10 = SyncToNavigator(nav_10, iter_1.Current);
            if (nav_10.MoveToAttribute(sing_meta_data.GetAtomizedName(49), sing_meta_data.GetAtomizedName(1)))
            {
                seq_12.AddClone(nav_10);
                seq_12 = seq_9;
            }

            // An empty sequence is passed here too when the child lacks the attribute. One missing
            // attribute therefore does not skip the other two lookups for that child.
            CopyAttribute(runtime_3, seq_9);
            XmlQueryRuntime runtime_4 = sing_meta_data;
            seq_10 = XmlQueryNodeSequence.CreateOrReuse(seq_10);
            XmlQueryNodeSequence seq_13 = seq_10;
            nav_11 = SyncToNavigator(nav_11, iter_1.Current);
            if (nav_11.MoveToAttribute(sing_meta_data.GetAtomizedName(50), sing_meta_data.GetAtomizedName(1)))
            {
                seq_13.AddClone(nav_11);
                seq_13 = seq_10;
            }

            CopyAttribute(runtime_4, seq_10);
            XmlQueryRuntime runtime_5 = sing_meta_data;
            seq_11 = XmlQueryNodeSequence.CreateOrReuse(seq_11);
            XmlQueryNodeSequence seq_14 = seq_11;
            nav_12 = SyncToNavigator(nav_12, iter_1.Current);
            // Index 31 is also the last lookup for children in the second loop, so both child
            // kinds end with the same attribute name.
            if (nav_12.MoveToAttribute(sing_meta_data.GetAtomizedName(31), sing_meta_data.GetAtomizedName(1)))
            {
                seq_14.AddClone(nav_12);
                seq_14 = seq_11;
            }

            CopyAttribute(runtime_5, seq_11);
        }

        // This is the second child walk. It uses the same namespace index 48 as the first but a
        // different local name, and it starts only after the first loop has handled all of its
        // children.
        ElementContentIterator iter_2 = default(ElementContentIterator);
        iter_2.Create(ctxt, sing_meta_data.GetAtomizedName(51), sing_meta_data.GetAtomizedName(48));
        XmlQueryNodeSequence seq_15 = default(XmlQueryNodeSequence);
        XPathNavigator nav_13 = default(XPathNavigator);
        XmlQueryNodeSequence seq_16 = default(XmlQueryNodeSequence);
        XPathNavigator nav_14 = default(XPathNavigator);
        XmlQueryNodeSequence seq_17 = default(XmlQueryNodeSequence);
        XPathNavigator nav_15 = default(XPathNavigator);
        while (iter_2.MoveNext())
        {
            XmlQueryRuntime runtime_6 = sing_meta_data;
            seq_15 = XmlQueryNodeSequence.CreateOrReuse(seq_15);
            XmlQueryNodeSequence seq_18 = seq_15;
            // The navigator is positioned on the current child of the second kind. Indices 52 and
            // 53 here replace 49 and 50 from the first loop.
            nav_13 = SyncToNavigator(nav_13, iter_2.Current);
            if (nav_13.MoveToAttribute(sing_meta_data.GetAtomizedName(52), sing_meta_data.GetAtomizedName(1)))
            {
                seq_18.AddClone(nav_13);
                seq_18 = seq_15;
            }

            CopyAttribute(runtime_6, seq_15);
            XmlQueryRuntime runtime_7 = sing_meta_data;
            seq_16 = XmlQueryNodeSequence.CreateOrReuse(seq_16);
            XmlQueryNodeSequence seq_19 = seq_16;
            nav_14 = SyncToNavigator(nav_14, iter_2.Current);
            if (nav_14.MoveToAttribute(sing_meta_data.GetAtomizedName(53), sing_meta_data.GetAtomizedName(1)))
            {
                seq_19.AddClone(nav_14);
                seq_19 = seq_16;
            }

            CopyAttribute(runtime_7, seq_16);
            XmlQueryRuntime runtime_8 = sing_meta_data;
            seq_17 = XmlQueryNodeSequence.CreateOrReuse(seq_17);
            XmlQueryNodeSequence seq_20 = seq_17;
            nav_15 = SyncToNavigator(nav_15, iter_2.Current);
            if (nav_15.MoveToAttribute(sing_meta_data.GetAtomizedName(31), sing_meta_data.GetAtomizedName(1)))
            {
                seq_20.AddClone(nav_15);
                seq_20 = seq_17;
            }

            CopyAttribute(runtime_8, seq_17);
        }
    }

    /// <summary>
    /// Two lookups on ctxt, index 19 then index 17, each passed to CopyAttribute even when nothing
    /// was found.
    /// </summary>
    private static void CopyIdentifierAttributes(XmlQueryRuntime sing_meta_data, XPathNavigator ctxt)
    {
        XmlQueryOutput output = sing_meta_data.Output;
        XmlQueryRuntime runtime = sing_meta_data;
        XmlQueryNodeSequence seq_1 = default(XmlQueryNodeSequence);
        seq_1 = XmlQueryNodeSequence.CreateOrReuse(seq_1);
        XmlQueryNodeSequence seq_2 = seq_1;
        XPathNavigator nav_7 = default(XPathNavigator);
        nav_7 = SyncToNavigator(nav_7, ctxt);
        if (nav_7.MoveToAttribute(sing_meta_data.GetAtomizedName(19), sing_meta_data.GetAtomizedName(1)))
        {
            seq_2.AddClone(nav_7);
            seq_2 = seq_1;
        }

        CopyAttribute(runtime, seq_1);
        XmlQueryRuntime runtime_1 = sing_meta_data;
        XmlQueryNodeSequence seq_3 = default(XmlQueryNodeSequence);
        seq_3 = XmlQueryNodeSequence.CreateOrReuse(seq_3);
        XmlQueryNodeSequence seq_4 = seq_3;
        XPathNavigator nav_8 = default(XPathNavigator);
        nav_8 = SyncToNavigator(nav_8, ctxt);
        if (nav_8.MoveToAttribute(sing_meta_data.GetAtomizedName(17), sing_meta_data.GetAtomizedName(1)))
        {
            seq_4.AddClone(nav_8);
            seq_4 = seq_3;
        }

        CopyAttribute(runtime_1, seq_3);
    }

    /// <summary>
    /// Does the same as CopyIdentifierAttributes with index 20 inserted between 19 and 17. Its
    /// middle position fixes where that attribute falls among the three CopyAttribute calls.
    /// </summary>
    private static void CopyIdentifierAndNameAttributes(XmlQueryRuntime sing_meta_data, XPathNavigator ctxt)
    {
        XmlQueryOutput output = sing_meta_data.Output;
        XmlQueryRuntime runtime = sing_meta_data;
        XmlQueryNodeSequence seq_1 = default(XmlQueryNodeSequence);
        seq_1 = XmlQueryNodeSequence.CreateOrReuse(seq_1);
        XmlQueryNodeSequence seq_2 = seq_1;
        XPathNavigator nav_7 = default(XPathNavigator);
        nav_7 = SyncToNavigator(nav_7, ctxt);
        if (nav_7.MoveToAttribute(sing_meta_data.GetAtomizedName(19), sing_meta_data.GetAtomizedName(1)))
        {
            seq_2.AddClone(nav_7);
            seq_2 = seq_1;
        }

        CopyAttribute(runtime, seq_1);
        XmlQueryRuntime runtime_1 = sing_meta_data;
        XmlQueryNodeSequence seq_3 = default(XmlQueryNodeSequence);
        seq_3 = XmlQueryNodeSequence.CreateOrReuse(seq_3);
        XmlQueryNodeSequence seq_4 = seq_3;
        XPathNavigator nav_8 = default(XPathNavigator);
        nav_8 = SyncToNavigator(nav_8, ctxt);
        // Index 20 is the only lookup that CopyIdentifierAttributes lacks. Moving this block would
        // change the call order but not which attributes are found.
        if (nav_8.MoveToAttribute(sing_meta_data.GetAtomizedName(20), sing_meta_data.GetAtomizedName(1)))
        {
            seq_4.AddClone(nav_8);
            seq_4 = seq_3;
        }

        CopyAttribute(runtime_1, seq_3);
        XmlQueryRuntime runtime_2 = sing_meta_data;
        XmlQueryNodeSequence seq_5 = default(XmlQueryNodeSequence);
        seq_5 = XmlQueryNodeSequence.CreateOrReuse(seq_5);
        XmlQueryNodeSequence seq_6 = seq_5;
        XPathNavigator nav_9 = default(XPathNavigator);
        nav_9 = SyncToNavigator(nav_9, ctxt);
        if (nav_9.MoveToAttribute(sing_meta_data.GetAtomizedName(17), sing_meta_data.GetAtomizedName(1)))
        {
            seq_6.AddClone(nav_9);
            seq_6 = seq_5;
        }

        CopyAttribute(runtime_2, seq_5);
    }

    /// <summary>
    /// Three lookups on ctxt, indices 61, 10 and 62. The first two go to CopyAttribute and the last
    /// goes to CopyAttributeValue. CopyLinkAttributes performs the identical lookups and calls, and
    /// CopyReferenceIdentifier does only the first.
    /// </summary>
    private static void CopyReferenceAttributes(XmlQueryRuntime sing_meta_data, XPathNavigator ctxt)
    {
        XmlQueryOutput output = sing_meta_data.Output;
        XmlQueryRuntime runtime = sing_meta_data;
        XmlQueryNodeSequence seq_1 = default(XmlQueryNodeSequence);
        seq_1 = XmlQueryNodeSequence.CreateOrReuse(seq_1);
        XmlQueryNodeSequence seq_2 = seq_1;
        XPathNavigator nav_7 = default(XPathNavigator);
        nav_7 = SyncToNavigator(nav_7, ctxt);
        if (nav_7.MoveToAttribute(sing_meta_data.GetAtomizedName(61), sing_meta_data.GetAtomizedName(1)))
        {
            seq_2.AddClone(nav_7);
            seq_2 = seq_1;
        }

        CopyAttribute(runtime, seq_1);
        XmlQueryRuntime runtime_1 = sing_meta_data;
        XmlQueryNodeSequence seq_3 = default(XmlQueryNodeSequence);
        seq_3 = XmlQueryNodeSequence.CreateOrReuse(seq_3);
        XmlQueryNodeSequence seq_4 = seq_3;
        XPathNavigator nav_8 = default(XPathNavigator);
        nav_8 = SyncToNavigator(nav_8, ctxt);
        if (nav_8.MoveToAttribute(sing_meta_data.GetAtomizedName(10), sing_meta_data.GetAtomizedName(1)))
        {
            seq_4.AddClone(nav_8);
            seq_4 = seq_3;
        }

        CopyAttribute(runtime_1, seq_3);
        XmlQueryRuntime runtime_2 = sing_meta_data;
        XmlQueryNodeSequence seq_5 = default(XmlQueryNodeSequence);
        seq_5 = XmlQueryNodeSequence.CreateOrReuse(seq_5);
        XmlQueryNodeSequence seq_6 = seq_5;
        XPathNavigator nav_9 = default(XPathNavigator);
        nav_9 = SyncToNavigator(nav_9, ctxt);
        if (nav_9.MoveToAttribute(sing_meta_data.GetAtomizedName(62), sing_meta_data.GetAtomizedName(1)))
        {
            seq_6.AddClone(nav_9);
            seq_6 = seq_5;
        }

        // Unlike the two blocks above, this sequence goes to CopyAttributeValue. Changing the
        // helper changes how this one attribute is handled, while the lookup stays the same.
        CopyAttributeValue(runtime_2, seq_5);
    }

    /// <summary>
    /// A single lookup of index 61 on ctxt, the same first step as in CopyReferenceAttributes and
    /// CopyLinkAttributes.
    /// </summary>
    private static void CopyReferenceIdentifier(XmlQueryRuntime sing_meta_data, XPathNavigator ctxt)
    {
        XmlQueryOutput output = sing_meta_data.Output;
        XmlQueryRuntime runtime = sing_meta_data;
        XmlQueryNodeSequence seq_1 = default(XmlQueryNodeSequence);
        seq_1 = XmlQueryNodeSequence.CreateOrReuse(seq_1);
        XmlQueryNodeSequence seq_2 = seq_1;
        XPathNavigator nav_7 = default(XPathNavigator);
        nav_7 = SyncToNavigator(nav_7, ctxt);
        if (nav_7.MoveToAttribute(sing_meta_data.GetAtomizedName(61), sing_meta_data.GetAtomizedName(1)))
        {
            seq_2.AddClone(nav_7);
            seq_2 = seq_1;
        }

        CopyAttribute(runtime, seq_1);
    }

    /// <summary>
    /// Nine lookups on ctxt in a fixed order. Index 63 goes to CopyAttribute, indices 64 through 68
    /// go to CopyAttributeValue, and indices 69 through 72 go back to CopyAttribute. Each absent
    /// attribute still causes one call with an empty sequence, so there are always nine helper
    /// calls.
    /// </summary>
    private static void CopyDetailAttributes(XmlQueryRuntime sing_meta_data, XPathNavigator ctxt)
    {
        XmlQueryOutput output = sing_meta_data.Output;
        XmlQueryRuntime runtime = sing_meta_data;
        XmlQueryNodeSequence seq_1 = default(XmlQueryNodeSequence);
        seq_1 = XmlQueryNodeSequence.CreateOrReuse(seq_1);
        XmlQueryNodeSequence seq_2 = seq_1;
        XPathNavigator nav_7 = default(XPathNavigator);
        nav_7 = SyncToNavigator(nav_7, ctxt);
        // First of the nine blocks. Like the others, it takes its navigator from ctxt, so the
        // order of the blocks does not affect which attributes are found.
        if (nav_7.MoveToAttribute(sing_meta_data.GetAtomizedName(63), sing_meta_data.GetAtomizedName(1)))
        {
            seq_2.AddClone(nav_7);
            seq_2 = seq_1;
        }

        CopyAttribute(runtime, seq_1);
        XmlQueryRuntime runtime_1 = sing_meta_data;
        XmlQueryNodeSequence seq_3 = default(XmlQueryNodeSequence);
        seq_3 = XmlQueryNodeSequence.CreateOrReuse(seq_3);
        XmlQueryNodeSequence seq_4 = seq_3;
        XPathNavigator nav_8 = default(XPathNavigator);
        nav_8 = SyncToNavigator(nav_8, ctxt);
        if (nav_8.MoveToAttribute(sing_meta_data.GetAtomizedName(64), sing_meta_data.GetAtomizedName(1)))
        {
            seq_4.AddClone(nav_8);
            seq_4 = seq_3;
        }

        // Start of the run of five CopyAttributeValue calls, covering indices 64 through 68.
        CopyAttributeValue(runtime_1, seq_3);
        XmlQueryRuntime runtime_2 = sing_meta_data;
        XmlQueryNodeSequence seq_5 = default(XmlQueryNodeSequence);
        seq_5 = XmlQueryNodeSequence.CreateOrReuse(seq_5);
        XmlQueryNodeSequence seq_6 = seq_5;
        XPathNavigator nav_9 = default(XPathNavigator);
        nav_9 = SyncToNavigator(nav_9, ctxt);
        if (nav_9.MoveToAttribute(sing_meta_data.GetAtomizedName(65), sing_meta_data.GetAtomizedName(1)))
        {
            seq_6.AddClone(nav_9);
            seq_6 = seq_5;
        }

        CopyAttributeValue(runtime_2, seq_5);
        XmlQueryRuntime runtime_3 = sing_meta_data;
        XmlQueryNodeSequence seq_7 = default(XmlQueryNodeSequence);
        seq_7 = XmlQueryNodeSequence.CreateOrReuse(seq_7);
        XmlQueryNodeSequence seq_8 = seq_7;
        XPathNavigator nav_10 = default(XPathNavigator);
        nav_10 = SyncToNavigator(nav_10, ctxt);
        if (nav_10.MoveToAttribute(sing_meta_data.GetAtomizedName(66), sing_meta_data.GetAtomizedName(1)))
        {
            seq_8.AddClone(nav_10);
            seq_8 = seq_7;
        }

        CopyAttributeValue(runtime_3, seq_7);
        XmlQueryRuntime runtime_4 = sing_meta_data;
        XmlQueryNodeSequence seq_9 = default(XmlQueryNodeSequence);
        seq_9 = XmlQueryNodeSequence.CreateOrReuse(seq_9);
        XmlQueryNodeSequence seq_10 = seq_9;
        XPathNavigator nav_11 = default(XPathNavigator);
        nav_11 = SyncToNavigator(nav_11, ctxt);
        if (nav_11.MoveToAttribute(sing_meta_data.GetAtomizedName(67), sing_meta_data.GetAtomizedName(1)))
        {
            seq_10.AddClone(nav_11);
            seq_10 = seq_9;
        }

        CopyAttributeValue(runtime_4, seq_9);
        XmlQueryRuntime runtime_5 = sing_meta_data;
        XmlQueryNodeSequence seq_11 = default(XmlQueryNodeSequence);
        seq_11 = XmlQueryNodeSequence.CreateOrReuse(seq_11);
        XmlQueryNodeSequence seq_12 = seq_11;
        XPathNavigator nav_12 = default(XPathNavigator);
        nav_12 = SyncToNavigator(nav_12, ctxt);
        if (nav_12.MoveToAttribute(sing_meta_data.GetAtomizedName(68), sing_meta_data.GetAtomizedName(1)))
        {
            seq_12.AddClone(nav_12);
            seq_12 = seq_11;
        }

        CopyAttributeValue(runtime_5, seq_11);
        XmlQueryRuntime runtime_6 = sing_meta_data;
        XmlQueryNodeSequence seq_13 = default(XmlQueryNodeSequence);
        seq_13 = XmlQueryNodeSequence.CreateOrReuse(seq_13);
        XmlQueryNodeSequence seq_14 = seq_13;
        XPathNavigator nav_13 = default(XPathNavigator);
        nav_13 = SyncToNavigator(nav_13, ctxt);
        if (nav_13.MoveToAttribute(sing_meta_data.GetAtomizedName(69), sing_meta_data.GetAtomizedName(1)))
        {
            seq_14.AddClone(nav_13);
            seq_14 = seq_13;
        }

        // From index 69 on, the helper switches back to CopyAttribute for the remaining four
        // names.
        CopyAttribute(runtime_6, seq_13);
        XmlQueryRuntime runtime_7 = sing_meta_data;
        XmlQueryNodeSequence seq_15 = default(XmlQueryNodeSequence);
        seq_15 = XmlQueryNodeSequence.CreateOrReuse(seq_15);
        XmlQueryNodeSequence seq_16 = seq_15;
        XPathNavigator nav_14 = default(XPathNavigator);
        nav_14 = SyncToNavigator(nav_14, ctxt);
        if (nav_14.MoveToAttribute(sing_meta_data.GetAtomizedName(70), sing_meta_data.GetAtomizedName(1)))
        {
            seq_16.AddClone(nav_14);
            seq_16 = seq_15;
        }

        CopyAttribute(runtime_7, seq_15);
        XmlQueryRuntime runtime_8 = sing_meta_data;
        XmlQueryNodeSequence seq_17 = default(XmlQueryNodeSequence);
        seq_17 = XmlQueryNodeSequence.CreateOrReuse(seq_17);
        XmlQueryNodeSequence seq_18 = seq_17;
        XPathNavigator nav_15 = default(XPathNavigator);
        nav_15 = SyncToNavigator(nav_15, ctxt);
        if (nav_15.MoveToAttribute(sing_meta_data.GetAtomizedName(71), sing_meta_data.GetAtomizedName(1)))
        {
            seq_18.AddClone(nav_15);
            seq_18 = seq_17;
        }

        CopyAttribute(runtime_8, seq_17);
        XmlQueryRuntime runtime_9 = sing_meta_data;
        XmlQueryNodeSequence seq_19 = default(XmlQueryNodeSequence);
        seq_19 = XmlQueryNodeSequence.CreateOrReuse(seq_19);
        XmlQueryNodeSequence seq_20 = seq_19;
        XPathNavigator nav_16 = default(XPathNavigator);
        nav_16 = SyncToNavigator(nav_16, ctxt);
        if (nav_16.MoveToAttribute(sing_meta_data.GetAtomizedName(72), sing_meta_data.GetAtomizedName(1)))
        {
            seq_20.AddClone(nav_16);
            seq_20 = seq_19;
        }

        CopyAttribute(runtime_9, seq_19);
    }

    /// <summary>
    /// Six lookups on ctxt. Index 21 and then 73 through 76 go to CopyAttribute, and index 77 goes
    /// last to CopyAttributeValue. Index 21 is also the first lookup in CopyMetadataAttributes and
    /// CopyVersionedContent.
    /// </summary>
    private static void CopyVersionAttributes(XmlQueryRuntime sing_meta_data, XPathNavigator ctxt)
    {
        XmlQueryOutput output = sing_meta_data.Output;
        XmlQueryRuntime runtime = sing_meta_data;
        XmlQueryNodeSequence seq_1 = default(XmlQueryNodeSequence);
        seq_1 = XmlQueryNodeSequence.CreateOrReuse(seq_1);
        XmlQueryNodeSequence seq_2 = seq_1;
        XPathNavigator nav_7 = default(XPathNavigator);
        nav_7 = SyncToNavigator(nav_7, ctxt);
        if (nav_7.MoveToAttribute(sing_meta_data.GetAtomizedName(21), sing_meta_data.GetAtomizedName(1)))
        {
            seq_2.AddClone(nav_7);
            seq_2 = seq_1;
        }

        CopyAttribute(runtime, seq_1);
        XmlQueryRuntime runtime_1 = sing_meta_data;
        XmlQueryNodeSequence seq_3 = default(XmlQueryNodeSequence);
        seq_3 = XmlQueryNodeSequence.CreateOrReuse(seq_3);
        XmlQueryNodeSequence seq_4 = seq_3;
        XPathNavigator nav_8 = default(XPathNavigator);
        nav_8 = SyncToNavigator(nav_8, ctxt);
        if (nav_8.MoveToAttribute(sing_meta_data.GetAtomizedName(73), sing_meta_data.GetAtomizedName(1)))
        {
            seq_4.AddClone(nav_8);
            seq_4 = seq_3;
        }

        CopyAttribute(runtime_1, seq_3);
        XmlQueryRuntime runtime_2 = sing_meta_data;
        XmlQueryNodeSequence seq_5 = default(XmlQueryNodeSequence);
        seq_5 = XmlQueryNodeSequence.CreateOrReuse(seq_5);
        XmlQueryNodeSequence seq_6 = seq_5;
        XPathNavigator nav_9 = default(XPathNavigator);
        nav_9 = SyncToNavigator(nav_9, ctxt);
        if (nav_9.MoveToAttribute(sing_meta_data.GetAtomizedName(74), sing_meta_data.GetAtomizedName(1)))
        {
            seq_6.AddClone(nav_9);
            seq_6 = seq_5;
        }

        CopyAttribute(runtime_2, seq_5);
        XmlQueryRuntime runtime_3 = sing_meta_data;
        XmlQueryNodeSequence seq_7 = default(XmlQueryNodeSequence);
        seq_7 = XmlQueryNodeSequence.CreateOrReuse(seq_7);
        XmlQueryNodeSequence seq_8 = seq_7;
        XPathNavigator nav_10 = default(XPathNavigator);
        nav_10 = SyncToNavigator(nav_10, ctxt);
        if (nav_10.MoveToAttribute(sing_meta_data.GetAtomizedName(75), sing_meta_data.GetAtomizedName(1)))
        {
            seq_8.AddClone(nav_10);
            seq_8 = seq_7;
        }

        CopyAttribute(runtime_3, seq_7);
        XmlQueryRuntime runtime_4 = sing_meta_data;
        XmlQueryNodeSequence seq_9 = default(XmlQueryNodeSequence);
        seq_9 = XmlQueryNodeSequence.CreateOrReuse(seq_9);
        XmlQueryNodeSequence seq_10 = seq_9;
        XPathNavigator nav_11 = default(XPathNavigator);
        nav_11 = SyncToNavigator(nav_11, ctxt);
        if (nav_11.MoveToAttribute(sing_meta_data.GetAtomizedName(76), sing_meta_data.GetAtomizedName(1)))
        {
            seq_10.AddClone(nav_11);
            seq_10 = seq_9;
        }

        CopyAttribute(runtime_4, seq_9);
        XmlQueryRuntime runtime_5 = sing_meta_data;
        XmlQueryNodeSequence seq_11 = default(XmlQueryNodeSequence);
        seq_11 = XmlQueryNodeSequence.CreateOrReuse(seq_11);
        XmlQueryNodeSequence seq_12 = seq_11;
        XPathNavigator nav_12 = default(XPathNavigator);
        nav_12 = SyncToNavigator(nav_12, ctxt);
        if (nav_12.MoveToAttribute(sing_meta_data.GetAtomizedName(77), sing_meta_data.GetAtomizedName(1)))
        {
            seq_12.AddClone(nav_12);
            seq_12 = seq_11;
        }

        // Only this final attribute goes through CopyAttributeValue, so it is handled differently
        // from the five before it.
        CopyAttributeValue(runtime_5, seq_11);
    }

    /// <summary>
    /// Passes attributes 21 and 78 of ctxt. It passes attribute 79 only when attribute 21 exists
    /// with the exact value "1.1", and then calls WrapTemplate on matching descendants. All locals
    /// are declared up front, and each is used by a single block because nothing here loops over
    /// attributes.
    /// </summary>
    private static void CopyVersionedContent(XmlQueryRuntime sing_meta_data, XPathNavigator ctxt)
    {
        XmlQueryNodeSequence seq_1 = default(XmlQueryNodeSequence);
        XPathNavigator nav_7 = default(XPathNavigator);
        XmlQueryNodeSequence seq_2 = default(XmlQueryNodeSequence);
        XPathNavigator nav_8 = default(XPathNavigator), nav_9 = default(XPathNavigator);
        XmlQueryNodeSequence seq_3 = default(XmlQueryNodeSequence);
        XPathNavigator nav_10 = default(XPathNavigator);
        DescendantIterator iter_1 = default(DescendantIterator);
        XmlQueryOutput output = sing_meta_data.Output;
        XmlQueryRuntime runtime = sing_meta_data;
        seq_1 = XmlQueryNodeSequence.CreateOrReuse(seq_1);
        XmlQueryNodeSequence seq_4 = seq_1;
        nav_7 = SyncToNavigator(nav_7, ctxt);
        if (nav_7.MoveToAttribute(sing_meta_data.GetAtomizedName(21), sing_meta_data.GetAtomizedName(1)))
        {
            seq_4.AddClone(nav_7);
            seq_4 = seq_1;
        }

        CopyAttribute(runtime, seq_1);
        XmlQueryRuntime runtime_1 = sing_meta_data;
        seq_2 = XmlQueryNodeSequence.CreateOrReuse(seq_2);
        XmlQueryNodeSequence seq_5 = seq_2;
        nav_8 = SyncToNavigator(nav_8, ctxt);
        if (nav_8.MoveToAttribute(sing_meta_data.GetAtomizedName(78), sing_meta_data.GetAtomizedName(1)))
        {
            seq_5.AddClone(nav_8);
            seq_5 = seq_2;
        }

        // Attribute 78 is passed unconditionally, so it is handled whether or not the version test
        // below succeeds.
        CopyAttribute(runtime_1, seq_2);
        // Attribute 21 is read again through its own navigator. The && short-circuits, so Value is
        // read only after the move succeeds. string.Equals is ordinal and case-sensitive: "1.1"
        // matches, while "1.10", " 1.1" or a missing attribute skip the block.
        nav_9 = SyncToNavigator(nav_9, ctxt);
        if (nav_9.MoveToAttribute(sing_meta_data.GetAtomizedName(21), sing_meta_data.GetAtomizedName(1)) 
                    && string.Equals(nav_9.Value, "1.1"))
        {
            XmlQueryRuntime runtime_2 = sing_meta_data;
            seq_3 = XmlQueryNodeSequence.CreateOrReuse(seq_3);
            XmlQueryNodeSequence seq_6 = seq_3;
            nav_10 = SyncToNavigator(nav_10, ctxt);
            if (nav_10.MoveToAttribute(sing_meta_data.GetAtomizedName(79), sing_meta_data.GetAtomizedName(1)))
            {
                seq_6.AddClone(nav_10);
                seq_6 = seq_3;
            }

            // Attribute 79 is looked up only inside this branch. For any other value there is no
            // CopyAttribute call for it at all, unlike the unconditional blocks, which pass an
            // empty sequence.
            CopyAttribute(runtime_2, seq_3);
        }

        // DescendantIterator walks the descendants of ctxt that match name filter 6. The false
        // argument leaves ctxt itself out. The walk starts only after all attribute calls for ctxt
        // have been made.
        iter_1.Create(ctxt, sing_meta_data.GetNameFilter(6), false);
        while (iter_1.MoveNext())
        {
            // Called once per matching descendant, in document order. With no matches,
            // WrapTemplate is never called.
            WrapTemplate(sing_meta_data, iter_1.Current);
        }
    }

    /// <summary>
    /// Uses the same lookups and helpers as CopyReferenceAttributes: indices 61 and 10 go through
    /// CopyAttribute, and index 62 goes through CopyAttributeValue.
    /// </summary>
    private static void CopyLinkAttributes(XmlQueryRuntime sing_meta_data, XPathNavigator ctxt)
    {
        XmlQueryOutput output = sing_meta_data.Output;
        XmlQueryRuntime runtime = sing_meta_data;
        XmlQueryNodeSequence seq_1 = default(XmlQueryNodeSequence);
        seq_1 = XmlQueryNodeSequence.CreateOrReuse(seq_1);
        XmlQueryNodeSequence seq_2 = seq_1;
        XPathNavigator nav_7 = default(XPathNavigator);
        nav_7 = SyncToNavigator(nav_7, ctxt);
        if (nav_7.MoveToAttribute(sing_meta_data.GetAtomizedName(61), sing_meta_data.GetAtomizedName(1)))
        {
            seq_2.AddClone(nav_7);
            seq_2 = seq_1;
        }

        CopyAttribute(runtime, seq_1);
        XmlQueryRuntime runtime_1 = sing_meta_data;
        XmlQueryNodeSequence seq_3 = default(XmlQueryNodeSequence);
        seq_3 = XmlQueryNodeSequence.CreateOrReuse(seq_3);
        XmlQueryNodeSequence seq_4 = seq_3;
        XPathNavigator nav_8 = default(XPathNavigator);
        nav_8 = SyncToNavigator(nav_8, ctxt);
        if (nav_8.MoveToAttribute(sing_meta_data.GetAtomizedName(10), sing_meta_data.GetAtomizedName(1)))
        {
            seq_4.AddClone(nav_8);
            seq_4 = seq_3;
        }

        CopyAttribute(runtime_1, seq_3);
        XmlQueryRuntime runtime_2 = sing_meta_data;
        XmlQueryNodeSequence seq_5 = default(XmlQueryNodeSequence);
        seq_5 = XmlQueryNodeSequence.CreateOrReuse(seq_5);
        XmlQueryNodeSequence seq_6 = seq_5;
        XPathNavigator nav_9 = default(XPathNavigator);
        nav_9 = SyncToNavigator(nav_9, ctxt);
        if (nav_9.MoveToAttribute(sing_meta_data.GetAtomizedName(62), sing_meta_data.GetAtomizedName(1)))
        {
            seq_6.AddClone(nav_9);
            seq_6 = seq_5;
        }

        // The last attribute goes through CopyAttributeValue, matching the final step of
        // CopyReferenceAttributes. A change to one method's helper choice is not picked up by the
        // other.
        CopyAttributeValue(runtime_2, seq_5);
    }
}
