/*
 * Turns a decimal amount into uppercase Spanish words for the integer part. Cents are appended as
 * "CON nn/100" when they are positive. EnLetras splits the amount into a whole number and
 * two-digit cents, then calls the recursive toText. toText returns a fixed word for exact values.
 * Otherwise it splits the value at the largest matching unit (billones, millones, mil, hundreds or
 * tens) and recurses on the quotient and the remainder.
 */
using System;
using System.Web;

namespace NorbeRia
{
    public class MontoLetra
    {

        /// <summary>
        /// Example: 1234.56 gives entero 1234 and decimales 56. toText(1234) is "MIL " +
        /// toText(234), which is "DOSCIENTOS TREINTA Y CUATRO". The result is "MIL DOSCIENTOS
        /// TREINTA Y CUATRO CON 56/100". If the conversion to double throws, the method returns "".
        /// </summary>
        public  String EnLetras(decimal num)
        {
            string res;
            string dec = "";
            Int64 entero;
            int decimales;double nd; 
            try {
                nd = Convert.ToDouble(num);
            } catch {
                return "";
            }
            entero = Convert.ToInt64(Math.Truncate(nd));
            // The cents are rounded to two places and then converted. For 10.5 this gives 50,
            // which becomes " CON 50/100". For 0.05 it gives 5, which becomes "CON 5/100" without
            // zero padding. For negative amounts the fraction is negative, so cents are dropped:
            // -3.25 yields only "MENOS TRES".
            decimales = Convert.ToInt32(Math.Round((nd - entero) * 100, 2, MidpointRounding.AwayFromZero));
            if (decimales > 0)
            {
                dec = " CON " + decimales.ToString() + "/100";
            }
            res = toText(Convert.ToDouble(entero)) + dec;
            return res;
        }

        private string toText(double value)
        {
            string Num2Text = "";
            // Truncating first keeps fractional leftovers from the recursive divisions from
            // reaching the equality tests below.
            value = Math.Truncate(value);
            // The branches are ordered so exact words are tested before the ranges that contain
            // them. For example, 16 to 19 become "DIECI" plus the unit, so 17 gives "DIECISIETE".
            // Values 21 to 29 become "VEINTI" plus the unit, so 23 gives "VEINTITRES". Other tens
            // join with " Y ", so 45 gives "CUARENTA Y CINCO".
            if (value < 0) Num2Text = "MENOS " + toText(-value);
            else if (value == 0) Num2Text = "CERO";
            else if (value == 1) Num2Text = "UNO";
            else if (value == 2) Num2Text = "DOS";
            else if (value == 3) Num2Text = "TRES";
            else if (value == 4) Num2Text = "CUATRO";
            else if (value == 5) Num2Text = "CINCO";
            else if (value == 6) Num2Text = "SEIS";
            else if (value == 7) Num2Text = "SIETE";
            else if (value == 8) Num2Text = "OCHO";
            else if (value == 9) Num2Text = "NUEVE";
            else if (value == 10) Num2Text = "DIEZ";
            else if (value == 11) Num2Text = "ONCE";
            else if (value == 12) Num2Text = "DOCE";
            else if (value == 13) Num2Text = "TRECE";
            else if (value == 14) Num2Text = "CATORCE";
            else if (value == 15) Num2Text = "QUINCE";
            else if (value < 20) Num2Text = "DIECI" + toText(value - 10);
            else if (value == 20) Num2Text = "VEINTE";
            else if (value < 30) Num2Text = "VEINTI" + toText(value - 20);
            else if (value == 30) Num2Text = "TREINTA";
            else if (value == 40) Num2Text = "CUARENTA";
            else if (value == 50) Num2Text = "CINCUENTA";
            else if (value == 60) Num2Text = "SESENTA";
            else if (value == 70) Num2Text = "SETENTA";
            else if (value == 80) Num2Text = "OCHENTA";
            else if (value == 90) Num2Text = "NOVENTA";
            else if (value < 100) Num2Text = toText(Math.Truncate(value / 10) * 10) + " Y " + toText(value % 10);
            else if (value == 100) Num2Text = "CIEN";
            else if (value < 200) Num2Text = "CIENTO " + toText(value - 100);
            else if ((value == 200) || (value == 300) || (value == 400) || (value == 600) || (value == 800)) Num2Text = toText(Math.Truncate(value / 100)) + "CIENTOS";
            else if (value == 500) Num2Text = "QUINIENTOS";
            else if (value == 700) Num2Text = "SETECIENTOS";
            else if (value == 900) Num2Text = "NOVECIENTOS";
            else if (value < 1000) Num2Text = toText(Math.Truncate(value / 100) * 100) + " " + toText(value % 100);
            else if (value == 1000) Num2Text = "MIL";
            else if (value < 2000) Num2Text = "MIL " + toText(value % 1000);
            else if (value < 1000000)
            {
                // Covers 2,000 to 999,999. The remainder is added only when it is nonzero. For
                // example, 21,500 gives "VEINTIUNO MIL QUINIENTOS", and 5,000 gives just "CINCO
                // MIL".
                Num2Text = toText(Math.Truncate(value / 1000)) + " MIL";
                if ((value % 1000) > 0)
                    Num2Text = Num2Text + " " + toText(value % 1000);
            }
            else if (value == 1000000)
                Num2Text = "UN MILLON";
            else if (value < 2000000)
                Num2Text = "UN MILLON " + toText(value % 1000000);
            else if (value < 1000000000000)
            {
                // " MILLONES " already ends with a space and the remainder adds another. For
                // example, 3,000,005 gives "TRES MILLONES  CINCO" with two spaces, and 3,000,000
                // ends with a trailing space.
                Num2Text = toText(Math.Truncate(value / 1000000)) + " MILLONES ";
                if ((value - Math.Truncate(value / 1000000) * 1000000) > 0)
                    Num2Text = Num2Text + " " + toText(value - (Math.Truncate(value / 1000000) * 1000000));
            }
            else if (value == 1000000000000)
                Num2Text = "UN BILLON";
            else if (value < 2000000000000)
                Num2Text = "UN BILLON " + toText(value - Math.Truncate(value / 1000000000000) * 1000000000000);
            else
            {
                // Covers 2×10^12 and above. The quotient may itself be in the millions, so the
                // recursion can produce "... MILLONES ... BILLONES".
                Num2Text = toText(Math.Truncate(value / 1000000000000)) + " BILLONES";
                if ((value - Math.Truncate(value / 1000000000000) * 1000000000000) > 0)
                    Num2Text = Num2Text + " " + toText(value - Math.Truncate(value / 1000000000000) * 1000000000000);
            }
            return Num2Text;
        }
    }
}
