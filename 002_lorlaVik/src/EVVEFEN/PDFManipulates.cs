using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using lorlaVik;
using lorlaVik.IO;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;

namespace EVVEFEN
{
    /// <summary>
    /// The plotted files: temporary names for each run of sheets, merging them into one PDF, and
    /// the export that asks where to save and runs the batch publish.
    /// </summary>
    public static class PDFManipulates
    {
        /// <summary>
        /// A free name beside filesave (or in the temp folder), its name followed by n random
        /// characters, with filesave's extension (pdf when it has none).
        /// </summary>
        public static string RandomFileName(string filesave, int n)
        {
            string dir = string.IsNullOrEmpty(filesave) ? Path.GetTempPath() : Path.GetDirectoryName(Path.GetFullPath(filesave));
            string name = string.IsNullOrEmpty(filesave) ? "plot" : Path.GetFileNameWithoutExtension(filesave);
            string ext = string.IsNullOrEmpty(Path.GetExtension(filesave)) ? ".pdf" : Path.GetExtension(filesave);
            string path;
            do path = Path.Combine(dir, name + "_" + Path.GetRandomFileName().Replace(".", "").Substring(0, Math.Min(n, 11)) + ext);
            while (File.Exists(path));
            return path;
        }
        /// <summary>
        /// Joins the pages of files, in order, into filesave and returns its path; the parts are
        /// deleted when deleteParts is set.
        /// </summary>
        public static string MergePDF(List<string> files, string filesave, bool deleteParts)
        {
            using (PdfDocument output = new PdfDocument())
            {
                foreach (string f in files)
                {
                    using PdfDocument input = PdfReader.Open(f, PdfDocumentOpenMode.Import);
                    foreach (PdfPage page in input.Pages) output.AddPage(page);
                }
                output.Save(filesave);
            }
            if (deleteParts) foreach (string f in files.Where(x => x != filesave)) File.Delete(f);
            return filesave;
        }
        /// <summary>
        /// Asks for the output file when plotting to a file (tofile is its extension), clears an
        /// older one, publishes the sheets and opens the result.
        /// </summary>
        public static void Export(this List<BlockToPlot> blocks, string tofile, FindWhat fw)
        {
            string filesave = "";
            if (tofile != "")
            {
                filesave = Files.GetSavePath(Defs.kpathIn, "SavePath", "", "", tofile.ToUpper() + " (*." + tofile + ")|*." + tofile);
                if (filesave == "") return;
                if (File.Exists(filesave))
                {
                    try { File.Delete(filesave); }
                    catch (Exception ex)
                    {
                        MSG.Show("Cannot delete the existing file: " + filesave + "\n" + ex.Message, Defs.Caption);
                        return;
                    }
                }
            }
            if (blocks.BatchPublish(tofile, filesave, fw == FindWhat.Files) && filesave != "") Files.Start(filesave);
        }
    }
}
