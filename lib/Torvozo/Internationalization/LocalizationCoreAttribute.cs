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
    /// <summary>Names the framework text (MessageDataLiteral) of an enum member.</summary>
    [AttributeUsage(AttributeTargets.Field)]
    public sealed class LocalizationCoreAttribute : Attribute
    {
        public LocalizationCoreAttribute(MessageDataLiteral literal)
        {
            Literal = literal;
        }

        public MessageDataLiteral Literal { get; private set; }
    }
}
