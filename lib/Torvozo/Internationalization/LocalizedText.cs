// Torvozo.Internationalization: the texts of the applications. Each application has one message file,
// runtime/msg/<name>.msg (SUITE_RUNTIME names the runtime folder; the name given may carry another
// extension, such as the assembly's "X.mdb"): "[<domain number>]" sections of "<id>=<text>" lines, ";"
// comments. The framework's own texts (MessageDataLiteral) are in Torvozo.msg, section [1].
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace Torvozo.Internationalization
{
    public class LocalizedText
    {
        public static readonly LocalizedText MyInstance = new LocalizedText();

        /// <summary>The format of a label followed by its value.</summary>
        public const string StringConcatenationColon = "{0}: {1}";

        public const string Colon = ":";

        private readonly Dictionary<string, Dictionary<string, string>> _files = new Dictionary<string, Dictionary<string, string>>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The text of the id in the domain of the file; empty when it has none.</summary>
        public string GetLocalizedText(string fileName, int domain, int id)
        {
            string text;
            return Load(fileName).TryGetValue(domain + "/" + id, out text) ? text : string.Empty;
        }

        /// <summary>The framework's text of the literal.</summary>
        public string GetLocalizedText(MessageDataLiteral literal)
        {
            return GetLocalizedText("Torvozo", 1, (int)literal);
        }

        /// <summary>The framework's text named by the member's LocalizationCore attribute.</summary>
        public string GetLocalizedText(Enum member)
        {
            FieldInfo field = member.GetType().GetField(member.ToString());
            LocalizationCoreAttribute attribute = field == null ? null : (LocalizationCoreAttribute)Attribute.GetCustomAttribute(field, typeof(LocalizationCoreAttribute));
            return attribute == null ? string.Empty : GetLocalizedText(attribute.Literal);
        }

        private Dictionary<string, string> Load(string fileName)
        {
            string name = Path.GetFileNameWithoutExtension(fileName);
            Dictionary<string, string> texts;
            if (_files.TryGetValue(name, out texts))
            {
                return texts;
            }
            texts = new Dictionary<string, string>();
            string path = Path.Combine(Path.Combine(Environment.GetEnvironmentVariable("SUITE_RUNTIME") ?? "runtime", "msg"), name + ".msg");
            if (File.Exists(path))
            {
                string domain = null;
                foreach (string raw in File.ReadAllLines(path))
                {
                    string line = raw.Trim();
                    if (line.Length == 0 || line.StartsWith(";"))
                    {
                        continue;
                    }
                    if (line.StartsWith("[") && line.EndsWith("]"))
                    {
                        domain = line.Substring(1, line.Length - 2).Trim();
                    }
                    else if (domain != null && line.Contains("="))
                    {
                        int separatorIndex = line.IndexOf('=');
                        texts[domain + "/" + line.Substring(0, separatorIndex).Trim()] = line.Substring(separatorIndex + 1).Trim().Replace("\\n", "\n");
                    }
                }
            }
            _files[name] = texts;
            return texts;
        }
    }
}
