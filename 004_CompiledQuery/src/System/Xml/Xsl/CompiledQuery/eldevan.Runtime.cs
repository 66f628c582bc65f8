namespace System.Xml.Xsl.CompiledQuery {
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Xml;
    using System.Xml.XPath;
    using System.Xml.Schema;
    using System.Xml.Xsl;
    using System.Xml.Xsl.Runtime;
    using System.Xml.Xsl.XPath;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml.Xsl.XslCompiledTransform", "2.0.0.0")]
    public static partial class eldevan {
        
        private static Type[] ebTypes;
        
        private static XPathNavigator SyncToNavigator(XPathNavigator navigatorThis, XPathNavigator navigatorArg) {
            if (((navigatorThis != null) 
                        && navigatorThis.MoveTo(navigatorArg))) {
                return navigatorThis;
            }
            return navigatorArg.Clone();
        }
        
        private static XmlQueryNodeSequence AttributeSequence(XmlQueryRuntime runtime, XPathNavigator node, int localNameIndex) {
            XmlQueryNodeSequence seq = XmlQueryNodeSequence.CreateOrReuse(null);
            XPathNavigator navigator = SyncToNavigator(null, node);
            if (navigator.MoveToAttribute(runtime.GetAtomizedName(localNameIndex), runtime.GetAtomizedName(1))) {
                seq.AddClone(navigator);
            }
            return seq;
        }
        
        private static void Execute(XmlQueryRuntime runtime) {
            Root(runtime);
        }
        
        private static void Root(XmlQueryRuntime runtime) {
            XmlQueryOutput output = runtime.Output;
            output.WriteStartRoot();
            ey(runtime, runtime.ExternalContext.DefaultDataSource);
            output.WriteEndRoot();
        }
        
        private static void ValueOf(XmlQueryRuntime runtime, IList<XPathNavigator> value) {
            XmlQueryOutput output = runtime.Output;
            output.WriteString("|");
            NormalizedValueOf(runtime, value);
        }
        
        private static void OptionalValueOf(XmlQueryRuntime runtime, IList<XPathNavigator> value) {
            XmlQueryOutput output = runtime.Output;
            if ((value.Count == 0)) {
            }
            else {
                output.WriteString("|");
                NormalizedValueOf(runtime, value);
                return;
            }
        }
        
        private static void NormalizedValueOf(XmlQueryRuntime runtime, IList<XPathNavigator> seq) {
            XmlQueryOutput output = runtime.Output;
            int ctr = -1;
            ctr = ctr+1;
            output.WriteString(XsltFunctions.NormalizeSpace(((ctr>=seq.Count)? "": seq[ctr].Value)));
        }
        
        private static void WriteEntry(XmlQueryRuntime runtime, XPathNavigator node) {
            XmlQueryOutput output = runtime.Output;
            ValueOf(runtime, AttributeSequence(runtime, node, 0));
            ValueOf(runtime, AttributeSequence(runtime, node, 2));
            ValueOf(runtime, AttributeSequence(runtime, node, 3));
            ValueOf(runtime, AttributeSequence(runtime, node, 4));
        }
        
        private static void WriteReference(XmlQueryRuntime runtime, XPathNavigator node) {
            XmlQueryOutput output = runtime.Output;
            ValueOf(runtime, AttributeSequence(runtime, node, 0));
            ValueOf(runtime, AttributeSequence(runtime, node, 5));
        }
        
        private static void WriteDetail(XmlQueryRuntime runtime, XPathNavigator node) {
            XmlQueryOutput output = runtime.Output;
            ValueOf(runtime, AttributeSequence(runtime, node, 0));
            ValueOf(runtime, AttributeSequence(runtime, node, 6));
            ValueOf(runtime, AttributeSequence(runtime, node, 7));
            ElementContentIterator method_iterator = new ElementContentIterator();
            method_iterator.Create(node, runtime.GetAtomizedName(8), runtime.GetAtomizedName(9));
            while (method_iterator.MoveNext()) {
                ValueOf(runtime, AttributeSequence(runtime, method_iterator.Current, 10));
                ValueOf(runtime, AttributeSequence(runtime, method_iterator.Current, 11));
                ValueOf(runtime, AttributeSequence(runtime, method_iterator.Current, 12));
            }
            ElementContentIterator method_iterator0 = new ElementContentIterator();
            method_iterator0.Create(node, runtime.GetAtomizedName(13), runtime.GetAtomizedName(9));
            while (method_iterator0.MoveNext()) {
                ValueOf(runtime, AttributeSequence(runtime, method_iterator0.Current, 14));
                ValueOf(runtime, AttributeSequence(runtime, method_iterator0.Current, 15));
                ValueOf(runtime, AttributeSequence(runtime, method_iterator0.Current, 12));
            }
        }
        
        private static void WriteContainer(XmlQueryRuntime runtime, XPathNavigator node) {
            XmlQueryOutput output = runtime.Output;
            ValueOf(runtime, AttributeSequence(runtime, node, 0));
            ElementContentIterator method_iterator = new ElementContentIterator();
            method_iterator.Create(node, runtime.GetAtomizedName(16), runtime.GetAtomizedName(17));
            while (method_iterator.MoveNext()) {
                ey(runtime, method_iterator.Current);
            }
        }
        
        private static void WriteOptionalPair(XmlQueryRuntime runtime, XPathNavigator node) {
            XmlQueryOutput output = runtime.Output;
            OptionalValueOf(runtime, AttributeSequence(runtime, node, 18));
            OptionalValueOf(runtime, AttributeSequence(runtime, node, 19));
            ValueOf(runtime, AttributeSequence(runtime, node, 20));
        }
        
        private static void WriteRecord(XmlQueryRuntime runtime, XPathNavigator node) {
            XmlQueryOutput output = runtime.Output;
            ValueOf(runtime, AttributeSequence(runtime, node, 0));
            ValueOf(runtime, AttributeSequence(runtime, node, 21));
            ValueOf(runtime, AttributeSequence(runtime, node, 22));
            OptionalValueOf(runtime, AttributeSequence(runtime, node, 23));
        }
        
        private static void WriteGroup(XmlQueryRuntime runtime, XPathNavigator node) {
            XmlQueryOutput output = runtime.Output;
            ValueOf(runtime, AttributeSequence(runtime, node, 0));
            ValueOf(runtime, AttributeSequence(runtime, node, 24));
            ValueOf(runtime, AttributeSequence(runtime, node, 25));
            ElementContentIterator method_iterator = new ElementContentIterator();
            method_iterator.Create(node, runtime.GetAtomizedName(26), runtime.GetAtomizedName(27));
            while (method_iterator.MoveNext()) {
                ey(runtime, method_iterator.Current);
            }
        }
        
        private static void WriteSummary(XmlQueryRuntime runtime, XPathNavigator node) {
            XmlQueryOutput output = runtime.Output;
            ValueOf(runtime, AttributeSequence(runtime, node, 28));
            ValueOf(runtime, AttributeSequence(runtime, node, 29));
            ValueOf(runtime, AttributeSequence(runtime, node, 30));
            ValueOf(runtime, AttributeSequence(runtime, node, 31));
            ValueOf(runtime, AttributeSequence(runtime, node, 32));
            OptionalValueOf(runtime, AttributeSequence(runtime, node, 33));
        }
    }
}
