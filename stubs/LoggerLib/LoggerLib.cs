// Stand-in for the outside LoggerLib library (not served): a small file logger with the members that
// 001's Logger calls. Its settings come from the configuration file it is given (e.g. APIconfiguration.xml):
//   <Directory> sub-folder of the special folder for the log files, <FileName> log file name,
//   <LogLevel> DEBUG, INFO, WARN or ERROR, <MirrorOutputToConsole> true/false.
using System;
using System.IO;
using System.Xml;

namespace LoggerLib
{
    public class LoggerLib
    {
        private static readonly string[] Levels = { "DEBUG", "INFO", "WARN", "ERROR" };
        private readonly object fileLock = new object();
        private readonly string directory;
        private string fileName = "Log";
        private string fileNameModifier = "";
        private int level = 1;

        public LoggerLib(string configPath, string configFile, Environment.SpecialFolder logRoot)
        {
            string subDirectory = "";
            XmlDocument doc = new XmlDocument();
            doc.Load(Path.Combine(configPath, configFile));
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                switch (node.Name)
                {
                    case "Directory": subDirectory = node.InnerText.Trim(); break;
                    case "FileName": fileName = node.InnerText.Trim(); break;
                    case "LogLevel": level = Math.Max(0, Array.IndexOf(Levels, node.InnerText.Trim().ToUpperInvariant())); break;
                    case "MirrorOutputToConsole": MirrorOutputToConsole = bool.Parse(node.InnerText.Trim()); break;
                }
            }
            directory = Path.Combine(Environment.GetFolderPath(logRoot), subDirectory.Replace('\\', Path.DirectorySeparatorChar));
            Directory.CreateDirectory(directory);
        }

        public bool MirrorOutputToConsole { get; set; }

        public string FileNameModifier
        {
            set { fileNameModifier = value ?? ""; }
        }

        public string CurrentLogLevel
        {
            get { return Levels[level]; }
        }

        public void appendDebug(string msg) { Append(0, msg); }
        public void appendInfo(string msg) { Append(1, msg); }
        public void appendWarn(string msg) { Append(2, msg); }
        public void appendError(string msg) { Append(3, msg); }

        private void Append(int msgLevel, string msg)
        {
            if (msgLevel < level)
                return;
            string line = string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1,-5} {2}", DateTime.Now, Levels[msgLevel], msg);
            lock (fileLock)
            {
                File.AppendAllText(Path.Combine(directory, fileName + fileNameModifier + ".log"), line + Environment.NewLine);
            }
            if (MirrorOutputToConsole)
                Console.WriteLine(line);
        }
    }
}
