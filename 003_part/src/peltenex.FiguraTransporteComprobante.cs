#pragma warning disable 1591

using System.Xml.Xsl;
using System.Xml.XPath;
using System.Xml.Xsl.Runtime;


[System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml.Xsl.XslCompiledTransform", "2.0.0.0")]
public static partial class peltenex
{
    
    private static void dz(XmlQueryRuntime s, XPathNavigator a)
    {
        XmlQueryOutput o0 = s.Output;
        XmlQueryRuntime s1 = s;
        XmlQueryNodeSequence t1 = null;
        t1 = XmlQueryNodeSequence.CreateOrReuse(t1);
        XmlQueryNodeSequence v = t1;
        XPathNavigator n = null;
        n = SyncToNavigator(n, a);
        if (n.MoveToAttribute(s.GetAtomizedName(478), s.GetAtomizedName(1))) {
            v.AddClone(n);
            v = t1;
        }
        b(s1, t1);
        XmlQueryRuntime s2 = s;
        XmlQueryNodeSequence t2 = null;
        t2 = XmlQueryNodeSequence.CreateOrReuse(t2);
        XmlQueryNodeSequence v1 = t2;
        XPathNavigator n1 = null;
        n1 = SyncToNavigator(n1, a);
        if (n1.MoveToAttribute(s.GetAtomizedName(479), s.GetAtomizedName(1))) {
            v1.AddClone(n1);
            v1 = t2;
        }
        b(s2, t2);
        XmlQueryRuntime s3 = s;
        XmlQueryNodeSequence t3 = null;
        t3 = XmlQueryNodeSequence.CreateOrReuse(t3);
        XmlQueryNodeSequence v2 = t3;
        XPathNavigator n2 = null;
        n2 = SyncToNavigator(n2, a);
        if (n2.MoveToAttribute(s.GetAtomizedName(480), s.GetAtomizedName(1))) {
            v2.AddClone(n2);
            v2 = t3;
        }
        b(s3, t3);
        XmlQueryRuntime s4 = s;
        XmlQueryNodeSequence t4 = null;
        t4 = XmlQueryNodeSequence.CreateOrReuse(t4);
        XmlQueryNodeSequence v3 = t4;
        XPathNavigator n3 = null;
        n3 = SyncToNavigator(n3, a);
        if (n3.MoveToAttribute(s.GetAtomizedName(481), s.GetAtomizedName(1))) {
            v3.AddClone(n3);
            v3 = t4;
        }
        b(s4, t4);
        ElementContentIterator s5 = new ElementContentIterator();
        s5.Create(a, s.GetAtomizedName(460), s.GetAtomizedName(373));
        XmlQueryNodeSequence t5 = null;
        XPathNavigator n4 = null;
        XmlQueryNodeSequence t6 = null;
        XPathNavigator n5 = null;
        XmlQueryNodeSequence t7 = null;
        XPathNavigator n6 = null;
        while (s5.MoveNext()) {
            XmlQueryRuntime s6 = s;
            t5 = XmlQueryNodeSequence.CreateOrReuse(t5);
            XmlQueryNodeSequence v4 = t5;
            n4 = SyncToNavigator(n4, s5.Current);
            if (n4.MoveToAttribute(s.GetAtomizedName(462), s.GetAtomizedName(1))) {
                v4.AddClone(n4);
                v4 = t5;
            }
            b(s6, t5);
            XmlQueryRuntime s7 = s;
            t6 = XmlQueryNodeSequence.CreateOrReuse(t6);
            XmlQueryNodeSequence v5 = t6;
            n5 = SyncToNavigator(n5, s5.Current);
            if (n5.MoveToAttribute(s.GetAtomizedName(482), s.GetAtomizedName(1))) {
                v5.AddClone(n5);
                v5 = t6;
            }
            b(s7, t6);
            XmlQueryRuntime s8 = s;
            t7 = XmlQueryNodeSequence.CreateOrReuse(t7);
            XmlQueryNodeSequence v6 = t7;
            n6 = SyncToNavigator(n6, s5.Current);
            if (n6.MoveToAttribute(s.GetAtomizedName(483), s.GetAtomizedName(1))) {
                v6.AddClone(n6);
                v6 = t7;
            }
            b(s8, t7);
        }
    }
    
    private static void ea(XmlQueryRuntime s, XPathNavigator a)
    {
        XmlQueryOutput o0 = s.Output;
        ElementContentIterator s9 = new ElementContentIterator();
        s9.Create(a, s.GetAtomizedName(484), s.GetAtomizedName(373));
        while (s9.MoveNext()) {
            eq(s, s9.Current);
        }
    }
    
    private static void eb(XmlQueryRuntime s, XPathNavigator a)
    {
        XmlQueryOutput o0 = s.Output;
        XmlQueryRuntime s10 = s;
        XmlQueryNodeSequence t8 = null;
        t8 = XmlQueryNodeSequence.CreateOrReuse(t8);
        XmlQueryNodeSequence v7 = t8;
        XPathNavigator n7 = null;
        n7 = SyncToNavigator(n7, a);
        if (n7.MoveToAttribute(s.GetAtomizedName(485), s.GetAtomizedName(1))) {
            v7.AddClone(n7);
            v7 = t8;
        }
        b(s10, t8);
        XmlQueryRuntime s11 = s;
        XmlQueryNodeSequence t9 = null;
        t9 = XmlQueryNodeSequence.CreateOrReuse(t9);
        XmlQueryNodeSequence v8 = t9;
        XPathNavigator n8 = null;
        n8 = SyncToNavigator(n8, a);
        if (n8.MoveToAttribute(s.GetAtomizedName(486), s.GetAtomizedName(1))) {
            v8.AddClone(n8);
            v8 = t9;
        }
        c(s11, t9);
        XmlQueryRuntime s12 = s;
        XmlQueryNodeSequence t10 = null;
        t10 = XmlQueryNodeSequence.CreateOrReuse(t10);
        XmlQueryNodeSequence v9 = t10;
        XPathNavigator n9 = null;
        n9 = SyncToNavigator(n9, a);
        if (n9.MoveToAttribute(s.GetAtomizedName(487), s.GetAtomizedName(1))) {
            v9.AddClone(n9);
            v9 = t10;
        }
        c(s12, t10);
        XmlQueryRuntime s13 = s;
        XmlQueryNodeSequence t11 = null;
        t11 = XmlQueryNodeSequence.CreateOrReuse(t11);
        XmlQueryNodeSequence v10 = t11;
        XPathNavigator n10 = null;
        n10 = SyncToNavigator(n10, a);
        if (n10.MoveToAttribute(s.GetAtomizedName(488), s.GetAtomizedName(1))) {
            v10.AddClone(n10);
            v10 = t11;
        }
        c(s13, t11);
        XmlQueryRuntime s14 = s;
        XmlQueryNodeSequence t12 = null;
        t12 = XmlQueryNodeSequence.CreateOrReuse(t12);
        XmlQueryNodeSequence v11 = t12;
        XPathNavigator n11 = null;
        n11 = SyncToNavigator(n11, a);
        if (n11.MoveToAttribute(s.GetAtomizedName(489), s.GetAtomizedName(1))) {
            v11.AddClone(n11);
            v11 = t12;
        }
        c(s14, t12);
        XmlQueryRuntime s15 = s;
        XmlQueryNodeSequence t13 = null;
        t13 = XmlQueryNodeSequence.CreateOrReuse(t13);
        XmlQueryNodeSequence v12 = t13;
        XPathNavigator n12 = null;
        n12 = SyncToNavigator(n12, a);
        if (n12.MoveToAttribute(s.GetAtomizedName(490), s.GetAtomizedName(1))) {
            v12.AddClone(n12);
            v12 = t13;
        }
        c(s15, t13);
        ElementContentIterator s16 = new ElementContentIterator();
        s16.Create(a, s.GetAtomizedName(491), s.GetAtomizedName(373));
        while (s16.MoveNext()) {
            eq(s, s16.Current);
        }
        ElementContentIterator s17 = new ElementContentIterator();
        s17.Create(a, s.GetAtomizedName(282), s.GetAtomizedName(373));
        XmlQueryNodeSequence t14 = null;
        XPathNavigator n13 = null;
        XmlQueryNodeSequence t15 = null;
        XPathNavigator n14 = null;
        XmlQueryNodeSequence t16 = null;
        XPathNavigator n15 = null;
        XmlQueryNodeSequence t17 = null;
        XPathNavigator n16 = null;
        XmlQueryNodeSequence t18 = null;
        XPathNavigator n17 = null;
        XmlQueryNodeSequence t19 = null;
        XPathNavigator n18 = null;
        XmlQueryNodeSequence t20 = null;
        XPathNavigator n19 = null;
        XmlQueryNodeSequence t21 = null;
        XPathNavigator n20 = null;
        XmlQueryNodeSequence t22 = null;
        XPathNavigator n21 = null;
        XmlQueryNodeSequence t23 = null;
        XPathNavigator n22 = null;
        while (s17.MoveNext()) {
            XmlQueryRuntime s18 = s;
            t14 = XmlQueryNodeSequence.CreateOrReuse(t14);
            XmlQueryNodeSequence v13 = t14;
            n13 = SyncToNavigator(n13, s17.Current);
            if (n13.MoveToAttribute(s.GetAtomizedName(186), s.GetAtomizedName(1))) {
                v13.AddClone(n13);
                v13 = t14;
            }
            c(s18, t14);
            XmlQueryRuntime s19 = s;
            t15 = XmlQueryNodeSequence.CreateOrReuse(t15);
            XmlQueryNodeSequence v14 = t15;
            n14 = SyncToNavigator(n14, s17.Current);
            if (n14.MoveToAttribute(s.GetAtomizedName(286), s.GetAtomizedName(1))) {
                v14.AddClone(n14);
                v14 = t15;
            }
            c(s19, t15);
            XmlQueryRuntime s20 = s;
            t16 = XmlQueryNodeSequence.CreateOrReuse(t16);
            XmlQueryNodeSequence v15 = t16;
            n15 = SyncToNavigator(n15, s17.Current);
            if (n15.MoveToAttribute(s.GetAtomizedName(287), s.GetAtomizedName(1))) {
                v15.AddClone(n15);
                v15 = t16;
            }
            c(s20, t16);
            XmlQueryRuntime s21 = s;
            t17 = XmlQueryNodeSequence.CreateOrReuse(t17);
            XmlQueryNodeSequence v16 = t17;
            n16 = SyncToNavigator(n16, s17.Current);
            if (n16.MoveToAttribute(s.GetAtomizedName(189), s.GetAtomizedName(1))) {
                v16.AddClone(n16);
                v16 = t17;
            }
            c(s21, t17);
            XmlQueryRuntime s22 = s;
            t18 = XmlQueryNodeSequence.CreateOrReuse(t18);
            XmlQueryNodeSequence v17 = t18;
            n17 = SyncToNavigator(n17, s17.Current);
            if (n17.MoveToAttribute(s.GetAtomizedName(190), s.GetAtomizedName(1))) {
                v17.AddClone(n17);
                v17 = t18;
            }
            c(s22, t18);
            XmlQueryRuntime s23 = s;
            t19 = XmlQueryNodeSequence.CreateOrReuse(t19);
            XmlQueryNodeSequence v18 = t19;
            n18 = SyncToNavigator(n18, s17.Current);
            if (n18.MoveToAttribute(s.GetAtomizedName(191), s.GetAtomizedName(1))) {
                v18.AddClone(n18);
                v18 = t19;
            }
            c(s23, t19);
            XmlQueryRuntime s24 = s;
            t20 = XmlQueryNodeSequence.CreateOrReuse(t20);
            XmlQueryNodeSequence v19 = t20;
            n19 = SyncToNavigator(n19, s17.Current);
            if (n19.MoveToAttribute(s.GetAtomizedName(192), s.GetAtomizedName(1))) {
                v19.AddClone(n19);
                v19 = t20;
            }
            c(s24, t20);
            XmlQueryRuntime s25 = s;
            t21 = XmlQueryNodeSequence.CreateOrReuse(t21);
            XmlQueryNodeSequence v20 = t21;
            n20 = SyncToNavigator(n20, s17.Current);
            if (n20.MoveToAttribute(s.GetAtomizedName(193), s.GetAtomizedName(1))) {
                v20.AddClone(n20);
                v20 = t21;
            }
            b(s25, t21);
            XmlQueryRuntime s26 = s;
            t22 = XmlQueryNodeSequence.CreateOrReuse(t22);
            XmlQueryNodeSequence v21 = t22;
            n21 = SyncToNavigator(n21, s17.Current);
            if (n21.MoveToAttribute(s.GetAtomizedName(194), s.GetAtomizedName(1))) {
                v21.AddClone(n21);
                v21 = t22;
            }
            b(s26, t22);
            XmlQueryRuntime s27 = s;
            t23 = XmlQueryNodeSequence.CreateOrReuse(t23);
            XmlQueryNodeSequence v22 = t23;
            n22 = SyncToNavigator(n22, s17.Current);
            if (n22.MoveToAttribute(s.GetAtomizedName(195), s.GetAtomizedName(1))) {
                v22.AddClone(n22);
                v22 = t23;
            }
            b(s27, t23);
        }
    }
    
    private static void ec(XmlQueryRuntime s, XPathNavigator a)
    {
        XmlQueryOutput o0 = s.Output;
        XmlQueryRuntime s28 = s;
        XmlQueryNodeSequence t24 = null;
        t24 = XmlQueryNodeSequence.CreateOrReuse(t24);
        XmlQueryNodeSequence v23 = t24;
        XPathNavigator n23 = null;
        n23 = SyncToNavigator(n23, a);
        if (n23.MoveToAttribute(s.GetAtomizedName(492), s.GetAtomizedName(1))) {
            v23.AddClone(n23);
            v23 = t24;
        }
        b(s28, t24);
    }
    
    private static void ed(XmlQueryRuntime s, XPathNavigator a)
    {
        XmlQueryOutput o0 = s.Output;
        o0.WriteString("|");
        ElementContentIterator s29 = new ElementContentIterator();
        XPathNavigator n24 = null;
        n24 = SyncToNavigator(n24, a);
        n24.MoveToRoot();
        s29.Create(n24, s.GetAtomizedName(493), s.GetAtomizedName(494));
        while (s29.MoveNext()) {
            eq(s, s29.Current);
        }
        o0.WriteString("||");
    }
    
    private static void ee(XmlQueryRuntime s, XPathNavigator a)
    {
        XmlQueryOutput o0 = s.Output;
        XmlQueryRuntime s30 = s;
        XmlQueryNodeSequence t25 = null;
        t25 = XmlQueryNodeSequence.CreateOrReuse(t25);
        XmlQueryNodeSequence v24 = t25;
        XPathNavigator n25 = null;
        n25 = SyncToNavigator(n25, a);
        if (n25.MoveToAttribute(s.GetAtomizedName(0), s.GetAtomizedName(1))) {
            v24.AddClone(n25);
            v24 = t25;
        }
        b(s30, t25);
        XmlQueryRuntime s31 = s;
        XmlQueryNodeSequence t26 = null;
        t26 = XmlQueryNodeSequence.CreateOrReuse(t26);
        XmlQueryNodeSequence v25 = t26;
        XPathNavigator n26 = null;
        n26 = SyncToNavigator(n26, a);
        if (n26.MoveToAttribute(s.GetAtomizedName(257), s.GetAtomizedName(1))) {
            v25.AddClone(n26);
            v25 = t26;
        }
        c(s31, t26);
        XmlQueryRuntime s32 = s;
        XmlQueryNodeSequence t27 = null;
        t27 = XmlQueryNodeSequence.CreateOrReuse(t27);
        XmlQueryNodeSequence v26 = t27;
        XPathNavigator n27 = null;
        n27 = SyncToNavigator(n27, a);
        if (n27.MoveToAttribute(s.GetAtomizedName(142), s.GetAtomizedName(1))) {
            v26.AddClone(n27);
            v26 = t27;
        }
        c(s32, t27);
        XmlQueryRuntime s33 = s;
        XmlQueryNodeSequence t28 = null;
        t28 = XmlQueryNodeSequence.CreateOrReuse(t28);
        XmlQueryNodeSequence v27 = t28;
        XPathNavigator n28 = null;
        n28 = SyncToNavigator(n28, a);
        if (n28.MoveToAttribute(s.GetAtomizedName(11), s.GetAtomizedName(1))) {
            v27.AddClone(n28);
            v27 = t28;
        }
        b(s33, t28);
        XmlQueryRuntime s34 = s;
        XmlQueryNodeSequence t29 = null;
        t29 = XmlQueryNodeSequence.CreateOrReuse(t29);
        XmlQueryNodeSequence v28 = t29;
        XPathNavigator n29 = null;
        n29 = SyncToNavigator(n29, a);
        if (n29.MoveToAttribute(s.GetAtomizedName(495), s.GetAtomizedName(1))) {
            v28.AddClone(n29);
            v28 = t29;
        }
        c(s34, t29);
        XmlQueryRuntime s35 = s;
        XmlQueryNodeSequence t30 = null;
        t30 = XmlQueryNodeSequence.CreateOrReuse(t30);
        XmlQueryNodeSequence v29 = t30;
        XPathNavigator n30 = null;
        n30 = SyncToNavigator(n30, a);
        if (n30.MoveToAttribute(s.GetAtomizedName(496), s.GetAtomizedName(1))) {
            v29.AddClone(n30);
            v29 = t30;
        }
        b(s35, t30);
        XmlQueryRuntime s36 = s;
        XmlQueryNodeSequence t31 = null;
        t31 = XmlQueryNodeSequence.CreateOrReuse(t31);
        XmlQueryNodeSequence v30 = t31;
        XPathNavigator n31 = null;
        n31 = SyncToNavigator(n31, a);
        if (n31.MoveToAttribute(s.GetAtomizedName(497), s.GetAtomizedName(1))) {
            v30.AddClone(n31);
            v30 = t31;
        }
        c(s36, t31);
        XmlQueryRuntime s37 = s;
        XmlQueryNodeSequence t32 = null;
        t32 = XmlQueryNodeSequence.CreateOrReuse(t32);
        XmlQueryNodeSequence v31 = t32;
        XPathNavigator n32 = null;
        n32 = SyncToNavigator(n32, a);
        if (n32.MoveToAttribute(s.GetAtomizedName(4), s.GetAtomizedName(1))) {
            v31.AddClone(n32);
            v31 = t32;
        }
        b(s37, t32);
        XmlQueryRuntime s38 = s;
        XmlQueryNodeSequence t33 = null;
        t33 = XmlQueryNodeSequence.CreateOrReuse(t33);
        XmlQueryNodeSequence v32 = t33;
        XPathNavigator n33 = null;
        n33 = SyncToNavigator(n33, a);
        if (n33.MoveToAttribute(s.GetAtomizedName(498), s.GetAtomizedName(1))) {
            v32.AddClone(n33);
            v32 = t33;
        }
        c(s38, t33);
        XmlQueryRuntime s39 = s;
        XmlQueryNodeSequence t34 = null;
        t34 = XmlQueryNodeSequence.CreateOrReuse(t34);
        XmlQueryNodeSequence v33 = t34;
        XPathNavigator n34 = null;
        n34 = SyncToNavigator(n34, a);
        if (n34.MoveToAttribute(s.GetAtomizedName(406), s.GetAtomizedName(1))) {
            v33.AddClone(n34);
            v33 = t34;
        }
        b(s39, t34);
        XmlQueryRuntime s40 = s;
        XmlQueryNodeSequence t35 = null;
        t35 = XmlQueryNodeSequence.CreateOrReuse(t35);
        XmlQueryNodeSequence v34 = t35;
        XPathNavigator n35 = null;
        n35 = SyncToNavigator(n35, a);
        if (n35.MoveToAttribute(s.GetAtomizedName(499), s.GetAtomizedName(1))) {
            v34.AddClone(n35);
            v34 = t35;
        }
        c(s40, t35);
        XmlQueryRuntime s41 = s;
        XmlQueryNodeSequence t36 = null;
        t36 = XmlQueryNodeSequence.CreateOrReuse(t36);
        XmlQueryNodeSequence v35 = t36;
        XPathNavigator n36 = null;
        n36 = SyncToNavigator(n36, a);
        if (n36.MoveToAttribute(s.GetAtomizedName(5), s.GetAtomizedName(1))) {
            v35.AddClone(n36);
            v35 = t36;
        }
        b(s41, t36);
        XmlQueryRuntime s42 = s;
        XmlQueryNodeSequence t37 = null;
        t37 = XmlQueryNodeSequence.CreateOrReuse(t37);
        XmlQueryNodeSequence v36 = t37;
        XPathNavigator n37 = null;
        n37 = SyncToNavigator(n37, a);
        if (n37.MoveToAttribute(s.GetAtomizedName(500), s.GetAtomizedName(1))) {
            v36.AddClone(n37);
            v36 = t37;
        }
        b(s42, t37);
        XmlQueryRuntime s43 = s;
        XmlQueryNodeSequence t38 = null;
        t38 = XmlQueryNodeSequence.CreateOrReuse(t38);
        XmlQueryNodeSequence v37 = t38;
        XPathNavigator n38 = null;
        n38 = SyncToNavigator(n38, a);
        if (n38.MoveToAttribute(s.GetAtomizedName(501), s.GetAtomizedName(1))) {
            v37.AddClone(n38);
            v37 = t38;
        }
        c(s43, t38);
        XmlQueryRuntime s44 = s;
        XmlQueryNodeSequence t39 = null;
        t39 = XmlQueryNodeSequence.CreateOrReuse(t39);
        XmlQueryNodeSequence v38 = t39;
        XPathNavigator n39 = null;
        n39 = SyncToNavigator(n39, a);
        if (n39.MoveToAttribute(s.GetAtomizedName(502), s.GetAtomizedName(1))) {
            v38.AddClone(n39);
            v38 = t39;
        }
        b(s44, t39);
        XmlQueryRuntime s45 = s;
        XmlQueryNodeSequence t40 = null;
        t40 = XmlQueryNodeSequence.CreateOrReuse(t40);
        XmlQueryNodeSequence v39 = t40;
        XPathNavigator n40 = null;
        n40 = SyncToNavigator(n40, a);
        if (n40.MoveToAttribute(s.GetAtomizedName(503), s.GetAtomizedName(1))) {
            v39.AddClone(n40);
            v39 = t40;
        }
        c(s45, t40);
        ElementContentIterator s46 = new ElementContentIterator();
        s46.Create(a, s.GetAtomizedName(504), s.GetAtomizedName(494));
        while (s46.MoveNext()) {
            eq(s, s46.Current);
        }
        ElementContentIterator s47 = new ElementContentIterator();
        s47.Create(a, s.GetAtomizedName(65), s.GetAtomizedName(494));
        while (s47.MoveNext()) {
            eq(s, s47.Current);
        }
        ElementContentIterator s48 = new ElementContentIterator();
        s48.Create(a, s.GetAtomizedName(67), s.GetAtomizedName(494));
        while (s48.MoveNext()) {
            eq(s, s48.Current);
        }
        ElementContentIterator s49 = new ElementContentIterator();
        s49.Create(a, s.GetAtomizedName(6), s.GetAtomizedName(494));
        while (s49.MoveNext()) {
            eq(s, s49.Current);
        }
        ElementContentIterator s50 = new ElementContentIterator();
        s50.Create(a, s.GetAtomizedName(342), s.GetAtomizedName(494));
        while (s50.MoveNext()) {
            eq(s, s50.Current);
        }
        ElementContentIterator s51 = new ElementContentIterator();
        s51.Create(a, s.GetAtomizedName(505), s.GetAtomizedName(494));
        while (s51.MoveNext()) {
            eq(s, s51.Current);
        }
    }
}

#pragma warning restore 1591
