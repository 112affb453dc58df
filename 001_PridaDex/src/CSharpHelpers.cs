/*
 * Holds small helpers: bit-flag setters for four option enums, per-user data-folder paths, an
 * ASP.NET request check, and a key/value store kept in a line-based XML file. XmlFileData reads
 * its file once in the constructor, and the indexer reads and changes only the in-memory
 * dictionary. Nothing is written back until Save rewrites the whole file. GetRealFileName builds
 * on GetNorteRenDataFolder.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Web;

namespace PridaDex
{
    public static class FlagsSettings
    {
        /// <summary>
        /// Turns flag bits on or off without touching other bits, e.g. options 0101 with flag 0010
        /// and state true gives 0111, while flag 0100 with state false gives 0001; the three
        /// methods below work the same way.
        /// </summary>
        public static ShowOption SetShowOption(ShowOption options, ShowOption flag, bool state)
        {
            return state ? options | flag : options & ~flag;
        }

        public static CommonSendOptions SetCommonSendOptions(CommonSendOptions options, CommonSendOptions flag, bool state)
        {
            return state ? options | flag : options & ~flag;
        }

        public static ExceptionDialogOptions SetExceptionDialogOptions(ExceptionDialogOptions options, ExceptionDialogOptions flag, bool state)
        {
            return state ? options | flag : options & ~flag;
        }

        public static LogOptions SetLogOptions(LogOptions options, LogOptions flag, bool state)
        {
            return state ? options | flag : options & ~flag;
        }
    }

    public static class NorteRenMisc
    {
        /// <summary>
        /// Keeps only the name part of the path, so "C:\x\a.xml" becomes the data folder plus
        /// "a.xml"; if the folder cannot be created, the given name is returned unchanged instead.
        /// </summary>
        public static string GetRealFileName(string fileName)
        {
            string folderName = GetNorteRenDataFolder();

            string ret = folderName + Path.GetFileName(fileName);

            // Try to create
            if (!Directory.Exists(folderName))
            {
                try
                {
                    Directory.CreateDirectory(folderName);
                }
                catch (Exception)
                {
                    return fileName;
                }
            }

            return ret;
        }

        public static string GetNorteRenDataFolder()
        {
            // The trailing backslash lets callers append a file name or subfolder directly.
            return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\\NorteRen for Visual Studio\\";
        }

        public static string GetNorteRenCollectionsFolder()
        {
            return GetNorteRenDataFolder() + "Collections\\";
        }

        public static string GetNorteRenForDelphiDataFolder()
        {
            return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\\NorteRen\\";
        }

        public static bool IsAspNetApp()
        {
            return (HttpContext.Current != null);
        }

        /// <summary>
        /// Gives the physical path of the application's virtual root, or an empty string when there
        /// is no current HttpContext.
        /// </summary>
        public static string AspNetAppRoot()
        {
            HttpContext context = HttpContext.Current;
            if (context != null)
            {
                return context.Server.MapPath(context.Request.ApplicationPath);
            }
            return string.Empty;
        }
    }

    public class XmlFileData
    {
        private Dictionary<string, string> data = new Dictionary<string, string>();
        private string fileName;

        public XmlFileData(string fileName)
        {
            this.fileName = fileName;

            if (!File.Exists(fileName))
                return; // No file yet, keep the data empty.

            foreach (string line in File.ReadAllLines(fileName))
            {
                // Get parameters.
                string[] s = line.Split(new char[] { '<', '>' });
                if (s.Length <= 3)
                    continue; // Ignore not needed lines.

                data[s[1]] = s[2]; // Second parameter is the field name, third is the field value.
            }
        }

        public string this[string fieldName]
        {
            get
            {
                // A missing field reads as an empty string rather than throwing.
                return data.ContainsKey(fieldName) ? data[fieldName] : "";
            }
            set
            {
                data[fieldName] = value;
            }
        }

        public void Save()
        {
            // Overwrites the file in the one-element-per-line layout the constructor parses back.
            using (StreamWriter file = new StreamWriter(fileName))
            {
                file.WriteLine("<?xml version=\"1.0\" ?>");
                file.WriteLine("<AdvancedDialogLayout xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns=\"AdvancedDialogLayout\">");

                foreach (string key in data.Keys)
                {
                    file.WriteLine("\t<{0}>{1}</{0}>", key, data[key]);
                }

                file.WriteLine("</AdvancedDialogLayout>");
            }
        }
    }
}
