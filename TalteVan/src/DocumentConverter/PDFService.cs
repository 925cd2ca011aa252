/*
 * Runs the bundled pdftotext executable on one PDF, optionally over a page range, and collects its
 * standard output line by line into a string.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Xml.Serialization;

namespace TalteVan.DocumentConverter
{
    public static class PDFService
    {
 

        public static void processPDF(string filename, int firstPage = -1, int lastPage = 1)
        {

            var pdfToTextPath = AppDomain.CurrentDomain.BaseDirectory + "ExternalProcesses\\pdftotext.exe";


            string args = "";
            // A range is passed only when neither bound is -1, so with the default firstPage of -1
            // every page is converted.
            if (firstPage != -1 && lastPage != -1)
            {
                args = string.Format("-f {0} -l {1} ", firstPage, lastPage);
            }
            // Quotes are stripped so the name stays one quoted argument; a null name becomes an
            // empty quoted argument.
            args = args + "\"" + (filename ?? "").Replace("\"", "") + "\"";

            if (!File.Exists(pdfToTextPath) )
            {

                throw new Exception("Alcuni file sono mancanti. Reinstallare l'applicativo e riprovare");
            }

            Process p = new Process() { StartInfo = new ProcessStartInfo()
            {
                FileName = pdfToTextPath,
                Arguments = args,
                UseShellExecute = false,
                RedirectStandardOutput = true,
                CreateNoWindow = true
            }
            
            };
            p.Start();
            var output = "";

            while (!p.StandardOutput.EndOfStream)
            {
                string line = p.StandardOutput.ReadLine();
                output = output + line+"\n";


            }




        }
    }
}
