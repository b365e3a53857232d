using System;
using System.Collections.Generic;
using System.IO;
using Microsoft.VisualBasic;

namespace SeldaRio.FileSystem
{
    public class FileTools
    {
        public FileTools()
        {
            
        }
        /// <summary>
        /// Prueft ob das gegebene Verzeichnis beschreibbar ist
        /// </summary>
        public static bool hasDirectoryWriteAccess(String directory)
        {
            // Checks write access by really creating and deleting a file with a random GUID name,
            // so no existing file is overwritten.
            FileInfo outFile = new FileInfo(directory + @"\" + System.Guid.NewGuid().ToString());

            try
            {
                outFile.Create().Close();
                outFile.Delete();
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Fügt ein Suffix an den FileName (Vor der Dateieindung) an: <para>z.B: apendFileNameWithóutExtension("apply.xml";"2010.01.01"); > "apply 2010.01.01.xml"</para>
        /// </summary>
        /// <param name="filename">Dateiname der verarbeitet werden soll</param>
        /// <param name="apend">Suffix der angefügt werden soll</param>
        public static String ApendFileNameWithoutExtension(String filename, String apend)
        {
            // The suffix goes before the last dot, "apply.xml" with " x" gives "apply x.xml"; a
            // dot in a folder name of a path without extension also counts as the split point.
            if (!filename.Contains("."))
            {
                return filename + apend;
            }
            else
            {
                return filename.Remove(filename.LastIndexOf(".")) + apend + filename.Substring(filename.LastIndexOf("."));
            }
        }

        public static String ApendFileNameDate(String filename, DateTime d)
        {
            // underscores replace colons, which are not allowed in file names.
            return ApendFileNameWithoutExtension(filename, " " + d.ToString("yyyy.MM.dd HH_mm_ss"));
        }

        public static String ApendFileNameDate(String filename)
        {
            return ApendFileNameDate(filename, DateAndTime.Now);
        }

    }
}
