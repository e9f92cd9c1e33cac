/*
 * Holds the driver's boolean options for ticket recycling, expired-level deletion, infrared
 * barcode reading and high-speed eject, and moves them to and from a GConfig store under the
 * "Param" section. An instance is filled either with hard-coded defaults or from a configuration.
 * Save writes the same keys back after the current version. IsAutoRecycle lets callers ask, per
 * paper source, whether the matching recycle option is on.
 */
using GBasic;
using GDevice;
using GDeclaration = GDevice.GDeclaration;

namespace GDrvCoUnlimited
{
    /// <summary>
    /// Params
    /// </summary>
    class GParam
    {
        #region Fields
        /// <summary>
        /// Filter in the description|pattern form used by file dialogs, limiting the choice to .cfg
        /// files.
        /// </summary>
        public const string SAVE_LOAD_FILTER = "(*.cfg)|*.cfg";

        public bool RecycleUp;
        public bool RecycleFront;
        public bool RecycleStack1;      // Stack1 = Batch Cutter Stack
        public bool RecycleStack2;
        public bool RecycleStack3;
        public bool DeleteExpiredLevels;
        public bool ReadInfraredBarCode;
        public bool HiSpeedEject;   // do not take ticket on exit, for GMT-461/463
        #endregion

        #region Constructor
        public GParam()
        {
            // Only DeleteExpiredLevels starts as true; every other option starts false.
            LoadDefaultValues();
        }

        public GParam(GConfig cfg)
        {
            Load(cfg);
        }
        #endregion

        /// <summary>
        /// Writes the version marker first, then each option with the same section and key names
        /// that Load reads, so a saved configuration can be read back through the GParam(GConfig)
        /// constructor. Returns true in every case.
        /// </summary>
        public bool Save(GConfig cfg)
        {
            cfg.WriteCurrentVersion();
            cfg.WriteBoolean("Param", "RecycleUp", ref RecycleUp);
            cfg.WriteBoolean("Param", "RecycleFront", ref RecycleFront);
            cfg.WriteBoolean("Param", "RecycleStack1", ref RecycleStack1);  // Stack1 = Batch Cutter Stack
            cfg.WriteBoolean("Param", "RecycleStack2", ref RecycleStack2);
            cfg.WriteBoolean("Param", "RecycleStack3", ref RecycleStack3);
            cfg.WriteBoolean("Param", "DeleteExpiredLevels", ref DeleteExpiredLevels);
            cfg.WriteBoolean("Param", "ReadInfraredBarCode", ref ReadInfraredBarCode);
            cfg.WriteBoolean("Param", "HiSpeedEject", ref HiSpeedEject);
            return true;
        }

        /// <summary>
        /// Each key is read with false as its default value, and the fields are passed by ref so
        /// GConfig fills them in place.
        /// </summary>
        private void Load(GConfig cfg)
        {
            cfg.ReadBoolean("Param", "RecycleUp", false, ref RecycleUp);
            cfg.ReadBoolean("Param", "RecycleFront", false, ref RecycleFront);
            cfg.ReadBoolean("Param", "RecycleStack1", false, ref RecycleStack1);        // Stack1 = Batch Cutter Stack
            cfg.ReadBoolean("Param", "RecycleStack2", false, ref RecycleStack2);
            cfg.ReadBoolean("Param", "RecycleStack3", false, ref RecycleStack3);
            cfg.ReadBoolean("Param", "DeleteExpiredLevels", false, ref DeleteExpiredLevels);
            cfg.ReadBoolean("Param", "ReadInfraredBarCode", false, ref ReadInfraredBarCode);
            cfg.ReadBoolean("Param", "HiSpeedEject", false, ref HiSpeedEject);
        }

        private void LoadDefaultValues()
        {
            RecycleUp = false;
            RecycleFront = false;
            RecycleStack1 = false;        // Stack1 = Batch Cutter Stack
            RecycleStack2 = false;
            RecycleStack3 = false;
            DeleteExpiredLevels = true;
            ReadInfraredBarCode = false;
            HiSpeedEject = false;
        }

        /// <summary>
        /// Maps a paper source to the recycle option that governs it, and several sources can share
        /// one option. For example, Stack2A yields RecycleStack2, while Stack1, BeCo_LHM, BeCoSR
        /// and BeCo_SR all yield RecycleStack1. A source not listed, such as Front or any Leporello
        /// source, gives false whatever the settings are.
        /// </summary>
        public bool IsAutoRecycle(GDeclaration.EPaperSource paperSource)
        {
            switch (paperSource)
            {
                case GDeclaration.EPaperSource.Stack2A:
                    return RecycleStack2;

                case GDeclaration.EPaperSource.Stack3A:
                    return RecycleStack3;

                case GDeclaration.EPaperSource.BeCo_LHT:
                    return RecycleFront;

                case GDeclaration.EPaperSource.TaCoHSR:
                    return RecycleUp;

                case GDeclaration.EPaperSource.Stack1:          // Stack1 = Batch Cutter Stack
                case GDeclaration.EPaperSource.BeCo_LHM:
                case GDeclaration.EPaperSource.BeCoSR:
                case GDeclaration.EPaperSource.BeCo_SR:
                    return RecycleStack1;

                default:
                    break;
            }

            return false;
        }
   }
}
