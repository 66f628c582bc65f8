/*
 * Four static routines read a fixed list of attributes from the element at context and hand each
 * one, as a node sequence, to helper b or c; one of them also walks two groups of child elements
 * into helper ey. Every attribute step follows one pattern. A fresh XmlQueryNodeSequence is
 * created, and a navigator synchronized to context tries MoveToAttribute with an atomized local
 * name, using the atomized name at index 1 as the namespace. If the attribute exists, a clone of
 * it is added, and the sequence is passed on even when it is empty. The runtime supplies the
 * atomized name table shared by all steps, and the calls run strictly in source order. bk and bm
 * share most of their attribute list, while bl reads four names.
 */
using System.Diagnostics.CodeAnalysis;
using System.Xml.Schema;
using System.Xml.Xsl;
using System.Xml.Xsl.Runtime;
using System.Xml.XPath;

public static partial class eldevan
{
    /// <summary>
    /// Reads fifteen attributes of the context element in a fixed order. Names 210, 211, 212, 213,
    /// 114, 216, 218 and 222 go to b, and names 214, 194, 215, 217, 219, 220 and 221 go to c. Each
    /// block is independent, so a missing attribute never stops the later lookups.
    /// </summary>
    private static void bk(XmlQueryRuntime runtime, XPathNavigator context)
    {
        XmlQueryOutput output = runtime.Output;
        // runtime1 refers to the same object as runtime; the numbered locals only give each block
        // its own names, and the same holds for runtime2 onward.
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = default(XmlQueryNodeSequence);
        // The sequence starts as default (null), so CreateOrReuse builds a new empty sequence
        // rather than clearing an old one. Each block has its own sequence, so a node added here
        // never reaches a later call.
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence target1 = attributes1;
        XPathNavigator navigator1 = default(XPathNavigator);
        // SyncToNavigator is given a null first argument and context as the second.
        // MoveToAttribute repositions the navigator it returns. Every later block synchronizes
        // again from context instead of reusing this one, so each lookup begins at the element
        // rather than at an attribute left over from the previous block.
        navigator1 = SyncToNavigator(navigator1, context);
        // MoveToAttribute takes a local name and a namespace, both taken from the runtime's
        // atomized name table, and every lookup in this file uses index 1 as the namespace. If the
        // element lacks the attribute, the call returns false, the navigator stays where it was
        // and the branch is skipped.
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(210), runtime.GetAtomizedName(1)))
        {
            // AddClone stores a copy of the navigator, so the sequence keeps pointing at the
            // attribute even if the navigator moves later. The sequence therefore ends up holding
            // zero nodes or exactly one.
            target1.AddClone(navigator1);
            // Reassigning target to the same sequence leaves it unchanged; the call below reads
            // attributes1, which is that same object.
            target1 = attributes1;
        }
        
        // b is called whether or not the attribute was found. For an element carrying attribute
        // 210, b receives a one-node sequence; without it, b receives an empty sequence. Any
        // change to b has to handle both cases.
        b(runtime1, attributes1);
        XmlQueryRuntime runtime2 = runtime;
        XmlQueryNodeSequence attributes2 = default(XmlQueryNodeSequence);
        attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
        XmlQueryNodeSequence target2 = attributes2;
        XPathNavigator navigator2 = default(XPathNavigator);
        navigator2 = SyncToNavigator(navigator2, context);
        if (navigator2.MoveToAttribute(runtime.GetAtomizedName(211), runtime.GetAtomizedName(1)))
        {
            target2.AddClone(navigator2);
            target2 = attributes2;
        }
        
        // Name 211 is handled exactly like 210. Blocks run one after another, so b sees 210 before
        // 211 and 211 before 212.
        b(runtime2, attributes2);
        XmlQueryRuntime runtime3 = runtime;
        XmlQueryNodeSequence attributes3 = default(XmlQueryNodeSequence);
        attributes3 = XmlQueryNodeSequence.CreateOrReuse(attributes3);
        XmlQueryNodeSequence target3 = attributes3;
        XPathNavigator navigator3 = default(XPathNavigator);
        navigator3 = SyncToNavigator(navigator3, context);
        if (navigator3.MoveToAttribute(runtime.GetAtomizedName(212), runtime.GetAtomizedName(1)))
        {
            target3.AddClone(navigator3);
            target3 = attributes3;
        }
        
        b(runtime3, attributes3);
        XmlQueryRuntime runtime4 = runtime;
        XmlQueryNodeSequence attributes4 = default(XmlQueryNodeSequence);
        attributes4 = XmlQueryNodeSequence.CreateOrReuse(attributes4);
        XmlQueryNodeSequence target4 = attributes4;
        XPathNavigator navigator4 = default(XPathNavigator);
        navigator4 = SyncToNavigator(navigator4, context);
        if (navigator4.MoveToAttribute(runtime.GetAtomizedName(213), runtime.GetAtomizedName(1)))
        {
            target4.AddClone(navigator4);
            target4 = attributes4;
        }
        
        b(runtime4, attributes4);
        XmlQueryRuntime runtime5 = runtime;
        XmlQueryNodeSequence attributes5 = default(XmlQueryNodeSequence);
        attributes5 = XmlQueryNodeSequence.CreateOrReuse(attributes5);
        XmlQueryNodeSequence target5 = attributes5;
        XPathNavigator navigator5 = default(XPathNavigator);
        navigator5 = SyncToNavigator(navigator5, context);
        // Name 114 follows the same pattern as the names around it. It is also read first in bl
        // and fifth in bm, each time going to b.
        if (navigator5.MoveToAttribute(runtime.GetAtomizedName(114), runtime.GetAtomizedName(1)))
        {
            target5.AddClone(navigator5);
            target5 = attributes5;
        }
        
        b(runtime5, attributes5);
        XmlQueryRuntime runtime6 = runtime;
        XmlQueryNodeSequence attributes6 = default(XmlQueryNodeSequence);
        attributes6 = XmlQueryNodeSequence.CreateOrReuse(attributes6);
        XmlQueryNodeSequence target6 = attributes6;
        XPathNavigator navigator6 = default(XPathNavigator);
        navigator6 = SyncToNavigator(navigator6, context);
        if (navigator6.MoveToAttribute(runtime.GetAtomizedName(214), runtime.GetAtomizedName(1)))
        {
            target6.AddClone(navigator6);
            target6 = attributes6;
        }
        
        // This is the first result in this routine sent to c instead of b. Name 214 goes to c here
        // and also in bl and bm. Each routine routes its names separately, so changing the helper
        // for a name in one routine leaves the others unchanged.
        c(runtime6, attributes6);
        XmlQueryRuntime runtime7 = runtime;
        XmlQueryNodeSequence attributes7 = default(XmlQueryNodeSequence);
        attributes7 = XmlQueryNodeSequence.CreateOrReuse(attributes7);
        XmlQueryNodeSequence target7 = attributes7;
        XPathNavigator navigator7 = default(XPathNavigator);
        navigator7 = SyncToNavigator(navigator7, context);
        if (navigator7.MoveToAttribute(runtime.GetAtomizedName(194), runtime.GetAtomizedName(1)))
        {
            target7.AddClone(navigator7);
            target7 = attributes7;
        }
        
        c(runtime7, attributes7);
        XmlQueryRuntime runtime8 = runtime;
        XmlQueryNodeSequence attributes8 = default(XmlQueryNodeSequence);
        attributes8 = XmlQueryNodeSequence.CreateOrReuse(attributes8);
        XmlQueryNodeSequence target8 = attributes8;
        XPathNavigator navigator8 = default(XPathNavigator);
        navigator8 = SyncToNavigator(navigator8, context);
        if (navigator8.MoveToAttribute(runtime.GetAtomizedName(215), runtime.GetAtomizedName(1)))
        {
            target8.AddClone(navigator8);
            target8 = attributes8;
        }
        
        c(runtime8, attributes8);
        XmlQueryRuntime runtime9 = runtime;
        XmlQueryNodeSequence attributes9 = default(XmlQueryNodeSequence);
        attributes9 = XmlQueryNodeSequence.CreateOrReuse(attributes9);
        XmlQueryNodeSequence target9 = attributes9;
        XPathNavigator navigator9 = default(XPathNavigator);
        navigator9 = SyncToNavigator(navigator9, context);
        if (navigator9.MoveToAttribute(runtime.GetAtomizedName(216), runtime.GetAtomizedName(1)))
        {
            target9.AddClone(navigator9);
            target9 = attributes9;
        }
        
        // Name 216 returns to b after three c calls. The helper alternates by name, not by
        // position, so moving a block also moves its call in the b/c sequence.
        b(runtime9, attributes9);
        XmlQueryRuntime runtime10 = runtime;
        XmlQueryNodeSequence attributes10 = default(XmlQueryNodeSequence);
        attributes10 = XmlQueryNodeSequence.CreateOrReuse(attributes10);
        XmlQueryNodeSequence target10 = attributes10;
        XPathNavigator navigator10 = default(XPathNavigator);
        navigator10 = SyncToNavigator(navigator10, context);
        if (navigator10.MoveToAttribute(runtime.GetAtomizedName(217), runtime.GetAtomizedName(1)))
        {
            target10.AddClone(navigator10);
            target10 = attributes10;
        }
        
        c(runtime10, attributes10);
        XmlQueryRuntime runtime11 = runtime;
        XmlQueryNodeSequence attributes11 = default(XmlQueryNodeSequence);
        attributes11 = XmlQueryNodeSequence.CreateOrReuse(attributes11);
        XmlQueryNodeSequence target11 = attributes11;
        XPathNavigator navigator11 = default(XPathNavigator);
        navigator11 = SyncToNavigator(navigator11, context);
        if (navigator11.MoveToAttribute(runtime.GetAtomizedName(218), runtime.GetAtomizedName(1)))
        {
            target11.AddClone(navigator11);
            target11 = attributes11;
        }
        
        b(runtime11, attributes11);
        XmlQueryRuntime runtime12 = runtime;
        XmlQueryNodeSequence attributes12 = default(XmlQueryNodeSequence);
        attributes12 = XmlQueryNodeSequence.CreateOrReuse(attributes12);
        XmlQueryNodeSequence target12 = attributes12;
        XPathNavigator navigator12 = default(XPathNavigator);
        navigator12 = SyncToNavigator(navigator12, context);
        // Names 219, 220 and 221 go to c in this routine but to b in bm. The two routines
        // therefore give different results for the same element even where their attribute lists
        // coincide.
        if (navigator12.MoveToAttribute(runtime.GetAtomizedName(219), runtime.GetAtomizedName(1)))
        {
            target12.AddClone(navigator12);
            target12 = attributes12;
        }
        
        c(runtime12, attributes12);
        XmlQueryRuntime runtime13 = runtime;
        XmlQueryNodeSequence attributes13 = default(XmlQueryNodeSequence);
        attributes13 = XmlQueryNodeSequence.CreateOrReuse(attributes13);
        XmlQueryNodeSequence target13 = attributes13;
        XPathNavigator navigator13 = default(XPathNavigator);
        navigator13 = SyncToNavigator(navigator13, context);
        if (navigator13.MoveToAttribute(runtime.GetAtomizedName(220), runtime.GetAtomizedName(1)))
        {
            target13.AddClone(navigator13);
            target13 = attributes13;
        }
        
        c(runtime13, attributes13);
        XmlQueryRuntime runtime14 = runtime;
        XmlQueryNodeSequence attributes14 = default(XmlQueryNodeSequence);
        attributes14 = XmlQueryNodeSequence.CreateOrReuse(attributes14);
        XmlQueryNodeSequence target14 = attributes14;
        XPathNavigator navigator14 = default(XPathNavigator);
        navigator14 = SyncToNavigator(navigator14, context);
        if (navigator14.MoveToAttribute(runtime.GetAtomizedName(221), runtime.GetAtomizedName(1)))
        {
            target14.AddClone(navigator14);
            target14 = attributes14;
        }
        
        c(runtime14, attributes14);
        XmlQueryRuntime runtime15 = runtime;
        XmlQueryNodeSequence attributes15 = default(XmlQueryNodeSequence);
        attributes15 = XmlQueryNodeSequence.CreateOrReuse(attributes15);
        XmlQueryNodeSequence target15 = attributes15;
        XPathNavigator navigator15 = default(XPathNavigator);
        navigator15 = SyncToNavigator(navigator15, context);
        if (navigator15.MoveToAttribute(runtime.GetAtomizedName(222), runtime.GetAtomizedName(1)))
        {
            target15.AddClone(navigator15);
            target15 = attributes15;
        }
        
        // Name 222 is the last lookup. The routine returns nothing, so its only effects come from
        // the fifteen calls made in order.
        b(runtime15, attributes15);
    }
    
    /// <summary>
    /// Reads four attributes of the context element in this order: 114 to b, 214 to c, 216 to b and
    /// 178 to c. Name 178 is read only by this routine and by neither bk nor bm.
    /// </summary>
    private static void bl(XmlQueryRuntime runtime, XPathNavigator context)
    {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = default(XmlQueryNodeSequence);
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence target1 = attributes1;
        XPathNavigator navigator1 = default(XPathNavigator);
        navigator1 = SyncToNavigator(navigator1, context);
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(114), runtime.GetAtomizedName(1)))
        {
            target1.AddClone(navigator1);
            target1 = attributes1;
        }
        
        // As in bk, b runs even when attribute 114 is missing, receiving an empty sequence in that
        // case.
        b(runtime1, attributes1);
        XmlQueryRuntime runtime2 = runtime;
        XmlQueryNodeSequence attributes2 = default(XmlQueryNodeSequence);
        attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
        XmlQueryNodeSequence target2 = attributes2;
        XPathNavigator navigator2 = default(XPathNavigator);
        navigator2 = SyncToNavigator(navigator2, context);
        if (navigator2.MoveToAttribute(runtime.GetAtomizedName(214), runtime.GetAtomizedName(1)))
        {
            target2.AddClone(navigator2);
            target2 = attributes2;
        }
        
        c(runtime2, attributes2);
        XmlQueryRuntime runtime3 = runtime;
        XmlQueryNodeSequence attributes3 = default(XmlQueryNodeSequence);
        attributes3 = XmlQueryNodeSequence.CreateOrReuse(attributes3);
        XmlQueryNodeSequence target3 = attributes3;
        XPathNavigator navigator3 = default(XPathNavigator);
        navigator3 = SyncToNavigator(navigator3, context);
        if (navigator3.MoveToAttribute(runtime.GetAtomizedName(216), runtime.GetAtomizedName(1)))
        {
            target3.AddClone(navigator3);
            target3 = attributes3;
        }
        
        b(runtime3, attributes3);
        XmlQueryRuntime runtime4 = runtime;
        XmlQueryNodeSequence attributes4 = default(XmlQueryNodeSequence);
        attributes4 = XmlQueryNodeSequence.CreateOrReuse(attributes4);
        XmlQueryNodeSequence target4 = attributes4;
        XPathNavigator navigator4 = default(XPathNavigator);
        navigator4 = SyncToNavigator(navigator4, context);
        // Name 178 uses the same lookup. If it is absent, c still runs, with an empty sequence.
        if (navigator4.MoveToAttribute(runtime.GetAtomizedName(178), runtime.GetAtomizedName(1)))
        {
            target4.AddClone(navigator4);
            target4 = attributes4;
        }
        
        c(runtime4, attributes4);
    }
    
    /// <summary>
    /// Reads sixteen attributes in the order used by bk, with name 223 inserted after 218. Names
    /// 219, 220 and 221 are passed to b here, so twelve names go to b and only 214, 194, 215 and
    /// 217 go to c.
    /// </summary>
    private static void bm(XmlQueryRuntime runtime, XPathNavigator context)
    {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = default(XmlQueryNodeSequence);
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence target1 = attributes1;
        XPathNavigator navigator1 = default(XPathNavigator);
        navigator1 = SyncToNavigator(navigator1, context);
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(210), runtime.GetAtomizedName(1)))
        {
            target1.AddClone(navigator1);
            target1 = attributes1;
        }
        
        // The first eleven blocks match bk name for name and helper for helper, from 210 through
        // 218.
        b(runtime1, attributes1);
        XmlQueryRuntime runtime2 = runtime;
        XmlQueryNodeSequence attributes2 = default(XmlQueryNodeSequence);
        attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
        XmlQueryNodeSequence target2 = attributes2;
        XPathNavigator navigator2 = default(XPathNavigator);
        navigator2 = SyncToNavigator(navigator2, context);
        if (navigator2.MoveToAttribute(runtime.GetAtomizedName(211), runtime.GetAtomizedName(1)))
        {
            target2.AddClone(navigator2);
            target2 = attributes2;
        }
        
        b(runtime2, attributes2);
        XmlQueryRuntime runtime3 = runtime;
        XmlQueryNodeSequence attributes3 = default(XmlQueryNodeSequence);
        attributes3 = XmlQueryNodeSequence.CreateOrReuse(attributes3);
        XmlQueryNodeSequence target3 = attributes3;
        XPathNavigator navigator3 = default(XPathNavigator);
        navigator3 = SyncToNavigator(navigator3, context);
        if (navigator3.MoveToAttribute(runtime.GetAtomizedName(212), runtime.GetAtomizedName(1)))
        {
            target3.AddClone(navigator3);
            target3 = attributes3;
        }
        
        b(runtime3, attributes3);
        XmlQueryRuntime runtime4 = runtime;
        XmlQueryNodeSequence attributes4 = default(XmlQueryNodeSequence);
        attributes4 = XmlQueryNodeSequence.CreateOrReuse(attributes4);
        XmlQueryNodeSequence target4 = attributes4;
        XPathNavigator navigator4 = default(XPathNavigator);
        navigator4 = SyncToNavigator(navigator4, context);
        if (navigator4.MoveToAttribute(runtime.GetAtomizedName(213), runtime.GetAtomizedName(1)))
        {
            target4.AddClone(navigator4);
            target4 = attributes4;
        }
        
        b(runtime4, attributes4);
        XmlQueryRuntime runtime5 = runtime;
        XmlQueryNodeSequence attributes5 = default(XmlQueryNodeSequence);
        attributes5 = XmlQueryNodeSequence.CreateOrReuse(attributes5);
        XmlQueryNodeSequence target5 = attributes5;
        XPathNavigator navigator5 = default(XPathNavigator);
        navigator5 = SyncToNavigator(navigator5, context);
        if (navigator5.MoveToAttribute(runtime.GetAtomizedName(114), runtime.GetAtomizedName(1)))
        {
            target5.AddClone(navigator5);
            target5 = attributes5;
        }
        
        b(runtime5, attributes5);
        XmlQueryRuntime runtime6 = runtime;
        XmlQueryNodeSequence attributes6 = default(XmlQueryNodeSequence);
        attributes6 = XmlQueryNodeSequence.CreateOrReuse(attributes6);
        XmlQueryNodeSequence target6 = attributes6;
        XPathNavigator navigator6 = default(XPathNavigator);
        navigator6 = SyncToNavigator(navigator6, context);
        if (navigator6.MoveToAttribute(runtime.GetAtomizedName(214), runtime.GetAtomizedName(1)))
        {
            target6.AddClone(navigator6);
            target6 = attributes6;
        }
        
        // Names 214, 194 and 215 go to c here, as in bk.
        c(runtime6, attributes6);
        XmlQueryRuntime runtime7 = runtime;
        XmlQueryNodeSequence attributes7 = default(XmlQueryNodeSequence);
        attributes7 = XmlQueryNodeSequence.CreateOrReuse(attributes7);
        XmlQueryNodeSequence target7 = attributes7;
        XPathNavigator navigator7 = default(XPathNavigator);
        navigator7 = SyncToNavigator(navigator7, context);
        if (navigator7.MoveToAttribute(runtime.GetAtomizedName(194), runtime.GetAtomizedName(1)))
        {
            target7.AddClone(navigator7);
            target7 = attributes7;
        }
        
        c(runtime7, attributes7);
        XmlQueryRuntime runtime8 = runtime;
        XmlQueryNodeSequence attributes8 = default(XmlQueryNodeSequence);
        attributes8 = XmlQueryNodeSequence.CreateOrReuse(attributes8);
        XmlQueryNodeSequence target8 = attributes8;
        XPathNavigator navigator8 = default(XPathNavigator);
        navigator8 = SyncToNavigator(navigator8, context);
        if (navigator8.MoveToAttribute(runtime.GetAtomizedName(215), runtime.GetAtomizedName(1)))
        {
            target8.AddClone(navigator8);
            target8 = attributes8;
        }
        
        c(runtime8, attributes8);
        XmlQueryRuntime runtime9 = runtime;
        XmlQueryNodeSequence attributes9 = default(XmlQueryNodeSequence);
        attributes9 = XmlQueryNodeSequence.CreateOrReuse(attributes9);
        XmlQueryNodeSequence target9 = attributes9;
        XPathNavigator navigator9 = default(XPathNavigator);
        navigator9 = SyncToNavigator(navigator9, context);
        if (navigator9.MoveToAttribute(runtime.GetAtomizedName(216), runtime.GetAtomizedName(1)))
        {
            target9.AddClone(navigator9);
            target9 = attributes9;
        }
        
        b(runtime9, attributes9);
        XmlQueryRuntime runtime10 = runtime;
        XmlQueryNodeSequence attributes10 = default(XmlQueryNodeSequence);
        attributes10 = XmlQueryNodeSequence.CreateOrReuse(attributes10);
        XmlQueryNodeSequence target10 = attributes10;
        XPathNavigator navigator10 = default(XPathNavigator);
        navigator10 = SyncToNavigator(navigator10, context);
        if (navigator10.MoveToAttribute(runtime.GetAtomizedName(217), runtime.GetAtomizedName(1)))
        {
            target10.AddClone(navigator10);
            target10 = attributes10;
        }
        
        c(runtime10, attributes10);
        XmlQueryRuntime runtime11 = runtime;
        XmlQueryNodeSequence attributes11 = default(XmlQueryNodeSequence);
        attributes11 = XmlQueryNodeSequence.CreateOrReuse(attributes11);
        XmlQueryNodeSequence target11 = attributes11;
        XPathNavigator navigator11 = default(XPathNavigator);
        navigator11 = SyncToNavigator(navigator11, context);
        if (navigator11.MoveToAttribute(runtime.GetAtomizedName(218), runtime.GetAtomizedName(1)))
        {
            target11.AddClone(navigator11);
            target11 = attributes11;
        }
        
        b(runtime11, attributes11);
        XmlQueryRuntime runtime12 = runtime;
        XmlQueryNodeSequence attributes12 = default(XmlQueryNodeSequence);
        attributes12 = XmlQueryNodeSequence.CreateOrReuse(attributes12);
        XmlQueryNodeSequence target12 = attributes12;
        XPathNavigator navigator12 = default(XPathNavigator);
        navigator12 = SyncToNavigator(navigator12, context);
        // Name 223 appears only in this routine. Because it is inserted here, the numbered locals
        // after it run one higher than in bk, so block numbers do not line up between the two
        // routines.
        if (navigator12.MoveToAttribute(runtime.GetAtomizedName(223), runtime.GetAtomizedName(1)))
        {
            target12.AddClone(navigator12);
            target12 = attributes12;
        }
        
        b(runtime12, attributes12);
        XmlQueryRuntime runtime13 = runtime;
        XmlQueryNodeSequence attributes13 = default(XmlQueryNodeSequence);
        attributes13 = XmlQueryNodeSequence.CreateOrReuse(attributes13);
        XmlQueryNodeSequence target13 = attributes13;
        XPathNavigator navigator13 = default(XPathNavigator);
        navigator13 = SyncToNavigator(navigator13, context);
        if (navigator13.MoveToAttribute(runtime.GetAtomizedName(219), runtime.GetAtomizedName(1)))
        {
            target13.AddClone(navigator13);
            target13 = attributes13;
        }
        
        // Unlike bk, this routine passes 219 to b, and the same change applies to 220 and 221
        // below.
        b(runtime13, attributes13);
        XmlQueryRuntime runtime14 = runtime;
        XmlQueryNodeSequence attributes14 = default(XmlQueryNodeSequence);
        attributes14 = XmlQueryNodeSequence.CreateOrReuse(attributes14);
        XmlQueryNodeSequence target14 = attributes14;
        XPathNavigator navigator14 = default(XPathNavigator);
        navigator14 = SyncToNavigator(navigator14, context);
        if (navigator14.MoveToAttribute(runtime.GetAtomizedName(220), runtime.GetAtomizedName(1)))
        {
            target14.AddClone(navigator14);
            target14 = attributes14;
        }
        
        b(runtime14, attributes14);
        XmlQueryRuntime runtime15 = runtime;
        XmlQueryNodeSequence attributes15 = default(XmlQueryNodeSequence);
        attributes15 = XmlQueryNodeSequence.CreateOrReuse(attributes15);
        XmlQueryNodeSequence target15 = attributes15;
        XPathNavigator navigator15 = default(XPathNavigator);
        navigator15 = SyncToNavigator(navigator15, context);
        if (navigator15.MoveToAttribute(runtime.GetAtomizedName(221), runtime.GetAtomizedName(1)))
        {
            target15.AddClone(navigator15);
            target15 = attributes15;
        }
        
        b(runtime15, attributes15);
        XmlQueryRuntime runtime16 = runtime;
        XmlQueryNodeSequence attributes16 = default(XmlQueryNodeSequence);
        attributes16 = XmlQueryNodeSequence.CreateOrReuse(attributes16);
        XmlQueryNodeSequence target16 = attributes16;
        XPathNavigator navigator16 = default(XPathNavigator);
        navigator16 = SyncToNavigator(navigator16, context);
        if (navigator16.MoveToAttribute(runtime.GetAtomizedName(222), runtime.GetAtomizedName(1)))
        {
            target16.AddClone(navigator16);
            target16 = attributes16;
        }
        
        // Name 222 closes the list with a call to b, the same as the last step of bk.
        b(runtime16, attributes16);
    }
    
    /// <summary>
    /// Passes attributes 34, 224 and 225 to b, in that order. It then calls ey once for each child
    /// element of context named 226 in namespace 227, and afterwards once for each child named 196
    /// in the same namespace.
    /// </summary>
    private static void bn(XmlQueryRuntime runtime, XPathNavigator context)
    {
        XmlQueryOutput output = runtime.Output;
        XmlQueryRuntime runtime1 = runtime;
        XmlQueryNodeSequence attributes1 = default(XmlQueryNodeSequence);
        attributes1 = XmlQueryNodeSequence.CreateOrReuse(attributes1);
        XmlQueryNodeSequence target1 = attributes1;
        XPathNavigator navigator1 = default(XPathNavigator);
        navigator1 = SyncToNavigator(navigator1, context);
        // Name 34 is looked up with the same namespace index 1 as every other attribute in this
        // file.
        if (navigator1.MoveToAttribute(runtime.GetAtomizedName(34), runtime.GetAtomizedName(1)))
        {
            target1.AddClone(navigator1);
            target1 = attributes1;
        }
        
        b(runtime1, attributes1);
        XmlQueryRuntime runtime2 = runtime;
        XmlQueryNodeSequence attributes2 = default(XmlQueryNodeSequence);
        attributes2 = XmlQueryNodeSequence.CreateOrReuse(attributes2);
        XmlQueryNodeSequence target2 = attributes2;
        XPathNavigator navigator2 = default(XPathNavigator);
        navigator2 = SyncToNavigator(navigator2, context);
        if (navigator2.MoveToAttribute(runtime.GetAtomizedName(224), runtime.GetAtomizedName(1)))
        {
            target2.AddClone(navigator2);
            target2 = attributes2;
        }
        
        b(runtime2, attributes2);
        XmlQueryRuntime runtime3 = runtime;
        XmlQueryNodeSequence attributes3 = default(XmlQueryNodeSequence);
        attributes3 = XmlQueryNodeSequence.CreateOrReuse(attributes3);
        XmlQueryNodeSequence target3 = attributes3;
        XPathNavigator navigator3 = default(XPathNavigator);
        navigator3 = SyncToNavigator(navigator3, context);
        if (navigator3.MoveToAttribute(runtime.GetAtomizedName(225), runtime.GetAtomizedName(1)))
        {
            target3.AddClone(navigator3);
            target3 = attributes3;
        }
        
        // All three attribute calls finish before any child element is visited, so b always sees
        // these attributes before ey runs.
        b(runtime3, attributes3);
        ElementContentIterator children1 = default(ElementContentIterator);
        // ElementContentIterator visits only the direct element children of context whose local
        // name and namespace both match. It is a struct, so Create initializes the default value
        // in place.
        children1.Create(context, runtime.GetAtomizedName(226), runtime.GetAtomizedName(227));
        while (true)
        {
            // MoveNext returns false once no further matching child remains, which ends the loop.
            // If there are no matching children, ey is never called.
            if (!children1.MoveNext()) break;
            // Current is the iterator's navigator on the matched child, and ey receives it with
            // the same runtime, one child at a time in document order.
            ey(runtime, children1.Current);
        }
        
        ElementContentIterator children2 = default(ElementContentIterator);
        // This second pass starts only after the first loop ends. All children named 226 reach ey
        // before any child named 196, even if the two kinds are interleaved in the document, so
        // merging the loops would change that order.
        children2.Create(context, runtime.GetAtomizedName(196), runtime.GetAtomizedName(227));
        while (true)
        {
            if (!children2.MoveNext()) break;
            // Each matching child named 196 reaches ey the same way as in the first loop; with no
            // such child, the routine ends without another call.
            ey(runtime, children2.Current);
        }
        
    }
}
