using System;
using System.IO;

namespace NorbeRia
{
    public class StrWrite
    {
        private string S;

        public StrWrite()
        {
            S = "";
        }

        public StrWrite(string S, string R)
        {
            this.S = S;
        }

        // agrega una linea con fecha y hora al archivo de bitacora
        public void WriteStr(string S, string R)
        {
            // AppendText creates the file when it is missing, but not its folder. The writer is
            // closed only when WriteLine succeeds.
            StreamWriter Sw = File.AppendText(R);
            // Each line is prefixed with the local time to the second. Example: "2023-02-28
            // 14:05:09-" followed by the text.
            Sw.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "-" + S);
            Sw.Close();
        }
    }
}
