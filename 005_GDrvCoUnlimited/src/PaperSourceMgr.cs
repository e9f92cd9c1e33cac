/*
 * Fetches one ticket for a job on a Co460 transport. It picks where the ticket comes from for a
 * given paper source and moves it to the coder, or to the RF position for contactless media.
 * GetTicket is the entry point: it first resets CodingOptions and SourcePosition, then branches to
 * leporello handling, to a rotation over chained stackers, or to a single direct transport.
 * Callers should read those two properties only after GetTicket returns. Across calls it remembers
 * which of the three stackers proved empty, so chained sources start with a stacker not yet known
 * to be empty.
 */
using System;
using GBasicCS;
using GDevice;
using TorvoZo.Oss.Devices;
using TransportPosition = TorvoZo.Oss.Devices.Co460.TransportPosition;
using TransportOptions = TorvoZo.Oss.Devices.Co460.TransportOptions;
using CodingOptions = TorvoZo.Oss.Devices.Co460.CodingOptions;
using CardPositions = TorvoZo.Oss.Devices.Co460.CardPositions;

namespace GDrvCoUnlimited
{
    class PaperSourceMgr
    {
        #region Fields
        /// <summary>
        /// One flag per stacker, with indexes 0 to 2 for Stacker1 to Stacker3, shared by every
        /// chain. A flag is set when a transport from that stacker fails as empty or as a double
        /// feed, and all flags are cleared only when a whole chain fails in one call.
        /// </summary>
        private Boolean[] _isStackerEmpty;
        private GGDrvCoUnlimited _driver;
        /// <summary>
        /// When false, an optimized leporello batch force-cuts every ticket; see
        /// GetTicketLeporello.
        /// </summary>
        private Boolean _batchCut;

        /// <summary>
        /// Results left for the caller. They are changed from None and the destination position
        /// only on the optimized leporello path.
        /// </summary>
        private CodingOptions _codingOptions;
        private TransportPosition _sourcePosition;

        #endregion

        #region Properties

        private Co460 co460 { get { return _driver.co460; } }

        #endregion

        #region Functions

        private void ResetStackerEmpty()
        {
            Array.Clear(_isStackerEmpty, 0, _isStackerEmpty.Length);
        }

        /// <summary>
        /// Maps Stacker1 to Stacker3 onto indexes 0 to 2, and any other position onto -1.
        /// IsStackerEmpty and SetStackerEmpty use that value as an array index, so only stacker
        /// positions may be passed to them.
        /// </summary>
        static int GetStacker(TransportPosition tpos)
        {
            switch (tpos)
            {
                case TransportPosition.Stacker1: return 0;
                case TransportPosition.Stacker2: return 1;
                case TransportPosition.Stacker3: return 2;
                default: return -1;
            }
        }

        Boolean IsStackerEmpty(TransportPosition tpos)
        {
            return (_isStackerEmpty[GetStacker(tpos)]);
        }
        void SetStackerEmpty(TransportPosition tpos, Boolean state)
        {
            _isStackerEmpty[GetStacker(tpos)] = state;
        }

        public PaperSourceMgr(GGDrvCoUnlimited driver, Boolean batchCut)
        {
            _driver = driver;
            _isStackerEmpty = new Boolean[3];
            _batchCut = batchCut;

        }

        public CodingOptions CodingOptions { get { return _codingOptions; } }

        public TransportPosition SourcePosition { get { return _sourcePosition; } }

        public void ResetCodingOptionsAndSourcePosition(TransportPosition sourcePos)
        {
            _codingOptions = CodingOptions.None;
            _sourcePosition = sourcePos;
        }

        public static TransportPosition GetDestinationPosition(GDeclaration.EPaperSource paperSource)
        {
            if (PrinterSource.IsPrinterSourceContactless(paperSource))
            {
                // dest. position for contactless
                return TransportPosition.RF;
            }
            else
            {
                // dest. position for paper
                return TransportPosition.Coder;
            }
        }

        /// <summary>
        /// batchNumOrder and batchQuantity matter only for leporello sources. TaCoHSR returns right
        /// after the reset. Other non-leporello sources do nothing when a ticket already sits in
        /// the read position.
        /// </summary>
        public void GetTicket(GDeclaration.EPaperSource paperSource, int batchNumOrder, int batchQuantity,
                                Boolean optimizeLeporelloBatch)
        {
            TransportPosition destPos = GetDestinationPosition(paperSource);
            ResetCodingOptionsAndSourcePosition(destPos);

            switch (paperSource)
            {
                case GDeclaration.EPaperSource.TaCoHSR:
                    // if ticket already in OSS, do nothing
                    return;

                case GDeclaration.EPaperSource.LeporelloA1:
                case GDeclaration.EPaperSource.LeporelloB1:
                case GDeclaration.EPaperSource.LeporelloAB:
                case GDeclaration.EPaperSource.BCM:
                    GetTicketLeporello(paperSource, destPos, batchNumOrder, batchQuantity, optimizeLeporelloBatch);
                    return;
                default:
                    break;  // avoid warning
            }

            // if ticket already in OSS position, do nothing
            if (CardPositions.IsTicketInReadPosition(co460.GetCardPositions()))
                return;

            // Chained sources try several stackers in turn. Any other source maps to one position
            // through SimplePaperSourceToCoder and is moved with a single transport.
            TransportPosition[] chainedStacks;
            if ((chainedStacks = GetChainedStacks(paperSource)) != null)
                GetTicketChainedStacks(chainedStacks, destPos, TransportOptions.NoOptions);
            else
            {
                TransportPosition sourcePos = SimplePaperSourceToCoder(paperSource);
                co460.Transport(sourcePos, destPos, TransportOptions.NoOptions);
            }
        }

        /// <summary>
        /// Without optimization, or for a non-paper source, the ticket is moved at once with NoCut.
        /// With optimization nothing is moved here; the chosen source and a coding option are
        /// stored for the caller instead.
        /// </summary>
        private void GetTicketLeporello(GDeclaration.EPaperSource paperSource, TransportPosition destPos,
                                        int batchNumOrder, int batchQuantity, Boolean optimizeLeporelloBatch)
        {
            CardPositions pos = co460.GetCardPositions();
            Boolean ticketInLeporello1 = CardPositions.IsTicketInLeporello1Position(pos);
            Boolean ticketInLeporello2 = CardPositions.IsTicketInLeporello2Position(pos);

            // Example: batchQuantity 5 with batchNumOrder 3 gives 2, so no cut is forced, and
            // batchNumOrder 4 gives 1, so the ticket is ejected. A result of 0 or less falls to
            // the last branch, which checks the read position.
            int ticketsRemaining = batchQuantity - batchNumOrder; // how many ticket remain to distribute  ( >= 1)

            TransportPosition sourcePos;

            // LeporelloAB prefers Leporello1. It uses Leporello2 only when a ticket is there and
            // not in Leporello1, and falls back to Leporello1 when neither holds one.
            if (paperSource == GDeclaration.EPaperSource.LeporelloAB)
            {
                if (ticketInLeporello1) sourcePos = TransportPosition.Leporello1;
                else if (ticketInLeporello2) sourcePos = TransportPosition.Leporello2;
                else sourcePos = TransportPosition.Leporello1;
            }
            else
                sourcePos = SimplePaperSourceToCoder(paperSource);

            Boolean isSourcePaper = PrinterSource.IsPrinterSourcePaper(paperSource);
            if (optimizeLeporelloBatch && isSourcePaper)
            {
                _sourcePosition = sourcePos;

                // Without batch cutting, or for a one-ticket batch, every ticket is force-cut.
                if (!_batchCut || batchQuantity == 1)
                    _codingOptions = CodingOptions.ForceCutting;
                else if (ticketsRemaining >= 2)
                    _codingOptions = CodingOptions.None;
                else if (ticketsRemaining == 1)
                    _codingOptions = CodingOptions.ForceEject;
                else
                {
                    if (CardPositions.IsTicketInReadPosition(pos))
                        _codingOptions = CodingOptions.None;
                    else
                        _codingOptions = CodingOptions.ForceCutting;
                }

            }
            else
                co460.Transport(sourcePos, destPos, TransportOptions.NoCut);




        }

        /// <summary>
        /// Starts at the first stacker not flagged empty and moves round-robin on StackEmpty or
        /// StackDoubleFeed, flagging each stacker that fails. Example with Stacker1 to Stacker3 and
        /// Stacker1 already flagged: it starts at index 1. If Stacker2 and Stacker3 fail, Stacker1
        /// is tried again. If that fails too, the index is back at 1, so all flags are cleared and
        /// the error is rethrown. Any other device error is rethrown without touching the flags,
        /// and a success leaves them as they are.
        /// </summary>
        private void GetTicketChainedStacks(TransportPosition[] chainedStacks,
                                            TransportPosition destPos,
                                            TransportOptions optTransport)
        {

            int firstStacker = FindFirstNonEmptyStacker(chainedStacks);

            int idxStack = firstStacker;

            while (true)
            {
                TransportPosition pos = chainedStacks[idxStack];
                try
                {
                    co460.Transport(pos, destPos, optTransport);
                }
                catch (DeviceException de)
                {
                    if (de.Error == DeviceErrorCode.StackEmpty ||
                        de.Error == DeviceErrorCode.StackDoubleFeed)
                    {
                        SetStackerEmpty(pos, true);
                        idxStack = (idxStack + 1) % chainedStacks.Length;
                        if (idxStack == firstStacker)
                        {
                            ResetStackerEmpty();
                            throw de;
                        }
                        continue;
                    }
                    throw de;
                }
                break;
            }

        }

        /// <summary>
        /// Returns 0 when every stacker in the chain is flagged, so the rotation then begins at the
        /// first one.
        /// </summary>
        private int FindFirstNonEmptyStacker(TransportPosition[] chainedStacks)
        {
            for (int i = 0; i < chainedStacks.Length; ++i)
            {
                TransportPosition pos = chainedStacks[i];
                if (!IsStackerEmpty(pos))
                    return i;
            }
            return 0;
        }

        /// <summary>
        /// Several sources share a stacker; for example, Stack2, StackWM, Stack1 and BeCo_LHM all
        /// map to Stacker1. Sources without a mapping here, including the chained ones and
        /// LeporelloAB, give Unknown.
        /// </summary>
        public static TransportPosition SimplePaperSourceToCoder(GDeclaration.EPaperSource paperSource)
        {

            switch (paperSource)
            {
                case GDeclaration.EPaperSource.Stack2: return TransportPosition.Stacker1;      // Batch Cutter Stacker
                case GDeclaration.EPaperSource.Stack3: return TransportPosition.Stacker2;
                case GDeclaration.EPaperSource.Stack4: return TransportPosition.Stacker3;
                case GDeclaration.EPaperSource.StackWM: return TransportPosition.Stacker1;
                case GDeclaration.EPaperSource.Front: return TransportPosition.MotorEntrance;
                case GDeclaration.EPaperSource.Stack1: return TransportPosition.Stacker1;      // Batch Cutter Stacker
                case GDeclaration.EPaperSource.Stack2A: return TransportPosition.Stacker2;
                case GDeclaration.EPaperSource.Stack3A: return TransportPosition.Stacker3;
                case GDeclaration.EPaperSource.BeCo_LHM: return TransportPosition.Stacker1;    // Batch Cutter Stacker
                case GDeclaration.EPaperSource.BeCo_LHT: return TransportPosition.MotorEntrance;
                case GDeclaration.EPaperSource.LeporelloA1: return TransportPosition.Leporello1;
                case GDeclaration.EPaperSource.LeporelloB1: return TransportPosition.Leporello2;
                case GDeclaration.EPaperSource.BCM: return TransportPosition.Leporello1;
                default: return TransportPosition.Unknown;
            }
        }

        /// <summary>
        /// Returns the stackers to rotate over in order, or null when the source uses a single
        /// position. A new array is built on every call.
        /// </summary>
        private static TransportPosition[] GetChainedStacks(GDeclaration.EPaperSource paperSource)
        {
            switch (paperSource)
            {
                case GDeclaration.EPaperSource.TaCoSR:
                case GDeclaration.EPaperSource.BeCoSR:
                    return new TransportPosition[] { TransportPosition.Stacker1, TransportPosition.Stacker2 };
                case GDeclaration.EPaperSource.StackWL:
                case GDeclaration.EPaperSource.BeCo_SR:
                    return new TransportPosition[] { TransportPosition.Stacker1, TransportPosition.Stacker2, TransportPosition.Stacker3 };
                default: return null;
            }
        }

        #endregion
    }
}
