[System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml.Xsl.XslCompiledTransform", "2.0.0.0")]
public static partial class calnebex {
    
    private static System.Type[] ebTypes;
    
    private static System.Xml.XPath.XPathNavigator SyncToNavigator(System.Xml.XPath.XPathNavigator navigatorThis, System.Xml.XPath.XPathNavigator navigatorToSyncWith) {
        if (((navigatorThis != null) 
                    && navigatorThis.MoveTo(navigatorToSyncWith))) {
            return navigatorThis;
        }
        else {
            return navigatorToSyncWith.Clone();
        }
    }
    
    private static void Execute(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime) {
        Root(runtime);
    }
    
    private static void Root(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output;
        output = runtime.Output;
        output.WriteStartRoot();
        bz(runtime, runtime.ExternalContext.DefaultDataSource);
        output.WriteEndRoot();
    }
    
    private static void WriteSeparatedValue(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Collections.Generic.IList<System.Xml.XPath.XPathNavigator> value) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output;
        output = runtime.Output;
        output.WriteString("|");
        WriteFirstValue(runtime, value);
    }
    
    private static void WriteSeparatedValueIfAny(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Collections.Generic.IList<System.Xml.XPath.XPathNavigator> value) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output;
        output = runtime.Output;
        if ((0 != value.Count)) {
            output.WriteString("|");
            WriteFirstValue(runtime, value);
        }
    }
    
    private static void WriteFirstValue(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Collections.Generic.IList<System.Xml.XPath.XPathNavigator> value) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output;
        output = runtime.Output;
        {
            int position;
            position = -1;
            position = (position + 1);
            output.WriteString(System.Xml.Xsl.Runtime.XsltFunctions.NormalizeSpace(((position >= value.Count) ? "" : value[position].Value)));
        }
    }
    
    private static System.Xml.Xsl.Runtime.XmlQueryNodeSequence SelectAttribute(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context, int nameIndex) {
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
        System.Xml.XPath.XPathNavigator navigator = SyncToNavigator(null, context);
        if (navigator.MoveToAttribute(runtime.GetAtomizedName(nameIndex), runtime.GetAtomizedName(1))) {
            sequence.AddClone(navigator);
        }
        return sequence;
    }
    
    private static System.Xml.Xsl.Runtime.XmlQueryNodeSequence SelectGrandchildren(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context, int childIndex, int grandchildIndex, int namespaceIndex) {
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence sequence = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null);
        System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(childIndex), runtime.GetAtomizedName(namespaceIndex));
        while (children.MoveNext()) {
            System.Xml.Xsl.Runtime.ElementContentIterator grandchildren = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            grandchildren.Create(children.Current, runtime.GetAtomizedName(grandchildIndex), runtime.GetAtomizedName(namespaceIndex));
            while (grandchildren.MoveNext()) {
                sequence.AddClone(grandchildren.Current);
            }
        }
        return sequence;
    }
    
    private static void ApplyToChildren(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context, int childIndex) {
        System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(childIndex), runtime.GetAtomizedName(6));
        while (children.MoveNext()) {
            bz(runtime, children.Current);
        }
    }
    
    private static void WriteEntry(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 0));
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 2));
        WriteSeparatedValueIfAny(runtime, SelectAttribute(runtime, context, 3));
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 4));
        ApplyToChildren(runtime, context, 5);
    }
    
    private static void ProcessChildGroup(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
        ApplyToChildren(runtime, context, 7);
    }
    
    private static void ProcessSecondChildGroup(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
        ApplyToChildren(runtime, context, 8);
    }
    
    private static void WriteDetailedEntry(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
        for (int nameIndex = 9; nameIndex <= 17; nameIndex++) {
            WriteSeparatedValue(runtime, SelectAttribute(runtime, context, nameIndex));
        }
        ApplyToChildren(runtime, context, 18);
    }
    
    private static void WriteShortEntry(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 19));
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 20));
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 17));
    }
    
    private static void WriteCodedEntry(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 21));
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 22));
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 23));
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 24));
    }
    
    private static void WriteCodePair(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 21));
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 0));
    }
    
    private static void WriteEntryWithLines(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 21));
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 25));
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 26));
        System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children.Create(context, runtime.GetAtomizedName(27), runtime.GetAtomizedName(28));
        while (children.MoveNext()) {
            System.Xml.Xsl.Runtime.ElementContentIterator lines = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            lines.Create(children.Current, runtime.GetAtomizedName(29), runtime.GetAtomizedName(28));
            while (lines.MoveNext()) {
                WriteSeparatedValue(runtime, SelectAttribute(runtime, lines.Current, 10));
                WriteSeparatedValue(runtime, SelectAttribute(runtime, lines.Current, 30));
                WriteSeparatedValue(runtime, SelectAttribute(runtime, lines.Current, 31));
            }
        }
    }
    
    private static void WriteItemRecord(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator context) {
        WriteSeparatedValue(runtime, SelectAttribute(runtime, context, 32));
        System.Xml.Xsl.Runtime.ElementContentIterator items = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        items.Create(context, runtime.GetAtomizedName(33), runtime.GetAtomizedName(34));
        while (items.MoveNext()) {
            System.Xml.Xsl.Runtime.ElementContentIterator values = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            values.Create(items.Current, runtime.GetAtomizedName(35), runtime.GetAtomizedName(34));
            while (values.MoveNext()) {
                WriteSeparatedValue(runtime, System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null, values.Current));
            }
        }
        WriteSeparatedValueIfAny(runtime, SelectGrandchildren(runtime, context, 33, 36, 34));
        WriteSeparatedValue(runtime, SelectGrandchildren(runtime, context, 37, 38, 34));
        WriteSeparatedValue(runtime, SelectGrandchildren(runtime, context, 39, 38, 34));
        WriteSeparatedValue(runtime, SelectGrandchildren(runtime, context, 39, 40, 34));
        WriteSeparatedValue(runtime, SelectGrandchildren(runtime, context, 41, 42, 34));
        System.Xml.Xsl.Runtime.ElementContentIterator groups = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        groups.Create(context, runtime.GetAtomizedName(43), runtime.GetAtomizedName(34));
        while (groups.MoveNext()) {
            System.Xml.Xsl.Runtime.ElementContentIterator values = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            values.Create(groups.Current, runtime.GetAtomizedName(44), runtime.GetAtomizedName(34));
            while (values.MoveNext()) {
                WriteSeparatedValueIfAny(runtime, System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null, values.Current));
            }
        }
        System.Xml.Xsl.Runtime.ElementContentIterator otherGroups = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        otherGroups.Create(context, runtime.GetAtomizedName(43), runtime.GetAtomizedName(34));
        while (otherGroups.MoveNext()) {
            System.Xml.Xsl.Runtime.ElementContentIterator values = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            values.Create(otherGroups.Current, runtime.GetAtomizedName(42), runtime.GetAtomizedName(34));
            while (values.MoveNext()) {
                WriteSeparatedValueIfAny(runtime, System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(null, values.Current));
            }
        }
    }
}
