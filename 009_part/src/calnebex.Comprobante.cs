[System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml.Xsl.XslCompiledTransform", "2.0.0.0")]
public static partial class calnebex {
    
    private static void bk(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator current) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = runtime.Output;
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime1 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values1 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values1 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values1);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append1 = values1;
        System.Xml.XPath.XPathNavigator attribute1 = default(System.Xml.XPath.XPathNavigator);
        attribute1 = SyncToNavigator(attribute1, current);
        if (attribute1.MoveToAttribute(runtime.GetAtomizedName(21), runtime.GetAtomizedName(1))) {
            append1.AddClone(attribute1);
            append1 = values1;
        }
        b(runtime1, values1);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime2 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values2 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values2 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values2);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append2 = values2;
        System.Xml.XPath.XPathNavigator attribute2 = default(System.Xml.XPath.XPathNavigator);
        attribute2 = SyncToNavigator(attribute2, current);
        if (attribute2.MoveToAttribute(runtime.GetAtomizedName(10), runtime.GetAtomizedName(1))) {
            append2.AddClone(attribute2);
            append2 = values2;
        }
        b(runtime2, values2);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime3 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values3 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values3 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values3);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append3 = values3;
        System.Xml.XPath.XPathNavigator attribute3 = default(System.Xml.XPath.XPathNavigator);
        attribute3 = SyncToNavigator(attribute3, current);
        if (attribute3.MoveToAttribute(runtime.GetAtomizedName(232), runtime.GetAtomizedName(1))) {
            append3.AddClone(attribute3);
            append3 = values3;
        }
        b(runtime3, values3);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime4 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values4 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values4 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values4);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append4 = values4;
        System.Xml.XPath.XPathNavigator attribute4 = default(System.Xml.XPath.XPathNavigator);
        attribute4 = SyncToNavigator(attribute4, current);
        if (attribute4.MoveToAttribute(runtime.GetAtomizedName(233), runtime.GetAtomizedName(1))) {
            append4.AddClone(attribute4);
            append4 = values4;
        }
        b(runtime4, values4);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime5 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values5 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values5 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values5);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append5 = values5;
        System.Xml.XPath.XPathNavigator attribute5 = default(System.Xml.XPath.XPathNavigator);
        attribute5 = SyncToNavigator(attribute5, current);
        if (attribute5.MoveToAttribute(runtime.GetAtomizedName(234), runtime.GetAtomizedName(1))) {
            append5.AddClone(attribute5);
            append5 = values5;
        }
        c(runtime5, values5);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime6 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values6 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values6 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values6);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append6 = values6;
        System.Xml.XPath.XPathNavigator attribute6 = default(System.Xml.XPath.XPathNavigator);
        attribute6 = SyncToNavigator(attribute6, current);
        if (attribute6.MoveToAttribute(runtime.GetAtomizedName(3), runtime.GetAtomizedName(1))) {
            append6.AddClone(attribute6);
            append6 = values6;
        }
        b(runtime6, values6);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime7 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values7 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values7 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values7);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append7 = values7;
        System.Xml.XPath.XPathNavigator attribute7 = default(System.Xml.XPath.XPathNavigator);
        attribute7 = SyncToNavigator(attribute7, current);
        if (attribute7.MoveToAttribute(runtime.GetAtomizedName(235), runtime.GetAtomizedName(1))) {
            append7.AddClone(attribute7);
            append7 = values7;
        }
        c(runtime7, values7);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime8 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values8 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values8 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values8);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append8 = values8;
        System.Xml.XPath.XPathNavigator attribute8 = default(System.Xml.XPath.XPathNavigator);
        attribute8 = SyncToNavigator(attribute8, current);
        if (attribute8.MoveToAttribute(runtime.GetAtomizedName(236), runtime.GetAtomizedName(1))) {
            append8.AddClone(attribute8);
            append8 = values8;
        }
        c(runtime8, values8);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime9 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values9 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values9 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values9);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append9 = values9;
        System.Xml.XPath.XPathNavigator attribute9 = default(System.Xml.XPath.XPathNavigator);
        attribute9 = SyncToNavigator(attribute9, current);
        if (attribute9.MoveToAttribute(runtime.GetAtomizedName(237), runtime.GetAtomizedName(1))) {
            append9.AddClone(attribute9);
            append9 = values9;
        }
        c(runtime9, values9);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime10 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values10 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values10 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values10);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append10 = values10;
        System.Xml.XPath.XPathNavigator attribute10 = default(System.Xml.XPath.XPathNavigator);
        attribute10 = SyncToNavigator(attribute10, current);
        if (attribute10.MoveToAttribute(runtime.GetAtomizedName(4), runtime.GetAtomizedName(1))) {
            append10.AddClone(attribute10);
            append10 = values10;
        }
        b(runtime10, values10);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime11 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values11 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values11 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values11);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append11 = values11;
        System.Xml.XPath.XPathNavigator attribute11 = default(System.Xml.XPath.XPathNavigator);
        attribute11 = SyncToNavigator(attribute11, current);
        if (attribute11.MoveToAttribute(runtime.GetAtomizedName(238), runtime.GetAtomizedName(1))) {
            append11.AddClone(attribute11);
            append11 = values11;
        }
        b(runtime11, values11);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime12 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values12 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values12 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values12);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append12 = values12;
        System.Xml.XPath.XPathNavigator attribute12 = default(System.Xml.XPath.XPathNavigator);
        attribute12 = SyncToNavigator(attribute12, current);
        if (attribute12.MoveToAttribute(runtime.GetAtomizedName(239), runtime.GetAtomizedName(1))) {
            append12.AddClone(attribute12);
            append12 = values12;
        }
        b(runtime12, values12);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime13 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values13 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values13 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values13);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append13 = values13;
        System.Xml.XPath.XPathNavigator attribute13 = default(System.Xml.XPath.XPathNavigator);
        attribute13 = SyncToNavigator(attribute13, current);
        if (attribute13.MoveToAttribute(runtime.GetAtomizedName(240), runtime.GetAtomizedName(1))) {
            append13.AddClone(attribute13);
            append13 = values13;
        }
        c(runtime13, values13);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime14 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values14 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values14 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values14);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append14 = values14;
        System.Xml.XPath.XPathNavigator attribute14 = default(System.Xml.XPath.XPathNavigator);
        attribute14 = SyncToNavigator(attribute14, current);
        if (attribute14.MoveToAttribute(runtime.GetAtomizedName(241), runtime.GetAtomizedName(1))) {
            append14.AddClone(attribute14);
            append14 = values14;
        }
        c(runtime14, values14);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime15 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values15 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values15 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values15);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append15 = values15;
        System.Xml.XPath.XPathNavigator attribute15 = default(System.Xml.XPath.XPathNavigator);
        attribute15 = SyncToNavigator(attribute15, current);
        if (attribute15.MoveToAttribute(runtime.GetAtomizedName(242), runtime.GetAtomizedName(1))) {
            append15.AddClone(attribute15);
            append15 = values15;
        }
        c(runtime15, values15);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime16 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values16 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values16 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values16);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append16 = values16;
        System.Xml.XPath.XPathNavigator attribute16 = default(System.Xml.XPath.XPathNavigator);
        attribute16 = SyncToNavigator(attribute16, current);
        if (attribute16.MoveToAttribute(runtime.GetAtomizedName(243), runtime.GetAtomizedName(1))) {
            append16.AddClone(attribute16);
            append16 = values16;
        }
        c(runtime16, values16);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime17 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values17 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values17 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values17);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append17 = values17;
        System.Xml.XPath.XPathNavigator attribute17 = default(System.Xml.XPath.XPathNavigator);
        attribute17 = SyncToNavigator(attribute17, current);
        if (attribute17.MoveToAttribute(runtime.GetAtomizedName(244), runtime.GetAtomizedName(1))) {
            append17.AddClone(attribute17);
            append17 = values17;
        }
        c(runtime17, values17);
        System.Xml.Xsl.Runtime.ElementContentIterator children1 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children1.Create(current, runtime.GetAtomizedName(109), runtime.GetAtomizedName(231));
        while (children1.MoveNext()) {
            bz(runtime, children1.Current);
        }
        System.Xml.Xsl.Runtime.ElementContentIterator children2 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children2.Create(current, runtime.GetAtomizedName(111), runtime.GetAtomizedName(231));
        while (children2.MoveNext()) {
            bz(runtime, children2.Current);
        }
        System.Xml.Xsl.Runtime.ElementContentIterator children3 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children3.Create(current, runtime.GetAtomizedName(5), runtime.GetAtomizedName(231));
        while (children3.MoveNext()) {
            bz(runtime, children3.Current);
        }
        System.Xml.Xsl.Runtime.ElementContentIterator children4 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children4.Create(current, runtime.GetAtomizedName(245), runtime.GetAtomizedName(231));
        while (children4.MoveNext()) {
            bz(runtime, children4.Current);
        }
        System.Xml.Xsl.Runtime.ElementContentIterator children5 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children5.Create(current, runtime.GetAtomizedName(246), runtime.GetAtomizedName(231));
        while (children5.MoveNext()) {
            bz(runtime, children5.Current);
        }
    }
    
    private static void bl(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator current) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = runtime.Output;
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime1 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values1 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values1 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values1);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append1 = values1;
        System.Xml.XPath.XPathNavigator attribute1 = default(System.Xml.XPath.XPathNavigator);
        attribute1 = SyncToNavigator(attribute1, current);
        if (attribute1.MoveToAttribute(runtime.GetAtomizedName(11), runtime.GetAtomizedName(1))) {
            append1.AddClone(attribute1);
            append1 = values1;
        }
        b(runtime1, values1);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime2 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values2 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values2 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values2);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append2 = values2;
        System.Xml.XPath.XPathNavigator attribute2 = default(System.Xml.XPath.XPathNavigator);
        attribute2 = SyncToNavigator(attribute2, current);
        if (attribute2.MoveToAttribute(runtime.GetAtomizedName(54), runtime.GetAtomizedName(1))) {
            append2.AddClone(attribute2);
            append2 = values2;
        }
        c(runtime2, values2);
        System.Xml.Xsl.Runtime.ElementContentIterator children1 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children1.Create(current, runtime.GetAtomizedName(247), runtime.GetAtomizedName(231));
        while (children1.MoveNext()) {
            bz(runtime, children1.Current);
        }
        System.Xml.Xsl.Runtime.ElementContentIterator probe = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        probe.Create(current, runtime.GetAtomizedName(248), runtime.GetAtomizedName(231));
        if (probe.MoveNext()) {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime3 = runtime;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence values3 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            values3 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values3);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence append3 = values3;
            System.Xml.Xsl.Runtime.ElementContentIterator children2 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            children2.Create(current, runtime.GetAtomizedName(248), runtime.GetAtomizedName(231));
            while (children2.MoveNext()) {
                append3.AddClone(children2.Current);
                append3 = values3;
            }
            bx(runtime3, values3);
        }
        System.Xml.Xsl.Runtime.ElementContentIterator children3 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children3.Create(current, runtime.GetAtomizedName(249), runtime.GetAtomizedName(231));
        while (children3.MoveNext()) {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime4 = runtime;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence values4 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            values4 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values4);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence append4 = values4;
            System.Xml.XPath.XPathNavigator attribute4 = default(System.Xml.XPath.XPathNavigator);
            attribute4 = SyncToNavigator(attribute4, children3.Current);
            if (attribute4.MoveToAttribute(runtime.GetAtomizedName(250), runtime.GetAtomizedName(1))) {
                append4.AddClone(attribute4);
                append4 = values4;
            }
            b(runtime4, values4);
        }
    }
    
    private static void bm(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator current) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = runtime.Output;
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime1 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values1 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values1 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values1);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append1 = values1;
        System.Xml.XPath.XPathNavigator attribute1 = default(System.Xml.XPath.XPathNavigator);
        attribute1 = SyncToNavigator(attribute1, current);
        if (attribute1.MoveToAttribute(runtime.GetAtomizedName(11), runtime.GetAtomizedName(1))) {
            append1.AddClone(attribute1);
            append1 = values1;
        }
        b(runtime1, values1);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime2 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values2 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values2 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values2);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append2 = values2;
        System.Xml.XPath.XPathNavigator attribute2 = default(System.Xml.XPath.XPathNavigator);
        attribute2 = SyncToNavigator(attribute2, current);
        if (attribute2.MoveToAttribute(runtime.GetAtomizedName(54), runtime.GetAtomizedName(1))) {
            append2.AddClone(attribute2);
            append2 = values2;
        }
        c(runtime2, values2);
        System.Xml.Xsl.Runtime.ElementContentIterator probe = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        probe.Create(current, runtime.GetAtomizedName(118), runtime.GetAtomizedName(231));
        if (probe.MoveNext()) {
            System.Xml.Xsl.Runtime.XmlQueryRuntime runtime3 = runtime;
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence values3 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
            values3 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values3);
            System.Xml.Xsl.Runtime.XmlQueryNodeSequence append3 = values3;
            System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            children.Create(current, runtime.GetAtomizedName(118), runtime.GetAtomizedName(231));
            while (children.MoveNext()) {
                append3.AddClone(children.Current);
                append3 = values3;
            }
            bx(runtime3, values3);
        }
    }
    
    private static void bn(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator current) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = runtime.Output;
        System.Xml.Xsl.Runtime.ElementContentIterator children = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children.Create(current, runtime.GetAtomizedName(95), runtime.GetAtomizedName(231));
        while (children.MoveNext()) {
            bz(runtime, children.Current);
        }
    }
    
    private static void bo(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator current) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = runtime.Output;
        System.Xml.Xsl.Runtime.ElementContentIterator children1 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children1.Create(current, runtime.GetAtomizedName(60), runtime.GetAtomizedName(231));
        while (children1.MoveNext()) {
            System.Xml.Xsl.Runtime.ElementContentIterator grandchildren1 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            grandchildren1.Create(children1.Current, runtime.GetAtomizedName(59), runtime.GetAtomizedName(231));
            while (grandchildren1.MoveNext()) {
                bz(runtime, grandchildren1.Current);
            }
        }
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime1 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values1 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values1 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values1);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append1 = values1;
        System.Xml.XPath.XPathNavigator attribute1 = default(System.Xml.XPath.XPathNavigator);
        attribute1 = SyncToNavigator(attribute1, current);
        if (attribute1.MoveToAttribute(runtime.GetAtomizedName(251), runtime.GetAtomizedName(1))) {
            append1.AddClone(attribute1);
            append1 = values1;
        }
        c(runtime1, values1);
        System.Xml.Xsl.Runtime.ElementContentIterator children2 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        children2.Create(current, runtime.GetAtomizedName(18), runtime.GetAtomizedName(231));
        while (children2.MoveNext()) {
            System.Xml.Xsl.Runtime.ElementContentIterator grandchildren2 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            grandchildren2.Create(children2.Current, runtime.GetAtomizedName(8), runtime.GetAtomizedName(231));
            while (grandchildren2.MoveNext()) {
                bz(runtime, grandchildren2.Current);
            }
        }
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime2 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values2 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values2 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values2);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append2 = values2;
        System.Xml.XPath.XPathNavigator attribute2 = default(System.Xml.XPath.XPathNavigator);
        attribute2 = SyncToNavigator(attribute2, current);
        if (attribute2.MoveToAttribute(runtime.GetAtomizedName(252), runtime.GetAtomizedName(1))) {
            append2.AddClone(attribute2);
            append2 = values2;
        }
        c(runtime2, values2);
    }
    
    private static void bp(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator current) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = runtime.Output;
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime1 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values1 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values1 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values1);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append1 = values1;
        System.Xml.XPath.XPathNavigator attribute1 = default(System.Xml.XPath.XPathNavigator);
        attribute1 = SyncToNavigator(attribute1, current);
        if (attribute1.MoveToAttribute(runtime.GetAtomizedName(19), runtime.GetAtomizedName(1))) {
            append1.AddClone(attribute1);
            append1 = values1;
        }
        b(runtime1, values1);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime2 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values2 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values2 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values2);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append2 = values2;
        System.Xml.XPath.XPathNavigator attribute2 = default(System.Xml.XPath.XPathNavigator);
        attribute2 = SyncToNavigator(attribute2, current);
        if (attribute2.MoveToAttribute(runtime.GetAtomizedName(17), runtime.GetAtomizedName(1))) {
            append2.AddClone(attribute2);
            append2 = values2;
        }
        b(runtime2, values2);
    }
    
    private static void bq(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator current) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = runtime.Output;
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime1 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values1 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values1 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values1);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append1 = values1;
        System.Xml.XPath.XPathNavigator attribute1 = default(System.Xml.XPath.XPathNavigator);
        attribute1 = SyncToNavigator(attribute1, current);
        if (attribute1.MoveToAttribute(runtime.GetAtomizedName(19), runtime.GetAtomizedName(1))) {
            append1.AddClone(attribute1);
            append1 = values1;
        }
        b(runtime1, values1);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime2 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values2 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values2 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values2);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append2 = values2;
        System.Xml.XPath.XPathNavigator attribute2 = default(System.Xml.XPath.XPathNavigator);
        attribute2 = SyncToNavigator(attribute2, current);
        if (attribute2.MoveToAttribute(runtime.GetAtomizedName(20), runtime.GetAtomizedName(1))) {
            append2.AddClone(attribute2);
            append2 = values2;
        }
        b(runtime2, values2);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime3 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values3 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values3 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values3);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append3 = values3;
        System.Xml.XPath.XPathNavigator attribute3 = default(System.Xml.XPath.XPathNavigator);
        attribute3 = SyncToNavigator(attribute3, current);
        if (attribute3.MoveToAttribute(runtime.GetAtomizedName(17), runtime.GetAtomizedName(1))) {
            append3.AddClone(attribute3);
            append3 = values3;
        }
        b(runtime3, values3);
    }
    
    private static void br(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator current) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = runtime.Output;
        System.Xml.Xsl.Runtime.NodeKindContentIterator elements = default(System.Xml.Xsl.Runtime.NodeKindContentIterator);
        elements.Create(current, System.Xml.XPath.XPathNodeType.Element);
        while (elements.MoveNext()) {
            bz(runtime, elements.Current);
        }
    }
    
    private static void bs(System.Xml.Xsl.Runtime.XmlQueryRuntime runtime, System.Xml.XPath.XPathNavigator current) {
        System.Xml.Xsl.Runtime.XmlQueryOutput output = runtime.Output;
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime1 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values1 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values1 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values1);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append1 = values1;
        System.Xml.XPath.XPathNavigator attribute1 = default(System.Xml.XPath.XPathNavigator);
        attribute1 = SyncToNavigator(attribute1, current);
        if (attribute1.MoveToAttribute(runtime.GetAtomizedName(13), runtime.GetAtomizedName(1))) {
            append1.AddClone(attribute1);
            append1 = values1;
        }
        b(runtime1, values1);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime2 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values2 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values2 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values2);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append2 = values2;
        System.Xml.XPath.XPathNavigator attribute2 = default(System.Xml.XPath.XPathNavigator);
        attribute2 = SyncToNavigator(attribute2, current);
        if (attribute2.MoveToAttribute(runtime.GetAtomizedName(253), runtime.GetAtomizedName(1))) {
            append2.AddClone(attribute2);
            append2 = values2;
        }
        b(runtime2, values2);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime3 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values3 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values3 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values3);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append3 = values3;
        System.Xml.XPath.XPathNavigator attribute3 = default(System.Xml.XPath.XPathNavigator);
        attribute3 = SyncToNavigator(attribute3, current);
        if (attribute3.MoveToAttribute(runtime.GetAtomizedName(254), runtime.GetAtomizedName(1))) {
            append3.AddClone(attribute3);
            append3 = values3;
        }
        c(runtime3, values3);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime4 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values4 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values4 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values4);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append4 = values4;
        System.Xml.XPath.XPathNavigator attribute4 = default(System.Xml.XPath.XPathNavigator);
        attribute4 = SyncToNavigator(attribute4, current);
        if (attribute4.MoveToAttribute(runtime.GetAtomizedName(255), runtime.GetAtomizedName(1))) {
            append4.AddClone(attribute4);
            append4 = values4;
        }
        b(runtime4, values4);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime5 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values5 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values5 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values5);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append5 = values5;
        System.Xml.XPath.XPathNavigator attribute5 = default(System.Xml.XPath.XPathNavigator);
        attribute5 = SyncToNavigator(attribute5, current);
        if (attribute5.MoveToAttribute(runtime.GetAtomizedName(16), runtime.GetAtomizedName(1))) {
            append5.AddClone(attribute5);
            append5 = values5;
        }
        b(runtime5, values5);
        System.Xml.Xsl.Runtime.XmlQueryRuntime runtime6 = runtime;
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence values6 = default(System.Xml.Xsl.Runtime.XmlQueryNodeSequence);
        values6 = System.Xml.Xsl.Runtime.XmlQueryNodeSequence.CreateOrReuse(values6);
        System.Xml.Xsl.Runtime.XmlQueryNodeSequence append6 = values6;
        System.Xml.XPath.XPathNavigator attribute6 = default(System.Xml.XPath.XPathNavigator);
        attribute6 = SyncToNavigator(attribute6, current);
        if (attribute6.MoveToAttribute(runtime.GetAtomizedName(17), runtime.GetAtomizedName(1))) {
            append6.AddClone(attribute6);
            append6 = values6;
        }
        b(runtime6, values6);
        System.Xml.Xsl.Runtime.DescendantIterator descendants = default(System.Xml.Xsl.Runtime.DescendantIterator);
        descendants.Create(current, runtime.GetNameFilter(7), false);
        while (descendants.MoveNext()) {
            bz(runtime, descendants.Current);
        }
        System.Xml.Xsl.Runtime.ElementContentIterator probe1 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        probe1.Create(current, runtime.GetAtomizedName(58), runtime.GetAtomizedName(231));
        if (probe1.MoveNext()) {
            System.Xml.Xsl.Runtime.ElementContentIterator children1 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            children1.Create(current, runtime.GetAtomizedName(58), runtime.GetAtomizedName(231));
            while (children1.MoveNext()) {
                bz(runtime, children1.Current);
            }
        }
        System.Xml.Xsl.Runtime.ElementContentIterator probe2 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
        probe2.Create(current, runtime.GetAtomizedName(256), runtime.GetAtomizedName(231));
        if (probe2.MoveNext()) {
            System.Xml.Xsl.Runtime.ElementContentIterator children2 = default(System.Xml.Xsl.Runtime.ElementContentIterator);
            children2.Create(current, runtime.GetAtomizedName(256), runtime.GetAtomizedName(231));
            while (children2.MoveNext()) {
                bz(runtime, children2.Current);
            }
        }
    }
}
