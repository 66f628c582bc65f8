public static partial class calnebex {
    /// <summary>
    /// Writes output for three attributes of nav, in order: atomized-name indexes 61, 10 and 62,
    /// all in namespace index 1. The first two go to b and the third to c. bz calls this for
    /// elements whose name matches the index pair 57 and 231. Each attribute gets its own sequence,
    /// so b and c are called even when the attribute is missing; the sequence is then empty.
    /// </summary>
    private static void bt(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator nav) {
      System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
      System.Xml.Xsl.Runtime.XmlQueryRuntime firstRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence firstSequence = null;
      // CreateOrReuse is given null here, so each attribute step builds a fresh sequence and none
      // is shared between the three steps.
      firstSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(firstSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence firstTarget = firstSequence;
      System.Xml.XPath.XPathNavigator firstCursor = null;
        // Each step syncs its own cursor from nav before looking up its attribute, so the three
        // lookups do not share a cursor.
        firstCursor = SyncToNavigator(firstCursor, nav);
        // If the attribute exists, its clone becomes the only item of the sequence; otherwise the
        // sequence stays empty. For example, an element lacking attribute 61 still triggers b,
        // with zero items.
        if (firstCursor.MoveToAttribute(s.GetAtomizedName(61), s.GetAtomizedName(1)))
        {
          firstTarget.AddClone(firstCursor);
          firstTarget = firstSequence;
        }
      // b runs before the next attribute is looked up, so whatever it writes to the runtime's
      // output comes before anything written for attribute 10.
      b(firstRuntime, firstSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime secondRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence secondSequence = null;
      secondSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(secondSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence secondTarget = secondSequence;
      System.Xml.XPath.XPathNavigator secondCursor = null;
        secondCursor = SyncToNavigator(secondCursor, nav);
        if (secondCursor.MoveToAttribute(s.GetAtomizedName(10), s.GetAtomizedName(1)))
        {
          secondTarget.AddClone(secondCursor);
          secondTarget = secondSequence;
        }
      // Attribute 10 also goes to b, and only after the first step's call has returned.
      b(secondRuntime, secondSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime thirdRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence thirdSequence = null;
      thirdSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(thirdSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence thirdTarget = thirdSequence;
      System.Xml.XPath.XPathNavigator thirdCursor = null;
        thirdCursor = SyncToNavigator(thirdCursor, nav);
        if (thirdCursor.MoveToAttribute(s.GetAtomizedName(62), s.GetAtomizedName(1)))
        {
          thirdTarget.AddClone(thirdCursor);
          thirdTarget = thirdSequence;
        }
      // The third attribute goes to c rather than b. bt itself visits no children of nav; only
      // these three attribute steps run here.
      c(thirdRuntime, thirdSequence);
    }
    /// <summary>
    /// Covers only the first of bt's steps: attribute 61 in namespace index 1 is collected and
    /// passed to b. bz selects this for elements matching the index pair 58 and 231. As in bt, a
    /// missing attribute still calls b, with an empty sequence, and the element's children are not
    /// visited by this method.
    /// </summary>
    private static void bu(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator nav) {
      System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
      System.Xml.Xsl.Runtime.XmlQueryRuntime firstRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence firstSequence = null;
      firstSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(firstSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence firstTarget = firstSequence;
      System.Xml.XPath.XPathNavigator firstCursor = null;
        firstCursor = SyncToNavigator(firstCursor, nav);
        if (firstCursor.MoveToAttribute(s.GetAtomizedName(61), s.GetAtomizedName(1)))
        {
          firstTarget.AddClone(firstCursor);
          firstTarget = firstSequence;
        }
      b(firstRuntime, firstSequence);
    }
    /// <summary>
    /// Applies bz to every element child of nav in document order, so each child is dispatched by
    /// its own name. Text, comment and other non-element children are skipped here and write
    /// nothing. bz selects this for elements matching the index pair 256 and 231.
    /// </summary>
    private static void bv(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator nav) {
      System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
      System.Xml.Xsl.Runtime.NodeKindContentIterator elements = default(System.Xml.Xsl.Runtime.NodeKindContentIterator);

      // The iterator is a struct declared with default and set up in place here; Create has to run
      // before the first MoveNext.
      elements.Create(nav, System.Xml.XPath.XPathNodeType.Element);
      while (elements.MoveNext()) {
        // Each child gets a full dispatch, so an unmatched child element falls to bz's default
        // branch and its own children are processed in turn.
        bz(s, elements.Current);
      }
    }
    /// <summary>
    /// Writes ten attributes of one node, atomized-name indexes 63 through 72 in namespace index 1,
    /// in ascending order: 63 goes to b, 64 to 68 go to c, and 69 to 72 go to b. bz selects this
    /// for elements matching the index pair 247 and 231. Each attribute is a separate sequence of
    /// zero or one items. The calls run strictly one after another, so output follows this index
    /// order whatever order the attributes have in the source.
    /// </summary>
    private static void bw(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator nav) {
      System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
      System.Xml.Xsl.Runtime.XmlQueryRuntime firstRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence firstSequence = null;
      firstSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(firstSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence firstTarget = firstSequence;
      System.Xml.XPath.XPathNavigator firstCursor = null;
        firstCursor = SyncToNavigator(firstCursor, nav);
        if (firstCursor.MoveToAttribute(s.GetAtomizedName(63), s.GetAtomizedName(1)))
        {
          firstTarget.AddClone(firstCursor);
          firstTarget = firstSequence;
        }
      // Attribute 63 goes to b here, while bx sends the same attribute to c; the two methods do
      // not route the attributes alike.
      b(firstRuntime, firstSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime secondRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence secondSequence = null;
      secondSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(secondSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence secondTarget = secondSequence;
      System.Xml.XPath.XPathNavigator secondCursor = null;
        secondCursor = SyncToNavigator(secondCursor, nav);
        if (secondCursor.MoveToAttribute(s.GetAtomizedName(64), s.GetAtomizedName(1)))
        {
          secondTarget.AddClone(secondCursor);
          secondTarget = secondSequence;
        }
      // Attributes 64 through 68 are all passed to c, each in its own call.
      c(secondRuntime, secondSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime thirdRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence thirdSequence = null;
      thirdSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(thirdSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence thirdTarget = thirdSequence;
      System.Xml.XPath.XPathNavigator thirdCursor = null;
        thirdCursor = SyncToNavigator(thirdCursor, nav);
        if (thirdCursor.MoveToAttribute(s.GetAtomizedName(65), s.GetAtomizedName(1)))
        {
          thirdTarget.AddClone(thirdCursor);
          thirdTarget = thirdSequence;
        }
      c(thirdRuntime, thirdSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime fourthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence fourthSequence = null;
      fourthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(fourthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence fourthTarget = fourthSequence;
      System.Xml.XPath.XPathNavigator fourthCursor = null;
        fourthCursor = SyncToNavigator(fourthCursor, nav);
        if (fourthCursor.MoveToAttribute(s.GetAtomizedName(66), s.GetAtomizedName(1)))
        {
          fourthTarget.AddClone(fourthCursor);
          fourthTarget = fourthSequence;
        }
      c(fourthRuntime, fourthSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime fifthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence fifthSequence = null;
      fifthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(fifthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence fifthTarget = fifthSequence;
      System.Xml.XPath.XPathNavigator fifthCursor = null;
        fifthCursor = SyncToNavigator(fifthCursor, nav);
        if (fifthCursor.MoveToAttribute(s.GetAtomizedName(67), s.GetAtomizedName(1)))
        {
          fifthTarget.AddClone(fifthCursor);
          fifthTarget = fifthSequence;
        }
      c(fifthRuntime, fifthSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime sixthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence sixthSequence = null;
      sixthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sixthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence sixthTarget = sixthSequence;
      System.Xml.XPath.XPathNavigator sixthCursor = null;
        sixthCursor = SyncToNavigator(sixthCursor, nav);
        if (sixthCursor.MoveToAttribute(s.GetAtomizedName(68), s.GetAtomizedName(1)))
        {
          sixthTarget.AddClone(sixthCursor);
          sixthTarget = sixthSequence;
        }
      c(sixthRuntime, sixthSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime seventhRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence seventhSequence = null;
      seventhSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(seventhSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence seventhTarget = seventhSequence;
      System.Xml.XPath.XPathNavigator seventhCursor = null;
        seventhCursor = SyncToNavigator(seventhCursor, nav);
        if (seventhCursor.MoveToAttribute(s.GetAtomizedName(69), s.GetAtomizedName(1)))
        {
          seventhTarget.AddClone(seventhCursor);
          seventhTarget = seventhSequence;
        }
      // From attribute 69 on, routing goes back to b for the four remaining attributes, 69 to 72.
      b(seventhRuntime, seventhSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime eighthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence eighthSequence = null;
      eighthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(eighthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence eighthTarget = eighthSequence;
      System.Xml.XPath.XPathNavigator eighthCursor = null;
        eighthCursor = SyncToNavigator(eighthCursor, nav);
        if (eighthCursor.MoveToAttribute(s.GetAtomizedName(70), s.GetAtomizedName(1)))
        {
          eighthTarget.AddClone(eighthCursor);
          eighthTarget = eighthSequence;
        }
      b(eighthRuntime, eighthSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime ninthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence ninthSequence = null;
      ninthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(ninthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence ninthTarget = ninthSequence;
      System.Xml.XPath.XPathNavigator ninthCursor = null;
        ninthCursor = SyncToNavigator(ninthCursor, nav);
        if (ninthCursor.MoveToAttribute(s.GetAtomizedName(71), s.GetAtomizedName(1)))
        {
          ninthTarget.AddClone(ninthCursor);
          ninthTarget = ninthSequence;
        }
      b(ninthRuntime, ninthSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime tenthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence tenthSequence = null;
      tenthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(tenthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence tenthTarget = tenthSequence;
      System.Xml.XPath.XPathNavigator tenthCursor = null;
        tenthCursor = SyncToNavigator(tenthCursor, nav);
        if (tenthCursor.MoveToAttribute(s.GetAtomizedName(72), s.GetAtomizedName(1)))
        {
          tenthTarget.AddClone(tenthCursor);
          tenthTarget = tenthSequence;
        }
      b(tenthRuntime, tenthSequence);
    }
    /// <summary>
    /// Uses the same ten attribute indexes as bw, but gathers each one across every node in Nodo:
    /// each sequence holds that attribute from each node that has it, in list order. Routing
    /// differs from bw: 63 to 70 go to c, 71 goes to b and 72 goes to c. An empty Nodo still makes
    /// all ten calls, each with an empty sequence.
    /// </summary>
    private static void bx(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Collections.Generic.IList<System.Xml.XPath.XPathNavigator> Nodo) {
      System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
      System.Xml.Xsl.Runtime.XmlQueryRuntime firstRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence firstSequence = null;
      firstSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(firstSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence firstTarget = firstSequence;
      System.Xml.XPath.XPathNavigator firstCursor = null;
          // Example: with three nodes where the first and third carry attribute 63, the sequence
          // ends with two items, the first node's before the third's. The second node adds
          // nothing.
          for (int firstIndex = 0; firstIndex < Nodo.Count; firstIndex++)
          {
            // The same cursor variable is synced to each list node in turn before that node's
            // attribute lookup.
            firstCursor = SyncToNavigator(firstCursor, Nodo[firstIndex]);
            if (firstCursor.MoveToAttribute(s.GetAtomizedName(63), s.GetAtomizedName(1)))
            {
              firstTarget.AddClone(firstCursor);
              firstTarget = firstSequence;
            }
          }
      // c receives the whole gathered sequence once, not once per node.
      c(firstRuntime, firstSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime secondRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence secondSequence = null;
      secondSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(secondSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence secondTarget = secondSequence;
      System.Xml.XPath.XPathNavigator secondCursor = null;
          for (int secondIndex = 0; secondIndex < Nodo.Count; secondIndex++)
          {
            secondCursor = SyncToNavigator(secondCursor, Nodo[secondIndex]);
            if (secondCursor.MoveToAttribute(s.GetAtomizedName(64), s.GetAtomizedName(1)))
            {
              secondTarget.AddClone(secondCursor);
              secondTarget = secondSequence;
            }
          }
      c(secondRuntime, secondSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime thirdRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence thirdSequence = null;
      thirdSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(thirdSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence thirdTarget = thirdSequence;
      System.Xml.XPath.XPathNavigator thirdCursor = null;
          for (int thirdIndex = 0; thirdIndex < Nodo.Count; thirdIndex++)
          {
            thirdCursor = SyncToNavigator(thirdCursor, Nodo[thirdIndex]);
            if (thirdCursor.MoveToAttribute(s.GetAtomizedName(65), s.GetAtomizedName(1)))
            {
              thirdTarget.AddClone(thirdCursor);
              thirdTarget = thirdSequence;
            }
          }
      c(thirdRuntime, thirdSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime fourthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence fourthSequence = null;
      fourthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(fourthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence fourthTarget = fourthSequence;
      System.Xml.XPath.XPathNavigator fourthCursor = null;
          for (int fourthIndex = 0; fourthIndex < Nodo.Count; fourthIndex++)
          {
            fourthCursor = SyncToNavigator(fourthCursor, Nodo[fourthIndex]);
            if (fourthCursor.MoveToAttribute(s.GetAtomizedName(66), s.GetAtomizedName(1)))
            {
              fourthTarget.AddClone(fourthCursor);
              fourthTarget = fourthSequence;
            }
          }
      c(fourthRuntime, fourthSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime fifthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence fifthSequence = null;
      fifthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(fifthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence fifthTarget = fifthSequence;
      System.Xml.XPath.XPathNavigator fifthCursor = null;
          for (int fifthIndex = 0; fifthIndex < Nodo.Count; fifthIndex++)
          {
            fifthCursor = SyncToNavigator(fifthCursor, Nodo[fifthIndex]);
            if (fifthCursor.MoveToAttribute(s.GetAtomizedName(67), s.GetAtomizedName(1)))
            {
              fifthTarget.AddClone(fifthCursor);
              fifthTarget = fifthSequence;
            }
          }
      c(fifthRuntime, fifthSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime sixthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence sixthSequence = null;
      sixthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sixthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence sixthTarget = sixthSequence;
      System.Xml.XPath.XPathNavigator sixthCursor = null;
          for (int sixthIndex = 0; sixthIndex < Nodo.Count; sixthIndex++)
          {
            sixthCursor = SyncToNavigator(sixthCursor, Nodo[sixthIndex]);
            if (sixthCursor.MoveToAttribute(s.GetAtomizedName(68), s.GetAtomizedName(1)))
            {
              sixthTarget.AddClone(sixthCursor);
              sixthTarget = sixthSequence;
            }
          }
      c(sixthRuntime, sixthSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime seventhRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence seventhSequence = null;
      seventhSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(seventhSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence seventhTarget = seventhSequence;
      System.Xml.XPath.XPathNavigator seventhCursor = null;
          for (int seventhIndex = 0; seventhIndex < Nodo.Count; seventhIndex++)
          {
            seventhCursor = SyncToNavigator(seventhCursor, Nodo[seventhIndex]);
            if (seventhCursor.MoveToAttribute(s.GetAtomizedName(69), s.GetAtomizedName(1)))
            {
              seventhTarget.AddClone(seventhCursor);
              seventhTarget = seventhSequence;
            }
          }
      c(seventhRuntime, seventhSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime eighthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence eighthSequence = null;
      eighthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(eighthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence eighthTarget = eighthSequence;
      System.Xml.XPath.XPathNavigator eighthCursor = null;
          for (int eighthIndex = 0; eighthIndex < Nodo.Count; eighthIndex++)
          {
            eighthCursor = SyncToNavigator(eighthCursor, Nodo[eighthIndex]);
            if (eighthCursor.MoveToAttribute(s.GetAtomizedName(70), s.GetAtomizedName(1)))
            {
              eighthTarget.AddClone(eighthCursor);
              eighthTarget = eighthSequence;
            }
          }
      c(eighthRuntime, eighthSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime ninthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence ninthSequence = null;
      ninthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(ninthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence ninthTarget = ninthSequence;
      System.Xml.XPath.XPathNavigator ninthCursor = null;
          for (int ninthIndex = 0; ninthIndex < Nodo.Count; ninthIndex++)
          {
            ninthCursor = SyncToNavigator(ninthCursor, Nodo[ninthIndex]);
            if (ninthCursor.MoveToAttribute(s.GetAtomizedName(71), s.GetAtomizedName(1)))
            {
              ninthTarget.AddClone(ninthCursor);
              ninthTarget = ninthSequence;
            }
          }
      // Attribute 71 is the only one this method passes to b; every other attribute here goes to
      // c.
      b(ninthRuntime, ninthSequence);
      System.Xml.Xsl.Runtime.XmlQueryRuntime tenthRuntime = s;
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence tenthSequence = null;
      tenthSequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(tenthSequence);
      System.Xml.Xsl.Runtime.XmlQueryNodeSequence tenthTarget = tenthSequence;
      System.Xml.XPath.XPathNavigator tenthCursor = null;
          for (int tenthIndex = 0; tenthIndex < Nodo.Count; tenthIndex++)
          {
            tenthCursor = SyncToNavigator(tenthCursor, Nodo[tenthIndex]);
            if (tenthCursor.MoveToAttribute(s.GetAtomizedName(72), s.GetAtomizedName(1)))
            {
              tenthTarget.AddClone(tenthCursor);
              tenthTarget = tenthSequence;
            }
          }
      // The last attribute, 72, goes to c, whereas bw passes it to b.
      c(tenthRuntime, tenthSequence);
    }
    /// <summary>
    /// Picks the handler for one node and calls it. Elements are matched by qualified name, and the
    /// document root always goes to bj. Anything else takes a default path that recurses into
    /// children, writes the node's value, or writes nothing. bv and that default path both call
    /// back into bz, so a whole subtree is walked by repeated dispatch.
    /// </summary>
    private static void bz(System.Xml.Xsl.Runtime.XmlQueryRuntime s, System.Xml.XPath.XPathNavigator nav) {
      System.Xml.Xsl.Runtime.XmlQueryOutput output = s.Output;
      int templateIndex;
      // templateIndex holds the selected handler number; -1 means no handler applies.
      switch (nav.NodeType) {
      case System.Xml.XPath.XPathNodeType.Element:
        // IsQNameEqual compares nav's name with a pair of atomized-name indexes, here local name
        // 247 in namespace 231. The tests run top to bottom and the first match wins. The same
        // local index can appear with different namespace indexes (111 appears with 231, 157 and
        // 110), so the namespace index is what tells those names apart.
        if (s.IsQNameEqual(nav, 247, 231)) {
          templateIndex = 67;
        } else if (s.IsQNameEqual(nav, 256, 231)) {
          templateIndex = 66;
        } else if (s.IsQNameEqual(nav, 58, 231)) {
          templateIndex = 65;
        } else if (s.IsQNameEqual(nav, 57, 231)) {
          templateIndex = 64;
        } else if (s.IsQNameEqual(nav, 95, 231)) {
          templateIndex = 63;
        } else if (s.IsQNameEqual(nav, 246, 231)) {
          templateIndex = 62;
        } else if (s.IsQNameEqual(nav, 8, 231)) {
          templateIndex = 61;
        } else if (s.IsQNameEqual(nav, 59, 231)) {
          templateIndex = 60;
        } else if (s.IsQNameEqual(nav, 245, 231)) {
          templateIndex = 59;
        } else if (s.IsQNameEqual(nav, 5, 231)) {
          templateIndex = 58;
        } else if (s.IsQNameEqual(nav, 111, 231)) {
          templateIndex = 57;
        } else if (s.IsQNameEqual(nav, 109, 231)) {
          templateIndex = 56;
        } else if (s.IsQNameEqual(nav, 230, 231)) {
          templateIndex = 55;
        } else if (s.IsQNameEqual(nav, 226, 157)) {
          templateIndex = 54;
        } else if (s.IsQNameEqual(nav, 161, 157)) {
          templateIndex = 53;
        } else if (s.IsQNameEqual(nav, 221, 157)) {
          templateIndex = 52;
        } else if (s.IsQNameEqual(nav, 220, 157)) {
          templateIndex = 51;
        } else if (s.IsQNameEqual(nav, 218, 157)) {
          templateIndex = 50;
        } else if (s.IsQNameEqual(nav, 160, 157)) {
          templateIndex = 49;
        } else if (s.IsQNameEqual(nav, 216, 157)) {
          templateIndex = 48;
        } else if (s.IsQNameEqual(nav, 159, 157)) {
          templateIndex = 47;
        } else if (s.IsQNameEqual(nav, 194, 157)) {
          templateIndex = 46;
        } else if (s.IsQNameEqual(nav, 193, 157)) {
          templateIndex = 45;
        } else if (s.IsQNameEqual(nav, 200, 157)) {
          templateIndex = 44;
        } else if (s.IsQNameEqual(nav, 199, 157)) {
          templateIndex = 43;
        } else if (s.IsQNameEqual(nav, 192, 157)) {
          templateIndex = 42;
        } else if (s.IsQNameEqual(nav, 158, 157)) {
          templateIndex = 41;
        } else if (s.IsQNameEqual(nav, 184, 157)) {
          templateIndex = 40;
        } else if (s.IsQNameEqual(nav, 111, 157)) {
          templateIndex = 39;
        } else if (s.IsQNameEqual(nav, 164, 157)) {
          templateIndex = 38;
        } else if (s.IsQNameEqual(nav, 109, 157)) {
          templateIndex = 37;
        } else if (s.IsQNameEqual(nav, 257, 157)) {
          templateIndex = 36;
        } else if (s.IsQNameEqual(nav, 148, 145)) {
          templateIndex = 35;
        } else if (s.IsQNameEqual(nav, 144, 145)) {
          templateIndex = 34;
        } else if (s.IsQNameEqual(nav, 258, 145)) {
          templateIndex = 33;
        } else if (s.IsQNameEqual(nav, 136, 110)) {
          templateIndex = 32;
        } else if (s.IsQNameEqual(nav, 119, 110)) {
          templateIndex = 31;
        } else if (s.IsQNameEqual(nav, 118, 110)) {
          templateIndex = 30;
        } else if (s.IsQNameEqual(nav, 113, 110)) {
          templateIndex = 29;
        } else if (s.IsQNameEqual(nav, 112, 110)) {
          templateIndex = 28;
        } else if (s.IsQNameEqual(nav, 111, 110)) {
          templateIndex = 27;
        } else if (s.IsQNameEqual(nav, 109, 110)) {
          templateIndex = 26;
        } else if (s.IsQNameEqual(nav, 259, 110)) {
          templateIndex = 25;
        } else if (s.IsQNameEqual(nav, 95, 94)) {
          templateIndex = 24;
        } else if (s.IsQNameEqual(nav, 5, 94)) {
          templateIndex = 23;
        } else if (s.IsQNameEqual(nav, 260, 94)) {
          templateIndex = 22;
        } else if (s.IsQNameEqual(nav, 85, 86)) {
          templateIndex = 21;
        } else if (s.IsQNameEqual(nav, 261, 86)) {
          templateIndex = 20;
        } else if (s.IsQNameEqual(nav, 262, 263)) {
          templateIndex = 19;
        } else if (s.IsQNameEqual(nav, 57, 80)) {
          templateIndex = 18;
        } else if (s.IsQNameEqual(nav, 264, 80)) {
          templateIndex = 17;
        } else if (s.IsQNameEqual(nav, 265, 266)) {
          templateIndex = 16;
        } else if (s.IsQNameEqual(nav, 55, 56)) {
          templateIndex = 15;
        } else if (s.IsQNameEqual(nav, 58, 56)) {
          templateIndex = 14;
        } else if (s.IsQNameEqual(nav, 57, 56)) {
          templateIndex = 13;
        } else if (s.IsQNameEqual(nav, 8, 56)) {
          templateIndex = 12;
        } else if (s.IsQNameEqual(nav, 59, 56)) {
          templateIndex = 11;
        } else if (s.IsQNameEqual(nav, 267, 56)) {
          templateIndex = 10;
        } else if (s.IsQNameEqual(nav, 268, 48)) {
          templateIndex = 9;
        } else if (s.IsQNameEqual(nav, 269, 34)) {
          templateIndex = 8;
        } else if (s.IsQNameEqual(nav, 270, 28)) {
          templateIndex = 7;
        } else if (s.IsQNameEqual(nav, 271, 272)) {
          templateIndex = 6;
        } else if (s.IsQNameEqual(nav, 273, 274)) {
          templateIndex = 5;
        } else if (s.IsQNameEqual(nav, 8, 6)) {
          templateIndex = 4;
        } else if (s.IsQNameEqual(nav, 7, 6)) {
          templateIndex = 3;
        } else if (s.IsQNameEqual(nav, 18, 6)) {
          templateIndex = 2;
        } else if (s.IsQNameEqual(nav, 5, 6)) {
          templateIndex = 1;
        } else if (s.IsQNameEqual(nav, 275, 6)) {
          templateIndex = 0;
        } else {
          templateIndex = -1;
        }
        break;
      // The root node needs no name test: it always maps to 68 and so to bj.
      case System.Xml.XPath.XPathNodeType.Root:
        templateIndex = 68;
        break;
      // Attribute, text, whitespace, comment, processing-instruction and namespace nodes all get
      // -1 here; the default branch then separates them by node kind.
      default:
        templateIndex = -1;
        break;
      }
      // Only the default branch uses this iterator. It is declared before the switch as a default
      // struct and created only on that path.
      System.Xml.Xsl.Runtime.ContentIterator children = default(System.Xml.Xsl.Runtime.ContentIterator);
      // Each index calls exactly one handler and returns. The case numbers mostly follow the
      // handler names in letter order, but not always: 39 calls at, 55 calls bk and 68 calls bj.
      // Match a case by its number, not by where the name falls in the alphabet.
      switch (templateIndex) {
      case 0:
        e(s, nav);
        return;
      case 1:
        f(s, nav);
        return;
      case 2:
        g(s, nav);
        return;
      case 3:
        h(s, nav);
        return;
      case 4:
        i(s, nav);
        return;
      case 5:
        j(s, nav);
        return;
      case 6:
        k(s, nav);
        return;
      case 7:
        l(s, nav);
        return;
      case 8:
        m(s, nav);
        return;
      case 9:
        n(s, nav);
        return;
      case 10:
        o(s, nav);
        return;
      case 11:
        p(s, nav);
        return;
      case 12:
        q(s, nav);
        return;
      case 13:
        r(s, nav);
        return;
      case 14:
        t(s, nav);
        return;
      case 15:
        u(s, nav);
        return;
      case 16:
        v(s, nav);
        return;
      case 17:
        w(s, nav);
        return;
      case 18:
        x(s, nav);
        return;
      case 19:
        y(s, nav);
        return;
      case 20:
        z(s, nav);
        return;
      case 21:
        aa(s, nav);
        return;
      case 22:
        ab(s, nav);
        return;
      case 23:
        ac(s, nav);
        return;
      case 24:
        ad(s, nav);
        return;
      case 25:
        ae(s, nav);
        return;
      case 26:
        af(s, nav);
        return;
      case 27:
        ag(s, nav);
        return;
      case 28:
        ah(s, nav);
        return;
      case 29:
        ai(s, nav);
        return;
      case 30:
        aj(s, nav);
        return;
      case 31:
        ak(s, nav);
        return;
      case 32:
        al(s, nav);
        return;
      case 33:
        am(s, nav);
        return;
      case 34:
        an(s, nav);
        return;
      case 35:
        ao(s, nav);
        return;
      case 36:
        ap(s, nav);
        return;
      case 37:
        aq(s, nav);
        return;
      case 38:
        ar(s, nav);
        return;
      case 39:
        at(s, nav);
        return;
      case 40:
        au(s, nav);
        return;
      case 41:
        av(s, nav);
        return;
      case 42:
        aw(s, nav);
        return;
      case 43:
        ax(s, nav);
        return;
      case 44:
        ay(s, nav);
        return;
      case 45:
        az(s, nav);
        return;
      case 46:
        ba(s, nav);
        return;
      case 47:
        bb(s, nav);
        return;
      case 48:
        bc(s, nav);
        return;
      case 49:
        bd(s, nav);
        return;
      case 50:
        be(s, nav);
        return;
      case 51:
        bf(s, nav);
        return;
      case 52:
        bg(s, nav);
        return;
      case 53:
        bh(s, nav);
        return;
      case 54:
        bi(s, nav);
        return;
      case 55:
        bk(s, nav);
        return;
      case 56:
        bl(s, nav);
        return;
      case 57:
        bm(s, nav);
        return;
      case 58:
        bn(s, nav);
        return;
      case 59:
        bo(s, nav);
        return;
      case 60:
        bp(s, nav);
        return;
      case 61:
        bq(s, nav);
        return;
      case 62:
        br(s, nav);
        return;
      case 63:
        bs(s, nav);
        return;
      case 64:
        // Indexes 64 to 67 lead to bt, bu, bv and bw, the attribute and child handlers in this
        // file.
        bt(s, nav);
        return;
      case 65:
        bu(s, nav);
        return;
      case 66:
        bv(s, nav);
        return;
      case 67:
        bw(s, nav);
        return;
      case 68:
        bj(s, nav);
        return;
      default:
        // Mask 508 has bits 2 to 8 set, so among the kinds a navigator reports, the test is zero
        // only for Root and Element. Root already went to bj, so only unmatched elements reach
        // this branch, and each of their children is dispatched through bz. Example: Element has
        // value 1, 1 << 1 is 2, and 2 & 508 is 0.
        if ((1 << (int) nav.NodeType & 508) == 0) {

          children.Create(nav);
          while (children.MoveNext()) {
            bz(s, children.Current);
          }
        } else if ((1 << (int) nav.NodeType & 395) == 0) {
          output.WriteString(nav.Value);
        }
        // Namespace, processing-instruction and comment nodes return here without writing
        // anything.
        return;
      }
    }
  }
