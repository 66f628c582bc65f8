#pragma warning disable 1591

using System.Xml;
using System.Xml.Schema;
using System.Xml.Xsl;
using System.Xml.Xsl.Runtime;
using System.Xml.XPath;

[System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml.Xsl.XslCompiledTransform", "2.0.0.0")]
public static partial class eldevan {
    
    private static void dw(XmlQueryRuntime runtime, XPathNavigator current) {
        XmlQueryOutput output = runtime.Output;
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(471), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            b(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(472), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            b(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(473), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            b(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(474), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            b(attrRuntime, attrSeq);
        }
        ElementContentIterator iter0 = new ElementContentIterator();
        iter0.Create(current, runtime.GetAtomizedName(453), runtime.GetAtomizedName(366));
        XmlQueryNodeSequence seq0 = default(XmlQueryNodeSequence);
        XPathNavigator navigator0 = default(XPathNavigator);
        XmlQueryNodeSequence seq1 = default(XmlQueryNodeSequence);
        XPathNavigator navigator1 = default(XPathNavigator);
        XmlQueryNodeSequence seq2 = default(XmlQueryNodeSequence);
        XPathNavigator navigator2 = default(XPathNavigator);
        while (iter0.MoveNext()) {
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq0 = XmlQueryNodeSequence.CreateOrReuse(seq0);
                XmlQueryNodeSequence attrTarget = seq0;
                navigator0 = SyncToNavigator(navigator0, iter0.Current);
                if (navigator0.MoveToAttribute(runtime.GetAtomizedName(455), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator0);
                    attrTarget = seq0;
                }
                b(attrRuntime, seq0);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq1 = XmlQueryNodeSequence.CreateOrReuse(seq1);
                XmlQueryNodeSequence attrTarget = seq1;
                navigator1 = SyncToNavigator(navigator1, iter0.Current);
                if (navigator1.MoveToAttribute(runtime.GetAtomizedName(475), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator1);
                    attrTarget = seq1;
                }
                b(attrRuntime, seq1);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq2 = XmlQueryNodeSequence.CreateOrReuse(seq2);
                XmlQueryNodeSequence attrTarget = seq2;
                navigator2 = SyncToNavigator(navigator2, iter0.Current);
                if (navigator2.MoveToAttribute(runtime.GetAtomizedName(476), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator2);
                    attrTarget = seq2;
                }
                b(attrRuntime, seq2);
            }
        }
    }
    
    private static void dx(XmlQueryRuntime runtime, XPathNavigator current) {
        XmlQueryOutput output = runtime.Output;
        ElementContentIterator iter1 = new ElementContentIterator();
        iter1.Create(current, runtime.GetAtomizedName(477), runtime.GetAtomizedName(366));
        while (iter1.MoveNext()) {
            ey(runtime, iter1.Current);
        }
    }
    
    private static void dy(XmlQueryRuntime runtime, XPathNavigator current) {
        XmlQueryOutput output = runtime.Output;
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(478), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            b(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(479), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(480), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(481), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(482), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(483), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        ElementContentIterator iter2 = new ElementContentIterator();
        iter2.Create(current, runtime.GetAtomizedName(484), runtime.GetAtomizedName(366));
        while (iter2.MoveNext()) {
            ey(runtime, iter2.Current);
        }
        ElementContentIterator iter3 = new ElementContentIterator();
        iter3.Create(current, runtime.GetAtomizedName(251), runtime.GetAtomizedName(366));
        XmlQueryNodeSequence seq3 = default(XmlQueryNodeSequence);
        XPathNavigator navigator3 = default(XPathNavigator);
        XmlQueryNodeSequence seq4 = default(XmlQueryNodeSequence);
        XPathNavigator navigator4 = default(XPathNavigator);
        XmlQueryNodeSequence seq5 = default(XmlQueryNodeSequence);
        XPathNavigator navigator5 = default(XPathNavigator);
        XmlQueryNodeSequence seq6 = default(XmlQueryNodeSequence);
        XPathNavigator navigator6 = default(XPathNavigator);
        XmlQueryNodeSequence seq7 = default(XmlQueryNodeSequence);
        XPathNavigator navigator7 = default(XPathNavigator);
        XmlQueryNodeSequence seq8 = default(XmlQueryNodeSequence);
        XPathNavigator navigator8 = default(XPathNavigator);
        XmlQueryNodeSequence seq9 = default(XmlQueryNodeSequence);
        XPathNavigator navigator9 = default(XPathNavigator);
        XmlQueryNodeSequence seq10 = default(XmlQueryNodeSequence);
        XPathNavigator navigator10 = default(XPathNavigator);
        XmlQueryNodeSequence seq11 = default(XmlQueryNodeSequence);
        XPathNavigator navigator11 = default(XPathNavigator);
        XmlQueryNodeSequence seq12 = default(XmlQueryNodeSequence);
        XPathNavigator navigator12 = default(XPathNavigator);
        while (iter3.MoveNext()) {
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq3 = XmlQueryNodeSequence.CreateOrReuse(seq3);
                XmlQueryNodeSequence attrTarget = seq3;
                navigator3 = SyncToNavigator(navigator3, iter3.Current);
                if (navigator3.MoveToAttribute(runtime.GetAtomizedName(153), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator3);
                    attrTarget = seq3;
                }
                c(attrRuntime, seq3);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq4 = XmlQueryNodeSequence.CreateOrReuse(seq4);
                XmlQueryNodeSequence attrTarget = seq4;
                navigator4 = SyncToNavigator(navigator4, iter3.Current);
                if (navigator4.MoveToAttribute(runtime.GetAtomizedName(255), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator4);
                    attrTarget = seq4;
                }
                c(attrRuntime, seq4);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq5 = XmlQueryNodeSequence.CreateOrReuse(seq5);
                XmlQueryNodeSequence attrTarget = seq5;
                navigator5 = SyncToNavigator(navigator5, iter3.Current);
                if (navigator5.MoveToAttribute(runtime.GetAtomizedName(256), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator5);
                    attrTarget = seq5;
                }
                c(attrRuntime, seq5);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq6 = XmlQueryNodeSequence.CreateOrReuse(seq6);
                XmlQueryNodeSequence attrTarget = seq6;
                navigator6 = SyncToNavigator(navigator6, iter3.Current);
                if (navigator6.MoveToAttribute(runtime.GetAtomizedName(156), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator6);
                    attrTarget = seq6;
                }
                c(attrRuntime, seq6);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq7 = XmlQueryNodeSequence.CreateOrReuse(seq7);
                XmlQueryNodeSequence attrTarget = seq7;
                navigator7 = SyncToNavigator(navigator7, iter3.Current);
                if (navigator7.MoveToAttribute(runtime.GetAtomizedName(157), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator7);
                    attrTarget = seq7;
                }
                c(attrRuntime, seq7);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq8 = XmlQueryNodeSequence.CreateOrReuse(seq8);
                XmlQueryNodeSequence attrTarget = seq8;
                navigator8 = SyncToNavigator(navigator8, iter3.Current);
                if (navigator8.MoveToAttribute(runtime.GetAtomizedName(158), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator8);
                    attrTarget = seq8;
                }
                c(attrRuntime, seq8);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq9 = XmlQueryNodeSequence.CreateOrReuse(seq9);
                XmlQueryNodeSequence attrTarget = seq9;
                navigator9 = SyncToNavigator(navigator9, iter3.Current);
                if (navigator9.MoveToAttribute(runtime.GetAtomizedName(159), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator9);
                    attrTarget = seq9;
                }
                c(attrRuntime, seq9);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq10 = XmlQueryNodeSequence.CreateOrReuse(seq10);
                XmlQueryNodeSequence attrTarget = seq10;
                navigator10 = SyncToNavigator(navigator10, iter3.Current);
                if (navigator10.MoveToAttribute(runtime.GetAtomizedName(160), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator10);
                    attrTarget = seq10;
                }
                b(attrRuntime, seq10);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq11 = XmlQueryNodeSequence.CreateOrReuse(seq11);
                XmlQueryNodeSequence attrTarget = seq11;
                navigator11 = SyncToNavigator(navigator11, iter3.Current);
                if (navigator11.MoveToAttribute(runtime.GetAtomizedName(161), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator11);
                    attrTarget = seq11;
                }
                b(attrRuntime, seq11);
            }
            {
                XmlQueryRuntime attrRuntime = runtime;
                seq12 = XmlQueryNodeSequence.CreateOrReuse(seq12);
                XmlQueryNodeSequence attrTarget = seq12;
                navigator12 = SyncToNavigator(navigator12, iter3.Current);
                if (navigator12.MoveToAttribute(runtime.GetAtomizedName(162), runtime.GetAtomizedName(1))) {
                    attrTarget.AddClone(navigator12);
                    attrTarget = seq12;
                }
                b(attrRuntime, seq12);
            }
        }
    }
    
    private static void dz(XmlQueryRuntime runtime, XPathNavigator current) {
        XmlQueryOutput output = runtime.Output;
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(485), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            b(attrRuntime, attrSeq);
        }
    }
    
    private static void ea(XmlQueryRuntime runtime, XPathNavigator current) {
        XmlQueryOutput output = runtime.Output;
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(34), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            b(attrRuntime, attrSeq);
        }
        ElementContentIterator iter4 = new ElementContentIterator();
        iter4.Create(current, runtime.GetAtomizedName(486), runtime.GetAtomizedName(487));
        while (iter4.MoveNext()) {
            ey(runtime, iter4.Current);
        }
        ElementContentIterator iter5 = new ElementContentIterator();
        iter5.Create(current, runtime.GetAtomizedName(488), runtime.GetAtomizedName(487));
        while (iter5.MoveNext()) {
            ey(runtime, iter5.Current);
        }
    }
    
    private static void eb(XmlQueryRuntime runtime, XPathNavigator current) {
        XmlQueryOutput output = runtime.Output;
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(489), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(490), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(491), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(492), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(493), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(494), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(495), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(496), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(497), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(498), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            c(attrRuntime, attrSeq);
        }
        {
            XmlQueryRuntime attrRuntime = runtime;
            XmlQueryNodeSequence attrSeq = default(XmlQueryNodeSequence);
            attrSeq = XmlQueryNodeSequence.CreateOrReuse(attrSeq);
            XmlQueryNodeSequence attrTarget = attrSeq;
            XPathNavigator attrNav = default(XPathNavigator);
            attrNav = SyncToNavigator(attrNav, current);
            if (attrNav.MoveToAttribute(runtime.GetAtomizedName(499), runtime.GetAtomizedName(1))) {
                attrTarget.AddClone(attrNav);
                attrTarget = attrSeq;
            }
            b(attrRuntime, attrSeq);
        }
    }
}

#pragma warning restore 1591
