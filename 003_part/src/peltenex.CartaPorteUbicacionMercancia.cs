public static partial class peltenex {

	/// <summary>
	/// Reads twelve attributes of context, one per block, and hands each to b or c as a node
	/// sequence that holds zero or one node. It then walks the child elements selected by rows and
	/// does the same for ten attributes of each child. Nothing is returned: all the work is in the
	/// calls, and they run in the order written here. Every attribute lookup uses the namespace
	/// from GetAtomizedName(1).
	/// </summary>
	private static void di(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
		{
			// There is no earlier sequence to reuse here, so CreateOrReuse(null) makes a new one.
			// It lives only inside this block, so no other block can see or change it.
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			// The navigator returned here, not context itself, is the one moved onto the
			// attribute. Each block starts again from context, so every attribute is looked up on
			// the element and never relative to the attribute found by the block before.
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			// MoveToAttribute returns false when the element lacks this attribute. The sequence
			// then stays empty, and b is still called. Example: an element that has the attribute
			// named by 376 gives b a one-node sequence; an element without it gives b an empty
			// one.
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(376), runtime.GetAtomizedName(1))) {
				// AddClone stores a copy of the navigator's position, so the node held in the
				// sequence stays fixed even if this navigator is moved again.
				sequence.AddClone(navigator);
			}
			// Whether the attribute was found or not, the call still happens. The target is fixed
			// per attribute: 376 goes to b, and the next block sends 377 to c.
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(377), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(378), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(379), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(283), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			// Names 283 and 284 come from outside the 376–385 run that surrounds them, but they
			// are read the same way, on context and in namespace 1. Their place in this sequence
			// only sets when their calls happen.
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(284), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(380), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(381), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(382), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(383), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			// Of the twelve direct attributes, only 376, 378 and this one, 383, go to b. The other
			// nine go to c.
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(384), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(385), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		// rows visits the direct child elements of context whose local name comes from 282, in the
		// namespace from 373. ElementContentIterator is a struct, so Create must run on it before
		// the first MoveNext. If no child matches, the loop body never runs and only the twelve
		// calls above take place.
		System.Xml.Xsl.Runtime.ElementContentIterator rows = default(System.Xml.Xsl.Runtime.ElementContentIterator);
		rows.Create(context, runtime.GetAtomizedName(282), runtime.GetAtomizedName(373));
		// The ten sequence and navigator pairs are declared outside the loop so that one pair per
		// attribute serves every row. Each starts as null, is created on the first row, and is
		// passed back in on each later row.
		System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence1 = null;
		System.Xml.XPath.XPathNavigator navigator1 = null;
		System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence2 = null;
		System.Xml.XPath.XPathNavigator navigator2 = null;
		System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence3 = null;
		System.Xml.XPath.XPathNavigator navigator3 = null;
		System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence4 = null;
		System.Xml.XPath.XPathNavigator navigator4 = null;
		System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence5 = null;
		System.Xml.XPath.XPathNavigator navigator5 = null;
		System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence6 = null;
		System.Xml.XPath.XPathNavigator navigator6 = null;
		System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence7 = null;
		System.Xml.XPath.XPathNavigator navigator7 = null;
		System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence8 = null;
		System.Xml.XPath.XPathNavigator navigator8 = null;
		System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence9 = null;
		System.Xml.XPath.XPathNavigator navigator9 = null;
		System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence10 = null;
		System.Xml.XPath.XPathNavigator navigator10 = null;
		// For each matching child, ten of its attributes are read in a fixed order. Example: with
		// two matching children this loop makes twenty calls, ten per child, all after the twelve
		// direct calls above.
		while (rows.MoveNext()) {
			// On the first row sequence1 is null and a new sequence is made. On later rows
			// CreateOrReuse clears the old sequence before returning it, so a row that lacks this
			// attribute passes an empty sequence, not the node left from the previous row.
			sequence1 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence1);
			// navigator1 must be brought back to rows.Current on every row, because the previous
			// row's MoveToAttribute left it on an attribute of that earlier child. Without this
			// step, the lookup would start from the wrong node.
			navigator1 = SyncToNavigator(navigator1, rows.Current);
			if (navigator1.MoveToAttribute(runtime.GetAtomizedName(186), runtime.GetAtomizedName(1))) {
				sequence1.AddClone(navigator1);
			}
			// c gets zero or one node for each row, exactly as in the direct blocks above, but
			// taken from the current child instead of context.
			c(runtime, sequence1);
			sequence2 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence2);
			navigator2 = SyncToNavigator(navigator2, rows.Current);
			if (navigator2.MoveToAttribute(runtime.GetAtomizedName(286), runtime.GetAtomizedName(1))) {
				sequence2.AddClone(navigator2);
			}
			c(runtime, sequence2);
			sequence3 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence3);
			navigator3 = SyncToNavigator(navigator3, rows.Current);
			if (navigator3.MoveToAttribute(runtime.GetAtomizedName(287), runtime.GetAtomizedName(1))) {
				sequence3.AddClone(navigator3);
			}
			c(runtime, sequence3);
			sequence4 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence4);
			navigator4 = SyncToNavigator(navigator4, rows.Current);
			if (navigator4.MoveToAttribute(runtime.GetAtomizedName(189), runtime.GetAtomizedName(1))) {
				sequence4.AddClone(navigator4);
			}
			c(runtime, sequence4);
			sequence5 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence5);
			navigator5 = SyncToNavigator(navigator5, rows.Current);
			if (navigator5.MoveToAttribute(runtime.GetAtomizedName(190), runtime.GetAtomizedName(1))) {
				sequence5.AddClone(navigator5);
			}
			c(runtime, sequence5);
			sequence6 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence6);
			navigator6 = SyncToNavigator(navigator6, rows.Current);
			if (navigator6.MoveToAttribute(runtime.GetAtomizedName(191), runtime.GetAtomizedName(1))) {
				sequence6.AddClone(navigator6);
			}
			c(runtime, sequence6);
			sequence7 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence7);
			navigator7 = SyncToNavigator(navigator7, rows.Current);
			if (navigator7.MoveToAttribute(runtime.GetAtomizedName(192), runtime.GetAtomizedName(1))) {
				sequence7.AddClone(navigator7);
			}
			c(runtime, sequence7);
			sequence8 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence8);
			navigator8 = SyncToNavigator(navigator8, rows.Current);
			if (navigator8.MoveToAttribute(runtime.GetAtomizedName(193), runtime.GetAtomizedName(1))) {
				sequence8.AddClone(navigator8);
			}
			// Only the last three per-row attributes, 193, 194 and 195, go to b. The first seven
			// all go to c.
			b(runtime, sequence8);
			sequence9 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence9);
			navigator9 = SyncToNavigator(navigator9, rows.Current);
			if (navigator9.MoveToAttribute(runtime.GetAtomizedName(194), runtime.GetAtomizedName(1))) {
				sequence9.AddClone(navigator9);
			}
			b(runtime, sequence9);
			sequence10 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(sequence10);
			navigator10 = SyncToNavigator(navigator10, rows.Current);
			if (navigator10.MoveToAttribute(runtime.GetAtomizedName(195), runtime.GetAtomizedName(1))) {
				sequence10.AddClone(navigator10);
			}
			// After this last call the loop moves to the next matching child. Sequences and
			// navigators are not released between rows but are reused on the next one.
			b(runtime, sequence10);
		}
	}

	/// <summary>
	/// Reads five attributes of context, sending 386, 387 and 389 to b and 388 and 390 to c. It
	/// then passes child elements to eq in five groups, one per local name, all in namespace 373.
	/// Because each group finishes before the next begins, every child named by 285 reaches eq
	/// before any child named by 391, however the children are ordered in the document.
	/// </summary>
	private static void dj(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
		{
			// Same pattern as in di: a fresh one-use sequence per attribute, filled only when the
			// attribute exists.
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(386), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			// b is called even when 386 is missing, and then it receives an empty sequence.
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(387), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(388), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(389), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(390), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			// This iterator visits only direct children of context, not deeper descendants,
			// matching the local name from 285 in the namespace from 373.
			System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
			children.Create(context, runtime.GetAtomizedName(285), runtime.GetAtomizedName(373));
			while (children.MoveNext()) {
				// eq receives each matching child element itself, not an attribute sequence. When
				// no child has this name, eq is not called for this group at all.
				eq(runtime, children.Current);
			}
		}
		{
			// The second group starts only after the first is exhausted. Example: children ordered
			// 391, 285, 391 in the document reach eq as 285, 391, 391.
			System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
			children.Create(context, runtime.GetAtomizedName(391), runtime.GetAtomizedName(373));
			while (children.MoveNext()) {
				eq(runtime, children.Current);
			}
		}
		{
			System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
			children.Create(context, runtime.GetAtomizedName(392), runtime.GetAtomizedName(373));
			while (children.MoveNext()) {
				eq(runtime, children.Current);
			}
		}
		{
			System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
			children.Create(context, runtime.GetAtomizedName(393), runtime.GetAtomizedName(373));
			while (children.MoveNext()) {
				eq(runtime, children.Current);
			}
		}
		{
			// The last group, named by 394, is handled after all the others. Nothing follows it,
			// so the method ends once these children are passed.
			System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
			children.Create(context, runtime.GetAtomizedName(394), runtime.GetAtomizedName(373));
			while (children.MoveNext()) {
				eq(runtime, children.Current);
			}
		}
	}

	/// <summary>
	/// Reads sixteen attributes of context in a fixed order. It sends 395, 397, 15, 398 and 404 to
	/// b, and the other eleven to c, each as a sequence holding zero or one node. It then hands
	/// child elements to eq in four groups by local name, 408 through 411, all in namespace 373.
	/// All attribute calls finish before eq sees any child.
	/// </summary>
	private static void dk(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
		{
			// Each block again starts from context with a new sequence, so a missing attribute
			// affects only its own call.
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(395), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(396), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(397), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			// Names 15 here and 17 further down come from outside the 395–407 run used around
			// them, but they are looked up the same way, on context and in namespace 1.
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(15), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(398), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(17), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(399), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(400), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(401), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(402), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(403), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(404), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			// 404 is the last of the five attributes that go to b. Every later attribute in this
			// method goes to c.
			b(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(405), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(406), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			// Name 288 also comes from outside the surrounding run. Its block follows the same
			// steps and only sets the order of its call.
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(288), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
			System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
			if (navigator.MoveToAttribute(runtime.GetAtomizedName(407), runtime.GetAtomizedName(1))) {
				sequence.AddClone(navigator);
			}
			c(runtime, sequence);
		}
		{
			// The child groups start only after all sixteen attribute calls have run. Example: an
			// element with one child named by 408 and one named by 411 leads to two eq calls, the
			// 408 child first.
			System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
			children.Create(context, runtime.GetAtomizedName(408), runtime.GetAtomizedName(373));
			while (children.MoveNext()) {
				eq(runtime, children.Current);
			}
		}
		{
			System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
			children.Create(context, runtime.GetAtomizedName(409), runtime.GetAtomizedName(373));
			while (children.MoveNext()) {
				eq(runtime, children.Current);
			}
		}
		{
			System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
			children.Create(context, runtime.GetAtomizedName(410), runtime.GetAtomizedName(373));
			while (children.MoveNext()) {
				eq(runtime, children.Current);
			}
		}
		{
			// The group named by 411 is handled last. If context has no such child, the method
			// returns right after the 410 group.
			System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
			children.Create(context, runtime.GetAtomizedName(411), runtime.GetAtomizedName(373));
			while (children.MoveNext()) {
				eq(runtime, children.Current);
			}
		}
	}
}
