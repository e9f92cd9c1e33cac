using System;
using System.Windows.Forms;

using GBasicCS;

namespace GDrvCoUnlimited
{
    /// <summary>
    /// static reference class to list all global classes and global variables
    /// </summary>
    static class GGlobal
    {
        /// <summary>
        /// Overload that passes a format string and arguments on to the trace printer.
        /// </summary>
        public static void Trace(TraceLevel level, string format, params object[] args)
        {
            // Writes through the shared device trace source; see the note at the _trace field.
            _trace.Print(level, format, args);
        }

        public static void Trace(TraceLevel level, string msg)
        {
            _trace.Print(level, msg);
        }

        /// <summary>
        /// global basic class reference
        /// </summary>
        private static GBasic.GBGlobal _GBasic_inst = new GBasic.GBGlobal();
        /// <summary>
        /// Static fields initialize in textual order, so each instance field must stay above the
        /// public field that reads from it, or that read sees null.
        /// </summary>
        public static GBasic.GGBasic GB = GBasic.GBGlobal.GB;

        /// <summary>
        /// global device class reference
        /// </summary>
        private static GDevice.GDevGlobal _GDevice_inst = new GDevice.GDevGlobal();
        public static GDevice.GGDevice GDev = _GDevice_inst.GDev;

        /// <summary>
        /// global GUI class reference  
        /// </summary>
        private static GUI.GUIGlobal _GUI_inst = new GUI.GUIGlobal();
        public static GUI.GGUI GU = GUI.GUIGlobal.GU;

        /// <summary>
        /// global SIPASS communication class reference
        /// </summary>
        private static GSDControl.GSDGlobal _GSDControl_inst = new GSDControl.GSDGlobal();
        /// <summary>
        /// GGSDC and GGSDHS2 both come from the same GSDGlobal instance.
        /// </summary>
        public static GSDControl.GGSDControl GGSDC = GSDControl.GSDGlobal.GGSDC;
        public static GSDControl.GGSDHS2 GGSDHS2 = GSDControl.GSDGlobal.GGSDHS2;

        /// <summary>
        /// global SIPASSDeskDevice reference
        /// </summary>
        private static GSDKeyD.GSDKDGlobal _GSDKeyD_inst = new GSDKeyD.GSDKDGlobal();
        public static GSDKeyD.GGSDKeyD GSDKD = _GSDKeyD_inst.GSDKD;

        /// <summary>
        /// global message
        /// </summary>
        public static GBasic.GMMessage MMessage = new GBasic.GMMessage();

        /// <summary>
        /// Trace Object
        /// </summary>
        private static GTrace _trace = new GTrace(TraceSourceEnum.Device);
    }
}
