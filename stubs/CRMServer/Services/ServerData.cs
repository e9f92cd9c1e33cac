// Stand-in of the CRM server (Torvozo.Services): the server's reference data (users with the rights
// they are denied, value lists, folders), read from the ini-like file runtime/ini/CRMServer.ini
// (SUITE_RUNTIME names the runtime folder): "[Section]" lines and "key=value" lines, ";" comments.
using System;
using System.Collections.Generic;
using System.IO;

namespace Torvozo.Services
{
    public static class ServerData
    {
        private static Dictionary<string, List<KeyValuePair<string, string>>> _sections;

        public static string RuntimeFolder
        {
            get { return Environment.GetEnvironmentVariable("SUITE_RUNTIME") ?? "runtime"; }
        }

        /// <summary>The key=value lines of a section, in file order; empty when it is missing.</summary>
        public static List<KeyValuePair<string, string>> Section(string name)
        {
            if (_sections == null)
            {
                Load(Path.Combine(Path.Combine(RuntimeFolder, "ini"), "CRMServer.ini"));
            }
            List<KeyValuePair<string, string>> lines;
            return _sections.TryGetValue(name, out lines) ? lines : new List<KeyValuePair<string, string>>();
        }

        public static void Load(string path)
        {
            _sections = new Dictionary<string, List<KeyValuePair<string, string>>>(StringComparer.OrdinalIgnoreCase);
            if (!File.Exists(path))
            {
                return;
            }
            List<KeyValuePair<string, string>> current = null;
            foreach (string raw in File.ReadAllLines(path))
            {
                string line = raw.Trim();
                if (line.Length == 0 || line.StartsWith(";"))
                {
                    continue;
                }
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    current = new List<KeyValuePair<string, string>>();
                    _sections[line.Substring(1, line.Length - 2)] = current;
                }
                else if (current != null && line.Contains("="))
                {
                    int eq = line.IndexOf('=');
                    current.Add(new KeyValuePair<string, string>(line.Substring(0, eq).Trim(), line.Substring(eq + 1).Trim()));
                }
            }
        }

        /// <summary>A section as short views (key = id, value = text).</summary>
        public static ShortView[] List(string name)
        {
            return Section(name).ConvertAll(l => new ShortView(l.Key, l.Value, l.Value)).ToArray();
        }

        /// <summary>Logs a user in: the [Users] section gives each user the rights it is denied
        /// (comma separated); an unknown user is refused with null.</summary>
        public static LoginView Login(string userName)
        {
            foreach (KeyValuePair<string, string> user in Section("Users"))
            {
                if (string.Equals(user.Key, userName, StringComparison.OrdinalIgnoreCase))
                {
                    return new LoginView(user.Key, user.Value.Split(new[] { ',', ' ' }, StringSplitOptions.RemoveEmptyEntries));
                }
            }
            return null;
        }
    }
}
