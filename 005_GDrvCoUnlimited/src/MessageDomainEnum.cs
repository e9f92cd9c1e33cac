using System;

namespace GDrvCoUnlimited
{
    /// <summary>
    /// Message Domain Type
    /// </summary>
    enum MessageDomainEnum : int
    {
        /// <summary>
        /// Values are explicit; keep them stable if they are stored or passed on.
        /// </summary>
        frmConfigureTest = 1,
        PaperSource = 2,
        TestPattern = 3
    };
}
