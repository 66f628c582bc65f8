using System;
using System.CodeDom.Compiler;
using System.Xml;
using System.Xml.XPath;
using System.Xml.Xsl.Runtime;

[GeneratedCode("System.Xml.Xsl.XslCompiledTransform", "2.0.0.0")]
public static partial class peltenex {
    private static void ep(XmlQueryRuntime runtime, XPathNavigator context) {
        ElementContentIterator outerChildren = default(ElementContentIterator);
        ElementContentIterator innerChildren = default(ElementContentIterator);
        XmlQueryNodeSequence firstSequence = null;
        XPathNavigator firstNavigator = null;
        XmlQueryNodeSequence secondSequence = null;
        XPathNavigator secondNavigator = null;
        XmlQueryNodeSequence thirdSequence = null;
        XPathNavigator thirdNavigator = null;
        ElementContentIterator secondOuterChildren = default(ElementContentIterator);
        ElementContentIterator secondInnerChildren = default(ElementContentIterator);
        XmlQueryNodeSequence fourthSequence = null;
        XPathNavigator fourthNavigator = null;
        XmlQueryNodeSequence fifthSequence = null;
        XPathNavigator fifthNavigator = null;
        XmlQueryNodeSequence sixthSequence = null;
        XPathNavigator sixthNavigator = null;
        XmlQueryNodeSequence seventhSequence = null;
        XPathNavigator seventhNavigator = null;
        XmlQueryNodeSequence eighthSequence = null;
        XPathNavigator eighthNavigator = null;
        XmlQueryOutput output = runtime.Output;
        outerChildren.Create(context, runtime.GetAtomizedName(314), runtime.GetAtomizedName(494));
        while (outerChildren.MoveNext()) {
            innerChildren.Create(outerChildren.Current, runtime.GetAtomizedName(313), runtime.GetAtomizedName(494));
            while (innerChildren.MoveNext()) {
                XmlQueryRuntime firstRuntime = runtime;
                firstSequence = XmlQueryNodeSequence.CreateOrReuse(firstSequence);
                XmlQueryNodeSequence firstTail = firstSequence;
                firstNavigator = SyncToNavigator(firstNavigator, innerChildren.Current);
                if (firstNavigator.MoveToAttribute(runtime.GetAtomizedName(23), runtime.GetAtomizedName(1))) {
                    firstTail.AddClone(firstNavigator);
                    firstTail = firstSequence;
                }
                b(firstRuntime, firstSequence);
                XmlQueryRuntime secondRuntime = runtime;
                secondSequence = XmlQueryNodeSequence.CreateOrReuse(secondSequence);
                XmlQueryNodeSequence secondTail = secondSequence;
                secondNavigator = SyncToNavigator(secondNavigator, innerChildren.Current);
                if (secondNavigator.MoveToAttribute(runtime.GetAtomizedName(21), runtime.GetAtomizedName(1))) {
                    secondTail.AddClone(secondNavigator);
                    secondTail = secondSequence;
                }
                b(secondRuntime, secondSequence);
            }
        }
        XmlQueryRuntime thirdRuntime = runtime;
        thirdSequence = XmlQueryNodeSequence.CreateOrReuse(thirdSequence);
        XmlQueryNodeSequence thirdTail = thirdSequence;
        thirdNavigator = SyncToNavigator(thirdNavigator, context);
        if (thirdNavigator.MoveToAttribute(runtime.GetAtomizedName(127), runtime.GetAtomizedName(1))) {
            thirdTail.AddClone(thirdNavigator);
            thirdTail = thirdSequence;
        }
        c(thirdRuntime, thirdSequence);
        secondOuterChildren.Create(context, runtime.GetAtomizedName(22), runtime.GetAtomizedName(494));
        while (secondOuterChildren.MoveNext()) {
            secondInnerChildren.Create(secondOuterChildren.Current, runtime.GetAtomizedName(9), runtime.GetAtomizedName(494));
            while (secondInnerChildren.MoveNext()) {
                XmlQueryRuntime fourthRuntime = runtime;
                fourthSequence = XmlQueryNodeSequence.CreateOrReuse(fourthSequence);
                XmlQueryNodeSequence fourthTail = fourthSequence;
                fourthNavigator = SyncToNavigator(fourthNavigator, secondInnerChildren.Current);
                if (fourthNavigator.MoveToAttribute(runtime.GetAtomizedName(23), runtime.GetAtomizedName(1))) {
                    fourthTail.AddClone(fourthNavigator);
                    fourthTail = fourthSequence;
                }
                b(fourthRuntime, fourthSequence);
                XmlQueryRuntime fifthRuntime = runtime;
                fifthSequence = XmlQueryNodeSequence.CreateOrReuse(fifthSequence);
                XmlQueryNodeSequence fifthTail = fifthSequence;
                fifthNavigator = SyncToNavigator(fifthNavigator, secondInnerChildren.Current);
                if (fifthNavigator.MoveToAttribute(runtime.GetAtomizedName(352), runtime.GetAtomizedName(1))) {
                    fifthTail.AddClone(fifthNavigator);
                    fifthTail = fifthSequence;
                }
                b(fifthRuntime, fifthSequence);
                XmlQueryRuntime sixthRuntime = runtime;
                sixthSequence = XmlQueryNodeSequence.CreateOrReuse(sixthSequence);
                XmlQueryNodeSequence sixthTail = sixthSequence;
                sixthNavigator = SyncToNavigator(sixthNavigator, secondInnerChildren.Current);
                if (sixthNavigator.MoveToAttribute(runtime.GetAtomizedName(353), runtime.GetAtomizedName(1))) {
                    sixthTail.AddClone(sixthNavigator);
                    sixthTail = sixthSequence;
                }
                b(sixthRuntime, sixthSequence);
                XmlQueryRuntime seventhRuntime = runtime;
                seventhSequence = XmlQueryNodeSequence.CreateOrReuse(seventhSequence);
                XmlQueryNodeSequence seventhTail = seventhSequence;
                seventhNavigator = SyncToNavigator(seventhNavigator, secondInnerChildren.Current);
                if (seventhNavigator.MoveToAttribute(runtime.GetAtomizedName(21), runtime.GetAtomizedName(1))) {
                    seventhTail.AddClone(seventhNavigator);
                    seventhTail = seventhSequence;
                }
                b(seventhRuntime, seventhSequence);
            }
        }
        XmlQueryRuntime eighthRuntime = runtime;
        eighthSequence = XmlQueryNodeSequence.CreateOrReuse(eighthSequence);
        XmlQueryNodeSequence eighthTail = eighthSequence;
        eighthNavigator = SyncToNavigator(eighthNavigator, context);
        if (eighthNavigator.MoveToAttribute(runtime.GetAtomizedName(351), runtime.GetAtomizedName(1))) {
            eighthTail.AddClone(eighthNavigator);
            eighthTail = eighthSequence;
        }
        c(eighthRuntime, eighthSequence);
    }

    private static void eq(XmlQueryRuntime runtime, XPathNavigator node) {
        XmlQueryOutput output = runtime.Output;
        int template;
        if (node.NodeType == XPathNodeType.Element) {
            if (runtime.IsQNameEqual(node, 342, 494)) template = 135;
            else if (runtime.IsQNameEqual(node, 505, 494)) template = 134;
            else if (runtime.IsQNameEqual(node, 514, 494)) template = 133;
            else if (runtime.IsQNameEqual(node, 513, 494)) template = 132;
            else if (runtime.IsQNameEqual(node, 312, 494)) template = 131;
            else if (runtime.IsQNameEqual(node, 229, 494)) template = 130;
            else if (runtime.IsQNameEqual(node, 108, 494)) template = 129;
            else if (runtime.IsQNameEqual(node, 6, 494)) template = 128;
            else if (runtime.IsQNameEqual(node, 67, 494)) template = 127;
            else if (runtime.IsQNameEqual(node, 65, 494)) template = 126;
            else if (runtime.IsQNameEqual(node, 504, 494)) template = 125;
            else if (runtime.IsQNameEqual(node, 493, 494)) template = 124;
            else if (runtime.IsQNameEqual(node, 491, 373)) template = 123;
            else if (runtime.IsQNameEqual(node, 484, 373)) template = 122;
            else if (runtime.IsQNameEqual(node, 374, 373)) template = 121;
            else if (runtime.IsQNameEqual(node, 475, 373)) template = 120;
            else if (runtime.IsQNameEqual(node, 474, 373)) template = 119;
            else if (runtime.IsQNameEqual(node, 394, 373)) template = 118;
            else if (runtime.IsQNameEqual(node, 393, 373)) template = 117;
            else if (runtime.IsQNameEqual(node, 392, 373)) template = 116;
            else if (runtime.IsQNameEqual(node, 439, 373)) template = 115;
            else if (runtime.IsQNameEqual(node, 428, 373)) template = 114;
            else if (runtime.IsQNameEqual(node, 427, 373)) template = 113;
            else if (runtime.IsQNameEqual(node, 426, 373)) template = 112;
            else if (runtime.IsQNameEqual(node, 391, 373)) template = 111;
            else if (runtime.IsQNameEqual(node, 411, 373)) template = 110;
            else if (runtime.IsQNameEqual(node, 410, 373)) template = 109;
            else if (runtime.IsQNameEqual(node, 409, 373)) template = 108;
            else if (runtime.IsQNameEqual(node, 408, 373)) template = 107;
            else if (runtime.IsQNameEqual(node, 285, 373)) template = 106;
            else if (runtime.IsQNameEqual(node, 281, 373)) template = 105;
            else if (runtime.IsQNameEqual(node, 375, 373)) template = 104;
            else if (runtime.IsQNameEqual(node, 372, 373)) template = 103;
            else if (runtime.IsQNameEqual(node, 517, 373)) template = 102;
            else if (runtime.IsQNameEqual(node, 518, 356)) template = 101;
            else if (runtime.IsQNameEqual(node, 9, 326)) template = 100;
            else if (runtime.IsQNameEqual(node, 313, 326)) template = 99;
            else if (runtime.IsQNameEqual(node, 22, 326)) template = 98;
            else if (runtime.IsQNameEqual(node, 314, 326)) template = 97;
            else if (runtime.IsQNameEqual(node, 342, 326)) template = 96;
            else if (runtime.IsQNameEqual(node, 341, 326)) template = 95;
            else if (runtime.IsQNameEqual(node, 325, 326)) template = 94;
            else if (runtime.IsQNameEqual(node, 519, 326)) template = 93;
            else if (runtime.IsQNameEqual(node, 310, 311)) template = 92;
            else if (runtime.IsQNameEqual(node, 312, 311)) template = 91;
            else if (runtime.IsQNameEqual(node, 229, 311)) template = 90;
            else if (runtime.IsQNameEqual(node, 9, 311)) template = 89;
            else if (runtime.IsQNameEqual(node, 313, 311)) template = 88;
            else if (runtime.IsQNameEqual(node, 520, 311)) template = 87;
            else if (runtime.IsQNameEqual(node, 229, 309)) template = 86;
            else if (runtime.IsQNameEqual(node, 521, 309)) template = 85;
            else if (runtime.IsQNameEqual(node, 522, 523)) template = 84;
            else if (runtime.IsQNameEqual(node, 303, 300)) template = 83;
            else if (runtime.IsQNameEqual(node, 299, 300)) template = 82;
            else if (runtime.IsQNameEqual(node, 524, 300)) template = 81;
            else if (runtime.IsQNameEqual(node, 293, 278)) template = 80;
            else if (runtime.IsQNameEqual(node, 285, 278)) template = 79;
            else if (runtime.IsQNameEqual(node, 282, 278)) template = 78;
            else if (runtime.IsQNameEqual(node, 281, 278)) template = 77;
            else if (runtime.IsQNameEqual(node, 280, 278)) template = 76;
            else if (runtime.IsQNameEqual(node, 67, 278)) template = 75;
            else if (runtime.IsQNameEqual(node, 279, 278)) template = 74;
            else if (runtime.IsQNameEqual(node, 65, 278)) template = 73;
            else if (runtime.IsQNameEqual(node, 525, 278)) template = 72;
            else if (runtime.IsQNameEqual(node, 526, 527)) template = 71;
            else if (runtime.IsQNameEqual(node, 229, 260)) template = 70;
            else if (runtime.IsQNameEqual(node, 259, 260)) template = 69;
            else if (runtime.IsQNameEqual(node, 528, 260)) template = 68;
            else if (runtime.IsQNameEqual(node, 242, 237)) template = 67;
            else if (runtime.IsQNameEqual(node, 241, 237)) template = 66;
            else if (runtime.IsQNameEqual(node, 240, 237)) template = 65;
            else if (runtime.IsQNameEqual(node, 238, 237)) template = 64;
            else if (runtime.IsQNameEqual(node, 236, 237)) template = 63;
            else if (runtime.IsQNameEqual(node, 529, 237)) template = 62;
            else if (runtime.IsQNameEqual(node, 233, 234)) template = 61;
            else if (runtime.IsQNameEqual(node, 530, 234)) template = 60;
            else if (runtime.IsQNameEqual(node, 229, 218)) template = 59;
            else if (runtime.IsQNameEqual(node, 217, 218)) template = 58;
            else if (runtime.IsQNameEqual(node, 216, 179)) template = 57;
            else if (runtime.IsQNameEqual(node, 215, 179)) template = 56;
            else if (runtime.IsQNameEqual(node, 214, 179)) template = 55;
            else if (runtime.IsQNameEqual(node, 183, 179)) template = 54;
            else if (runtime.IsQNameEqual(node, 212, 179)) template = 53;
            else if (runtime.IsQNameEqual(node, 207, 179)) template = 52;
            else if (runtime.IsQNameEqual(node, 206, 179)) template = 51;
            else if (runtime.IsQNameEqual(node, 182, 179)) template = 50;
            else if (runtime.IsQNameEqual(node, 181, 179)) template = 49;
            else if (runtime.IsQNameEqual(node, 180, 179)) template = 48;
            else if (runtime.IsQNameEqual(node, 184, 179)) template = 47;
            else if (runtime.IsQNameEqual(node, 178, 179)) template = 46;
            else if (runtime.IsQNameEqual(node, 531, 179)) template = 45;
            else if (runtime.IsQNameEqual(node, 175, 167)) template = 44;
            else if (runtime.IsQNameEqual(node, 174, 167)) template = 43;
            else if (runtime.IsQNameEqual(node, 168, 167)) template = 42;
            else if (runtime.IsQNameEqual(node, 6, 167)) template = 41;
            else if (runtime.IsQNameEqual(node, 532, 167)) template = 40;
            else if (runtime.IsQNameEqual(node, 108, 158)) template = 39;
            else if (runtime.IsQNameEqual(node, 6, 158)) template = 38;
            else if (runtime.IsQNameEqual(node, 533, 158)) template = 37;
            else if (runtime.IsQNameEqual(node, 153, 151)) template = 36;
            else if (runtime.IsQNameEqual(node, 150, 151)) template = 35;
            else if (runtime.IsQNameEqual(node, 534, 151)) template = 34;
            else if (runtime.IsQNameEqual(node, 535, 536)) template = 33;
            else if (runtime.IsQNameEqual(node, 537, 538)) template = 32;
            else if (runtime.IsQNameEqual(node, 138, 66)) template = 31;
            else if (runtime.IsQNameEqual(node, 71, 66)) template = 30;
            else if (runtime.IsQNameEqual(node, 133, 66)) template = 29;
            else if (runtime.IsQNameEqual(node, 132, 66)) template = 28;
            else if (runtime.IsQNameEqual(node, 130, 66)) template = 27;
            else if (runtime.IsQNameEqual(node, 70, 66)) template = 26;
            else if (runtime.IsQNameEqual(node, 128, 66)) template = 25;
            else if (runtime.IsQNameEqual(node, 69, 66)) template = 24;
            else if (runtime.IsQNameEqual(node, 105, 66)) template = 23;
            else if (runtime.IsQNameEqual(node, 104, 66)) template = 22;
            else if (runtime.IsQNameEqual(node, 112, 66)) template = 21;
            else if (runtime.IsQNameEqual(node, 111, 66)) template = 20;
            else if (runtime.IsQNameEqual(node, 103, 66)) template = 19;
            else if (runtime.IsQNameEqual(node, 68, 66)) template = 18;
            else if (runtime.IsQNameEqual(node, 95, 66)) template = 17;
            else if (runtime.IsQNameEqual(node, 67, 66)) template = 16;
            else if (runtime.IsQNameEqual(node, 75, 66)) template = 15;
            else if (runtime.IsQNameEqual(node, 65, 66)) template = 14;
            else if (runtime.IsQNameEqual(node, 539, 66)) template = 13;
            else if (runtime.IsQNameEqual(node, 49, 50)) template = 12;
            else if (runtime.IsQNameEqual(node, 540, 50)) template = 11;
            else if (runtime.IsQNameEqual(node, 541, 542)) template = 10;
            else if (runtime.IsQNameEqual(node, 39, 40)) template = 9;
            else if (runtime.IsQNameEqual(node, 543, 40)) template = 8;
            else if (runtime.IsQNameEqual(node, 544, 33)) template = 7;
            else if (runtime.IsQNameEqual(node, 545, 546)) template = 6;
            else if (runtime.IsQNameEqual(node, 547, 548)) template = 5;
            else if (runtime.IsQNameEqual(node, 9, 7)) template = 4;
            else if (runtime.IsQNameEqual(node, 8, 7)) template = 3;
            else if (runtime.IsQNameEqual(node, 22, 7)) template = 2;
            else if (runtime.IsQNameEqual(node, 6, 7)) template = 1;
            else if (runtime.IsQNameEqual(node, 549, 7)) template = 0;
            else template = -1;
        }
        else if (node.NodeType == XPathNodeType.Root) template = 137;
        else template = -1;
        ContentIterator children = default(ContentIterator);
        switch (template) {
            case 0: e(runtime, node); return;
            case 1: f(runtime, node); return;
            case 2: g(runtime, node); return;
            case 3: h(runtime, node); return;
            case 4: i(runtime, node); return;
            case 5: j(runtime, node); return;
            case 6: k(runtime, node); return;
            case 7: l(runtime, node); return;
            case 8: m(runtime, node); return;
            case 9: n(runtime, node); return;
            case 10: o(runtime, node); return;
            case 11: p(runtime, node); return;
            case 12: q(runtime, node); return;
            case 13: r(runtime, node); return;
            case 14: t(runtime, node); return;
            case 15: u(runtime, node); return;
            case 16: v(runtime, node); return;
            case 17: w(runtime, node); return;
            case 18: x(runtime, node); return;
            case 19: y(runtime, node); return;
            case 20: z(runtime, node); return;
            case 21: aa(runtime, node); return;
            case 22: ab(runtime, node); return;
            case 23: ac(runtime, node); return;
            case 24: ad(runtime, node); return;
            case 25: ae(runtime, node); return;
            case 26: af(runtime, node); return;
            case 27: ag(runtime, node); return;
            case 28: ah(runtime, node); return;
            case 29: ai(runtime, node); return;
            case 30: aj(runtime, node); return;
            case 31: ak(runtime, node); return;
            case 32: al(runtime, node); return;
            case 33: am(runtime, node); return;
            case 34: an(runtime, node); return;
            case 35: ao(runtime, node); return;
            case 36: ap(runtime, node); return;
            case 37: aq(runtime, node); return;
            case 38: ar(runtime, node); return;
            case 39: at(runtime, node); return;
            case 40: au(runtime, node); return;
            case 41: av(runtime, node); return;
            case 42: aw(runtime, node); return;
            case 43: ax(runtime, node); return;
            case 44: ay(runtime, node); return;
            case 45: az(runtime, node); return;
            case 46: ba(runtime, node); return;
            case 47: bb(runtime, node); return;
            case 48: bc(runtime, node); return;
            case 49: bd(runtime, node); return;
            case 50: be(runtime, node); return;
            case 51: bf(runtime, node); return;
            case 52: bg(runtime, node); return;
            case 53: bh(runtime, node); return;
            case 54: bi(runtime, node); return;
            case 55: bj(runtime, node); return;
            case 56: bk(runtime, node); return;
            case 57: bl(runtime, node); return;
            case 58: bn(runtime, node); return;
            case 59: bo(runtime, node); return;
            case 60: bp(runtime, node); return;
            case 61: bq(runtime, node); return;
            case 62: br(runtime, node); return;
            case 63: bs(runtime, node); return;
            case 64: bt(runtime, node); return;
            case 65: bu(runtime, node); return;
            case 66: bv(runtime, node); return;
            case 67: bw(runtime, node); return;
            case 68: bx(runtime, node); return;
            case 69: bz(runtime, node); return;
            case 70: ca(runtime, node); return;
            case 71: cb(runtime, node); return;
            case 72: cc(runtime, node); return;
            case 73: cd(runtime, node); return;
            case 74: ce(runtime, node); return;
            case 75: cf(runtime, node); return;
            case 76: cg(runtime, node); return;
            case 77: ch(runtime, node); return;
            case 78: ci(runtime, node); return;
            case 79: cj(runtime, node); return;
            case 80: ck(runtime, node); return;
            case 81: cl(runtime, node); return;
            case 82: cm(runtime, node); return;
            case 83: cn(runtime, node); return;
            case 84: co(runtime, node); return;
            case 85: cp(runtime, node); return;
            case 86: cq(runtime, node); return;
            case 87: cr(runtime, node); return;
            case 88: cs(runtime, node); return;
            case 89: ct(runtime, node); return;
            case 90: cu(runtime, node); return;
            case 91: cv(runtime, node); return;
            case 92: cw(runtime, node); return;
            case 93: cx(runtime, node); return;
            case 94: cy(runtime, node); return;
            case 95: cz(runtime, node); return;
            case 96: da(runtime, node); return;
            case 97: db(runtime, node); return;
            case 98: dc(runtime, node); return;
            case 99: dd(runtime, node); return;
            case 100: de(runtime, node); return;
            case 101: df(runtime, node); return;
            case 102: dg(runtime, node); return;
            case 103: dh(runtime, node); return;
            case 104: di(runtime, node); return;
            case 105: dj(runtime, node); return;
            case 106: dk(runtime, node); return;
            case 107: dl(runtime, node); return;
            case 108: dm(runtime, node); return;
            case 109: dn(runtime, node); return;
            case 110: dp(runtime, node); return;
            case 111: dq(runtime, node); return;
            case 112: dr(runtime, node); return;
            case 113: ds(runtime, node); return;
            case 114: dt(runtime, node); return;
            case 115: du(runtime, node); return;
            case 116: dv(runtime, node); return;
            case 117: dw(runtime, node); return;
            case 118: dx(runtime, node); return;
            case 119: dy(runtime, node); return;
            case 120: dz(runtime, node); return;
            case 121: ea(runtime, node); return;
            case 122: eb(runtime, node); return;
            case 123: ec(runtime, node); return;
            case 124: ee(runtime, node); return;
            case 125: ef(runtime, node); return;
            case 126: eg(runtime, node); return;
            case 127: eh(runtime, node); return;
            case 128: ei(runtime, node); return;
            case 129: ej(runtime, node); return;
            case 130: ek(runtime, node); return;
            case 131: el(runtime, node); return;
            case 132: em(runtime, node); return;
            case 133: en(runtime, node); return;
            case 134: eo(runtime, node); return;
            case 135: ep(runtime, node); return;
            case 136: bm(runtime, node); return;
            case 137: ed(runtime, node); return;
            default:
                if (((1 << (int)node.NodeType) &
 (1 << (int)XPathNodeType.Attribute |
 1 << (int)XPathNodeType.Namespace |
 1 << (int)XPathNodeType.Text |
 1 << (int)XPathNodeType.SignificantWhitespace |
 1 << (int)XPathNodeType.Whitespace |
 1 << (int)XPathNodeType.ProcessingInstruction |
 1 << (int)XPathNodeType.Comment)) == 0) {
                    children.Create(node);
                    while (children.MoveNext()) eq(runtime, children.Current);
                }
                else if (((1 << (int)node.NodeType) &
 (1 << (int)XPathNodeType.Root |
 1 << (int)XPathNodeType.Element |
 1 << (int)XPathNodeType.Namespace |
 1 << (int)XPathNodeType.ProcessingInstruction |
 1 << (int)XPathNodeType.Comment)) == 0) output.WriteString(node.Value);
                break;
        }
    }
}
