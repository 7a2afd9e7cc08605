/*
 * Builds fixed-length command frames for a connected device as text. Each frame is space-separated
 * lowercase hex: two header bytes, a send byte, a request id, an attempt id, a category byte, a
 * type byte and 26 payload bytes, 33 bytes in all. The instance holds shared mutable state: the
 * request and attempt counters with their formatted tokens, four per-feature id tokens, and the 26
 * payload slots. Every builder method first advances the counters it is asked to, then overwrites
 * all 26 payload slots, then reads one frame property that concatenates the current header, ids,
 * category, type and payload. Filter coefficients become 3-byte fields: each is scaled by 2^20,
 * truncated, reduced to its low 22 bits in two's complement and padded to six hex digits.
 * sinElCommands covers the commands that carry at most one leading value; it reports unsupported
 * commands in a message box and returns an empty string.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace UtilitiesLibrary
{
    // This class keeps track of the scale factor and replicates the byte commands
    // to send to Jenga 
    public class ControllerCommands
    {
        /// <summary>
        /// Multiplier of 2^20 that turns a coefficient into fixed point before it is masked to 22
        /// bits. 1.0 becomes 0x100000 and so the bytes 10 00 00, and 0.5 becomes 0x080000. -0.5
        /// becomes 0x380000, because the mask keeps the low 22 bits of the two's-complement int.
        /// </summary>
        private const double SCALE_TO_20 = 1048576.0;
        /// <summary>
        /// The only token without a leading space, so joining it with the following space-prefixed
        /// tokens gives single spacing throughout, as in "00 db dd 01 01 ...".
        /// </summary>
        private const string dataHeader = "00 db";
        /// <summary>
        /// Third byte of every frame, placed between the header and the request id by each frame
        /// property.
        /// </summary>
        private const string dataSend = " dd";
        /// <summary>
        /// These three padding constants hold seven, eight and ten zero-byte tokens respectively.
        /// Each token has the same space-prefixed form as the payload slots, so a constant can be
        /// appended directly to a spaced frame string.
        /// </summary>
        public const string subGainPad = " 00 00 00 00 00 00 00";
        public const string eqFilterEndPad = " 00 00 00 00 00 00 00 00";
        public const string endPad = " 00 00 00 00 00 00 00 00 00 00";


        /// <summary>
        /// Requests and attempts are range from 01 - ff
        /// </summary>
        private int attempt = 1;
        /// <summary>
        /// Formatted token for the request counter, the fourth byte of each frame. It reads " 00"
        /// until the first request increment; after that incrementSpecificId keeps it in 01..ff,
        /// because the counter wraps from 255 back to 1. Assigning RequestId directly can put other
        /// text here.
        /// </summary>
        private string requestId = " 00";
        /// <summary>
        /// Formatted token for attempt, the fifth byte of each frame. The counter starts at 1, so
        /// early frames carry " 01". resetAttempt and incrementSpecificId rewrite this token from
        /// the counter, so the two stay in step unless AttemptId is assigned directly.
        /// </summary>
        private string attemptId = " 01";

        // variables for the ids to handle early message completion
        private int request, rmc, eqLow, eqHigh, sub;
        /// <summary>
        /// Per-feature id tokens. setIndex writes them from parsed hex text, and eqLeftRight writes
        /// the two eq ids from the current request id.
        /// </summary>
        private string rmcId = " 00";
        private string eqLowId = " 00";
        private string eqHighId = " 00";
        private string subId = " 00";

        // variables for the payload
        private string payload0 = " 00";
        private string payload1 = " 00";
        private string payload2 = " 00";
        private string payload3 = " 00";
        private string payload4 = " 00";
        private string payload5 = " 00";
        private string payload6 = " 00";
        private string payload7 = " 00";
        private string payload8 = " 00";
        private string payload9 = " 00";
        private string payload10 = " 00";
        private string payload11 = " 00";
        private string payload12 = " 00";
        private string payload13 = " 00";
        private string payload14 = " 00";
        private string payload15 = " 00";
        private string payload16 = " 00";
        private string payload17 = " 00";
        private string payload18 = " 00";
        private string payload19 = " 00";
        private string payload20 = " 00";
        private string payload21 = " 00";
        private string payload22 = " 00";
        private string payload23 = " 00";
        private string payload24 = " 00";
        private string payload25 = " 00";



        #region Categories and Types
        /// <summary>
        /// Category bytes are public mutable fields, not constants, so assigning one changes the
        /// sixth byte of every frame built afterwards in that category. For example, rmcCat feeds
        /// RmcEnable through RmcAlignment.
        /// </summary>
        public string rmcCat = " 01";
        public string eqCat = " 02";
        public string muteCat = " 03";
        public string subCat = " 04";
        public string volCat = " 05";
        public string linkCat = " 07";
        public string sysCat = " 08";
        public string chanCat = " 09";

        /// <summary>
        /// Type bytes for the system category, which become the seventh byte of a frame. Like the
        /// categories they are assignable fields, so a change here alters every later frame that
        /// uses them.
        /// </summary>
        public string powerUpType = " 82";
        public string powerDownType = " 80";
        public string ackType = " 89";
        public string resetType = " 83";
        public string firmDetachType = " 85";
        public string writeType = " 87";
        public string delayType = " 7d";
        public string levelType = " 7e";
        public string alignType = " 7f";

        /// <summary>
        /// Type bytes paired with linkCat. Every read type goes out through sinElCommands with zero
        /// payload apart from payload0. Most up types are filled by a dedicated builder;
        /// linkUpEQType and linkUpMuteType go through sinElCommands instead.
        /// </summary>
        public string linkHelloType = " 5a";
        public string linkEndType = " 7b";
        public string linkReadRMCType = " 5c";
        public string linkUpRMCType = " 70";
        public string linkReadLevelLeftType = " 5e";
        public string linkUpLevelLeftType = " 71";
        public string linkReadLevelRightType = " 60";
        public string linkUpLevelRightType = " 72";
        public string linkReadRMCFilterType = " 62";
        public string linkUpRMCFilterType = " 73";
        public string linkReadEQType = " 64";
        public string linkUpEQType = " 75";
        public string linkUpEqLowType = " 76";
        public string linkUpEqHighType = " 77";
        public string linkReadSubType = " 66";
        public string linkUpSubType = " 78";
        public string linkReadSubXoverLPType = " 68";
        public string linkUpSubXoverLPType = " 79";
        public string linkReadSubXoverHPType = " 6a";
        public string linkUpSubXoverHPType = " 7a";
        public string linkReadMuteType = " 6c";
        public string linkUpMuteType = " 74";
        public string linkReadVolumeType = " 6e";

        /// <summary>
        /// Type bytes paired with rmcCat. The filter, level and alignment frames carry coefficients
        /// from rmcFilter, rmcAndSysLevels and rmcAlignment; enable, start, solo, cancel and end
        /// are built by sinElCommands.
        /// </summary>
        public string rmcEnableType = " 10";
        public string rmcStartType = " 11";
        public string rmcSoloType = " 12";
        public string rmcFilterType = " 14";
        public string rmcAlignmentType = " 15";
        public string rmcLevelLeftType = " 16";
        public string rmcLevelRightType = " 17";
        public string rmcCancelType = " 18";
        public string rmcEndType = " 19";

        /// <summary>
        /// Paired with eqCat. eqEnableType is sent through sinElCommands, and the low and high
        /// types through eqLeftRight.
        /// </summary>
        public string eqEnableType = " 20";
        public string eqLowType = " 21";
        public string eqHighType = " 22";

        /// <summary>
        /// Paired with subCat. subGainType is used by subGainCommand, while subEnableType and
        /// subPolarityType are used by sinElCommands.
        /// </summary>
        public string subEnableType = " 40";
        public string subGainType = " 43";
        public string subXOverType = " 41";
        public string subPolarityType = " 42";

        /// <summary>
        /// Paired with muteCat in MuteEnable, which sinElCommands builds with the enable value in
        /// payload0.
        /// </summary>
        public string muteEnableType = " 30";
        #endregion

        #region ID and Encoding Functions


        /// <summary>
        /// Reset the attempt id; this should take place when INITSESS is pushed. All other request ids
        /// shouldn't reset in rare cases of where a user doesn't know about the difference between request
        /// and attempt id. The farther along in the original request, the more information is preserved.
        /// 
        ///  For example, if an initsess is pushed with request id 01 and atempt id 05 and the value goes to
        ///  00 because of faulty jenga and they push the rmc bypass again, the request id should be 02 and the
        ///  attempt id should be 06, keeping track of the faulty jenga for debugging purposes. Of course, 
        ///  pushing full updade or all defaults would set the id's to 01 and 02
        /// </summary>
        public void resetAttempt()
        {
            // Only the attempt counter goes back to 1. The request counter keeps counting, so the
            // next frame after a reset carries the continuing request sequence with attempt " 01".
            attempt = 1;
            // The token is regenerated from the counter, so later attempt increments continue from
            // 2 and the token and counter agree.
            attemptId = this.fixHexString(attempt);

        }




        #endregion
        #region Commands
        /// <summary>
        /// Request will handle variable instantiation
        /// </summary>
        public string RequestId
        {
            // Returns the token exactly as it will appear as the fourth byte of the next frame,
            // unless a builder increments it first.
            get { return requestId; }
            // Only the string is replaced; the numeric request counter behind it is untouched.
            // getId and the next incrementSpecificId("request") work from the counter, and the
            // increment discards the assigned text.
            set { requestId = value; }
        }

        public string AttemptId
        {
            get { return attemptId; }
            // As with RequestId, assigning here does not move the attempt counter. resetAttempt or
            // the next attempt increment rebuilds the token from the counter and overwrites the
            // assigned text.
            set { attemptId = value; }
        }

        /// <summary>
        /// Holds the text token for the rmc id. setIndex("rmc") also sets it, after parsing hex and
        /// reformatting.
        /// </summary>
        public string RMCId
        {
            get { return rmcId; }
            set { rmcId = value; }
        }

        /// <summary>
        /// eqLeftRight also writes this token for the high-band commands, copying the request id
        /// that was in effect for that frame. setIndex("heq") can replace it with parsed text.
        /// </summary>
        public string EQHighId
        {
            get { return eqHighId; }
            set { eqHighId = value; }
        }

        /// <summary>
        /// eqLeftRight writes this token for both the link and the RMC low-band commands.
        /// setIndex("leq") can replace it, so whichever runs last decides its value.
        /// </summary>
        public string EQLowId
        {
            get { return eqLowId; }
            set { eqLowId = value; }
        }

        /// <summary>
        /// setIndex("sub") writes this token too, from a parsed hex value reformatted by
        /// fixHexString.
        /// </summary>
        public string SubId
        {
            get { return subId; }
            set { subId = value; }
        }

        /*********************************************SYSTEM COMMANDS*********************************/

        // Systems are enable in powered up or normal link modes
        public string SystemPowerUp
        {
            // Reads shared state at call time. The frame reflects whatever payload the most recent
            // builder left, so reading it directly after sysWrite would carry that call's filter
            // coefficients.
            get
            {
                // Concatenates 33 byte tokens: header, send byte, request id, attempt id,
                // category, type, then payload0..payload25. On a fresh instance,
                // sinElCommands(true, false, 1, systemPowerUp) yields "00 db dd 01 01 08 82 01"
                // followed by 25 " 00" tokens.
                return dataHeader + dataSend + requestId + attemptId + sysCat + powerUpType +
                                payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                                payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                                payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                                payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                                payload24 + payload25;
            }
        }

        // Systems are disabled in powered up or normal link modes
        public string SystemPowerDown
        {
            get
            {
                // Differs from SystemPowerUp only in the type byte, giving "... 08 80 ...".
                // sinElCommands returns it for commands.systemPowerDown with the enable value in
                // payload0.
                return dataHeader + dataSend + requestId + attemptId + sysCat + powerDownType +
                                payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                                payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                                payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                                payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                                payload24 + payload25;
            }
        }

        // Forces a system response; the reponse code is a factory reset to the payload position
        // This also signifies the waiting for any form of response.
        public string SystemFactoryReset
        {
            get
            {
                // Category 08 with type 83. sinElCommands builds it for commands.systemFactReset,
                // so when built that way only payload0 can be non-zero.
                return dataHeader + dataSend + requestId + attemptId + sysCat + resetType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Forces a system response; the reponse code is a firmware detach to the payload position
        // This also signifies the waiting for any form of response.
        public string SystemFirmwareDetach
        {
            get
            {
                // Category 08 with type 85. sinElCommands returns it for
                // commands.systemFirmDetach, with payload1..25 zeroed.
                return dataHeader + dataSend + requestId + attemptId + sysCat + firmDetachType +
                           payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                           payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                           payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                           payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                           payload24 + payload25;
            }
        }

        // Response packet
        public string SystemAck
        {
            get
            {
                // Category 08 with type 89. sinElCommands returns it for commands.systemAck,
                // carrying whatever enable value the caller passed in payload0.
                return dataHeader + dataSend + requestId + attemptId + sysCat + ackType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // The controlling software has to modify the jenga's flash memory as shown here:
        /**
         *                     index          speaker
         *                               /                 \
         *  00db  dd 00 08 87 02  2 000000  00000006  000000 09090910 09090910 09090910 09090910 09090910 09090910 09090910 09090910
         *                      type       addr
         */
        public string SystemWrite
        {
            get
            {
                // Filled by sysWrite under category 08 and type 87: the filter number in payload0,
                // five 3-byte coefficients in payload1..15 and zeros in payload16..25.
                return dataHeader + dataSend + requestId + attemptId + sysCat + writeType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // The controlling software has to modify the jenga's flash memory as shown here:
        /**
         *                   index          speaker
         *                               /                 \
         *  00db  dd 00 08 7d 02  2 000000  00000006  000000 00000000 00000000 00000000
         *                      type       addr
         */
        public string SystemDelay
        {
            get
            {
                // Filled by sysDelay with speaker and index in payload0 and payload1 and zeros
                // elsewhere, under type 7d.
                return dataHeader + dataSend + requestId + attemptId + sysCat + delayType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // The controlling software has to modify the jenga's flash memory as shown here:
        /**
         *                  index         speaker
         *                            /                 \
         *  00db  dd 00 08 7e 02  2 000000  00000006  000000 00001c19 09091c19 00001c19 09091c19 000000d6 09090861 09090861
         *                     type       addr
         */
        public string SystemLevel
        {
            get
            {
                // Filled by sysLevel under type 7e: speaker and index, then five 3-byte
                // coefficients in payload2..16.
                return dataHeader + dataSend + requestId + attemptId + sysCat + levelType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // The controlling software has to modify the jenga's flash memory as shown here:
        /**
         *                 index3 index2 index1 index0     speaker
         *                                       /                 \
         *  00db  dd 00 08 7f 01  2 000000  00000006  000000 09090861 00000000 00000000 00000000
         *                     type       addr
         */
        public string SystemAlign
        {
            get
            {
                // Filled by sysAlignment, with the speaker in payload0 and one 3-byte coefficient
                // in payload1..3. sinElCommands command systemAlign also returns this frame, but with only
                // payload0 set.
                return dataHeader + dataSend + requestId + attemptId + sysCat + alignType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        /*********************************************LINK COMMANDS*********************************/

        // Communication line commands handle ALL commands for linkmode

        // Link is enabled, but no response is guaranteed at the moment
        public string LinkHello
        {
            get
            {
                // Category 07 with type 5a. sinElCommands builds it for commands.linkHello,
                // carrying the enable value in payload0.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkHelloType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Link is disabled, and no acknowledgement is guaranteed 
        public string LinkEnd
        {
            get
            {
                // Category 07 with type 7b. sinElCommands returns it for commands.linkEnd with a
                // single leading payload value.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkEndType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Request command
        public string LinkReadRMC
        {
            get
            {
                // Category 07 with type 5c. This is the request frame produced by sinElCommands
                // for commands.linkReadRmc, with payload1..25 zero.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkReadRMCType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response command to request for the rmc command
        public string LinkUpRMC
        {
            get
            {
                // Filled by linkUpRmc with six single-byte settings in payload0..5 and no
                // coefficients, under type 70.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpRMCType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Request command for left level control 
        public string LinkReadLevelLeft
        {
            get
            {
                // Category 07 with type 5e. sinElCommands returns it for
                // commands.linkReadLevelLeft.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkReadLevelLeftType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response command for left level control
        public string LinkUpLevelLeft
        {
            get
            {
                // Filled by rmcAndSysLevels for commands.linkUpLevelLeft under type 71. The
                // payload layout is the same as RmcLevelLeft; only the category and type bytes
                // differ.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpLevelLeftType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Request command for the right level
        public string LinkReadLevelRight
        {
            get
            {
                // Category 07 with type 60. sinElCommands returns it for
                // commands.linkReadLevelRight.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkReadLevelRightType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response command to right level
        public string LinkUpLevelRight
        {
            get
            {
                // Filled by rmcAndSysLevels for commands.linkUpLevelRight, under type 72.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpLevelRightType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Request command for rmc filter 
        public string LinkReadRMCFilter
        {
            get
            {
                // Category 07 with type 62. sinElCommands returns it for
                // commands.linkReadRmcFilter and also for commands.subgain, so changing this
                // getter changes both of those results.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkReadRMCFilterType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response command for rmc filter
        public string LinkUpRMCFilter
        {
            get
            {
                // Filled by rmcFilter for commands.linkUpRmcFilter under type 73. The payload
                // layout is identical to RmcFilter.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpRMCFilterType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Request command for eq eanble
        public string LinkReadEQ
        {
            get
            {
                // Category 07 with type 64. sinElCommands returns it for commands.linkReadEq.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkReadEQType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response command for eq enable
        public string LinkUpEQ
        {
            get
            {
                // Category 07 with type 75. Unlike the low and high EQ frames, it is built by
                // sinElCommands for commands.linkUpEq, so it carries only the enable value.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpEQType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response command for low eq
        public string LinkUpEQLow
        {
            get
            {
                // Filled by eqLeftRight for commands.linkUpEqLow under type 76; that call also
                // records the request id in EQLowId.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpEqLowType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response command for high eq
        public string LinkUpEQHigh
        {
            get
            {
                // Filled by eqLeftRight for commands.linkUpEqHigh under type 77; that call also
                // records the request id in EQHighId.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpEqHighType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Request command for sub commands
        public string LinkReadSub
        {
            get
            {
                // Category 07 with type 66. sinElCommands returns it for commands.linkReadSub.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkReadSubType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response command for sub commands
        public string LinkUpSub
        {
            get
            {
                // Filled by linkUpSubCommand under type 78: enable, polarity and gain bytes
                // followed by four 3-byte coefficients.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpSubType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Request lp xover command
        public string LinkReadSubXoverLP
        {
            get
            {
                // Category 07 with type 68. sinElCommands returns it for
                // commands.linkReadSubXoverLP.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkReadSubXoverLPType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response lp xover command
        public string LinkUpSubXoverLP
        {
            get
            {
                // Filled by linkUpXover when its command argument is linkUPXoverLP, under type 79.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpSubXoverLPType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Request hp xover command
        public string LinkReadSubXoverHP
        {
            get
            {
                // Category 07 with type 6a. sinElCommands returns it for
                // commands.linkReadSubXoverHP.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkReadSubXoverHPType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response hp xover command
        public string LinkUpSubXoverHP
        {
            get
            {
                // Filled by linkUpXover when its command argument is linkUPXoverHP, under type 7a.
                // The payload is the same as for the LP variant.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpSubXoverHPType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Request Mute command for left and right mute
        public string LinkReadMute
        {
            get
            {
                // Category 07 with type 6c. sinElCommands returns it for commands.linkReadMute.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkReadMuteType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Response Mute command for left and right mute
        public string LinkUpMute
        {
            get
            {
                // Category 07 with type 74. sinElCommands returns it for commands.linkUpMute, with
                // the mute value in payload0.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkUpMuteType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Request volume command
        public string LinkReadVolume
        {
            get
            {
                // Category 07 with type 6e. sinElCommands returns it for commands.linkReadVolume.
                return dataHeader + dataSend + requestId + attemptId + linkCat + linkReadVolumeType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        /*********************************************RMC COMMANDS*********************************/

        // RMC enable command
        public string RmcEnable
        {
            get
            {
                // Category 01 with type 10. sinElCommands returns it for commands.rmcEnable, with
                // the enable value as the only payload byte.
                return dataHeader + dataSend + requestId + attemptId + rmcCat + rmcEnableType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // RMC control on filters, alignment, level, delay, etc
        public string RmcStart
        {
            get
            {
                // Category 01 with type 11. sinElCommands returns it for commands.rmcStart.
                return dataHeader + dataSend + requestId + attemptId + rmcCat + rmcStartType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // RMC control is cancelled.   
        public string RmcCancel
        {
            get
            {
                // Category 01 with type 18. sinElCommands returns it for commands.rmcCancel.
                return dataHeader + dataSend + requestId + attemptId + rmcCat + rmcCancelType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // RMC control is disabled; this includes a reversion back to link for all receipts 
        public string RmcEnd
        {
            get
            {
                // Category 01 with type 19. sinElCommands returns it for commands.rmcEnd.
                return dataHeader + dataSend + requestId + attemptId + rmcCat + rmcEndType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }


        // RMC filter commands 
        public string RmcFilter
        {
            get
            {
                // Filled by rmcFilter for commands.rmcFilter under type 14; the same payload can
                // be sent as LinkUpRMCFilter.
                return dataHeader + dataSend + requestId + attemptId + rmcCat + rmcFilterType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // RMC solo mode; enables all speakers to enable a solo mode 
        public string RmcSolo
        {
            get
            {
                // Category 01 with type 12. sinElCommands returns it for commands.rmcSolo.
                return dataHeader + dataSend + requestId + attemptId + rmcCat + rmcSoloType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // RMC left level control
        public string RmcLevelLeft
        {
            get
            {
                // Filled by rmcAndSysLevels for commands.rmcLevelLeft under type 16.
                return dataHeader + dataSend + requestId + attemptId + rmcCat + rmcLevelLeftType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // RMC right level control
        public string RmcLevelRight
        {
            get
            {
                // Filled by rmcAndSysLevels for commands.rmcLevelRight under type 17.
                return dataHeader + dataSend + requestId + attemptId + rmcCat + rmcLevelRightType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // RMC alignment control
        public string RmcAlignment
        {
            get
            {
                // Filled by rmcAlignment under type 15: seven setting bytes, then four 3-byte
                // coefficients.
                return dataHeader + dataSend + requestId + attemptId + rmcCat + rmcAlignmentType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }
        /*********************************************EQ COMMANDS*********************************/

        // EQ enable command
        public string EQEnable
        {
            get
            {
                // Category 02 with type 20. sinElCommands returns it for commands.eqEnable.
                return dataHeader + dataSend + requestId + attemptId + eqCat + eqEnableType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // EQ control on low
        public string EQLow
        {
            get
            {
                // Filled by eqLeftRight for commands.eqLow under type 21; that call also records
                // the request id in EQLowId.
                return dataHeader + dataSend + requestId + attemptId + eqCat + eqLowType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // EQ control on high
        public string EQHigh
        {
            get
            {
                // Filled by eqLeftRight for commands.eqHigh under type 22; that call also records
                // the request id in EQHighId.
                return dataHeader + dataSend + requestId + attemptId + eqCat + eqHighType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        /*********************************************SUB COMMANDS*********************************/

        // Sub enable command
        public string SubEnable
        {
            get
            {
                // Category 04 with type 40. sinElCommands returns it for commands.subEnable.
                return dataHeader + dataSend + requestId + attemptId + subCat + subEnableType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Sub gain control for lp and hp levels
        public string SubGain
        {
            get
            {
                // Filled by subGainCommand under type 43: the gain byte, then four 3-byte
                // coefficients in payload1..12.
                return dataHeader + dataSend + requestId + attemptId + subCat + subGainType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Sub crossover command
        public string SubXover
        {
            get
            {
                // Category 04 with type 41. Reading it emits the payload slots exactly as the
                // previous builder call left them.
                return dataHeader + dataSend + requestId + attemptId + subCat + subXOverType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        // Sub polarity command
        public string SubPolarity
        {
            get
            {
                // Category 04 with type 42. sinElCommands returns it for commands.subPolarity,
                // with the polarity value in payload0.
                return dataHeader + dataSend + requestId + attemptId + subCat + subPolarityType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }

        /*********************************************MUTE COMMANDS*********************************/

        // Mute status does not impact the systems operation threads
        public string MuteEnable
        {
            get
            {
                // Category 03 with type 30. sinElCommands returns it for commands.muteEnable.
                return dataHeader + dataSend + requestId + attemptId + muteCat + muteEnableType +
                            payload0 + payload1 + payload2 + payload3 + payload4 + payload5 +
                            payload6 + payload7 + payload8 + payload9 + payload10 + payload11 +
                            payload12 + payload13 + payload14 + payload15 + payload16 + payload17 +
                            payload18 + payload19 + payload20 + payload21 + payload22 + payload23 +
                            payload24 + payload25;
            }
        }


        #endregion
        #region Commands For Parsing

        /* This command requires about 62 ms to execute since techniqually 24 packets are sending over the
         * wire.
         * 
         * Changing the post message delay from 20ms to 50ms doesn't necesseraily provid a performance
         * boost, but it seems to improve sessions being lost due to overloading the underlying api
         * */
        public string sysWrite(bool incrementRequest, bool increamentAttempt, int filterNumber, double[] AB)
        {
            // Builds a flash-write frame for one filter. The counters advance before anything
            // else, so the returned frame carries the new ids. AB needs at least five elements
            // because indices 0..4 are read. After the filter number, the payload order is AB[2],
            // AB[3], AB[4], AB[0], AB[1], three bytes each.
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            string sendA1 = "", sendA2 = "", sendB0 = "", sendB1 = "", sendB2 = "";

            // fixHexString gives a single byte only for 0..255. A larger filter number such as 256
            // becomes " 100", which puts an extra digit into the frame.
            payload0 = fixHexString(filterNumber);

            // Each coefficient is scaled by 2^20, truncated toward zero, cut to its low 22 bits,
            // printed as hex and padded to six digits. AB[2] = -0.5 gives -524288, masked to
            // 0x380000, so "380000" and payload bytes 38 00 00. AB[2] = 0.25 gives "040000".
            sendA1 = padZeros(Convert.ToString((int)(AB[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA2 = padZeros(Convert.ToString((int)(AB[3] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendB0 = padZeros(Convert.ToString((int)(AB[4] * SCALE_TO_20) & 0x3FFFFF, 16));
            // The last two fields come from the start of AB, so the frame order differs from the
            // array order.
            sendB1 = padZeros(Convert.ToString((int)(AB[0] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendB2 = padZeros(Convert.ToString((int)(AB[1] * SCALE_TO_20) & 0x3FFFFF, 16));



            // padZeros returns exactly six digits for a masked value, so the three two-character
            // slices are always in range. They split the value most significant byte first.
            payload1 = " " + sendA1.Substring(0, 2);
            payload2 = " " + sendA1.Substring(2, 2);
            payload3 = " " + sendA1.Substring(4, 2);

            payload4 = " " + sendA2.Substring(0, 2);
            payload5 = " " + sendA2.Substring(2, 2);
            payload6 = " " + sendA2.Substring(4, 2);

            payload7 = " " + sendB0.Substring(0, 2);
            payload8 = " " + sendB0.Substring(2, 2);
            payload9 = " " + sendB0.Substring(4, 2);

            payload10 = " " + sendB1.Substring(0, 2);
            payload11 = " " + sendB1.Substring(2, 2);
            payload12 = " " + sendB1.Substring(4, 2);

            payload13 = " " + sendB2.Substring(0, 2);
            payload14 = " " + sendB2.Substring(2, 2);
            payload15 = " " + sendB2.Substring(4, 2);

            // Trailing slots are reset explicitly. The slots are shared fields, so without this
            // step a longer earlier payload, such as sysLevel's, would leak into this frame.
            payload16 = " " + "00";
            payload17 = " " + "00";
            payload18 = " " + "00";

            payload19 = " " + "00";
            payload20 = " " + "00";
            payload21 = " " + "00";

            payload22 = " " + "00";
            payload23 = " " + "00";
            payload24 = " " + "00";

            payload25 = " " + "00";

            // SystemWrite is read only after every slot is set; reading it earlier would return
            // the previous call's payload.
            return SystemWrite;


        }

        // 60 ms for this command to complete
        public string sysLevel(bool incrementRequest, bool increamentAttempt, int speaker, int index, double B0, double[] Q1, double[] Q0)
        {
            // Builds a level frame for one speaker and index. Q1 and Q0 each need at least four
            // elements, and only elements 2 and 3 of each are sent. The payload is speaker, index,
            // then B0, Q1[2], Q1[3], Q0[2], Q0[3] at three bytes each in payload2..16, with zeros
            // after.
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            string sendB0 = "", sendBQ1 = "", sendA1Q1 = "", sendA2Q1 = "", sendBQ0 = "";

            // shifts the mod value depending on the speaker being used
            payload0 = fixHexString(speaker);
            // The index takes the second slot, so the coefficients start one slot later than in
            // rmcAndSysLevels, which has no index byte.
            payload1 = fixHexString(index);

            // Uses the same 2^20 fixed-point encoding as sysWrite; B0 = 1.0 gives 0x100000 and the
            // bytes 10 00 00.
            sendB0 = padZeros(Convert.ToString((int)(B0 * SCALE_TO_20) & 0x3FFFFF, 16));
            sendBQ1 = padZeros(Convert.ToString((int)(Q1[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA1Q1 = padZeros(Convert.ToString((int)(Q1[3] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA2Q1 = padZeros(Convert.ToString((int)(Q0[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendBQ0 = padZeros(Convert.ToString((int)(Q0[3] * SCALE_TO_20) & 0x3FFFFF, 16));




            payload2 = " " + sendB0.Substring(0, 2);
            payload3 = " " + sendB0.Substring(2, 2);
            payload4 = " " + sendB0.Substring(4, 2);

            payload5 = " " + sendBQ1.Substring(0, 2);
            payload6 = " " + sendBQ1.Substring(2, 2);
            payload7 = " " + sendBQ1.Substring(4, 2);

            payload8 = " " + sendA1Q1.Substring(0, 2);
            payload9 = " " + sendA1Q1.Substring(2, 2);
            payload10 = " " + sendA1Q1.Substring(4, 2);

            payload11 = " " + sendA2Q1.Substring(0, 2);
            payload12 = " " + sendA2Q1.Substring(2, 2);
            payload13 = " " + sendA2Q1.Substring(4, 2);

            payload14 = " " + sendBQ0.Substring(0, 2);
            payload15 = " " + sendBQ0.Substring(2, 2);
            payload16 = " " + sendBQ0.Substring(4, 2);

            // Nine trailing slots are zeroed; together with the 17 written above, this call sets
            // all 26 slots.
            payload17 = " " + "00";
            payload18 = " " + "00";
            payload19 = " " + "00";

            payload20 = " " + "00";
            payload21 = " " + "00";
            payload22 = " " + "00";

            payload23 = " " + "00";
            payload24 = " " + "00";
            payload25 = " " + "00";

            // Returns the level frame (category 08, type 7e) with the ids as advanced at the top
            // of the method.
            return SystemLevel;


        }

        // For shifting or not shifting 24 packets between fw and sw; sw shifts packets already on fw not in use to be in use
        // shift delay shifts packet 8-11 from 4,5,6, then the opposite
        // shift level / align shift 12-23 from the 8,9,10,11 bank
        // Shifting bank reduces packet time, but not to a huge amount; shifting does however save memory space
        public string sysDelay(bool incrementRequest, bool increamentAttempt, int speaker, int index) 
        {
            // Builds a delay frame that holds just speaker and index; the remaining 24 slots are
            // zeroed, so no coefficient data is sent. As in every builder here, the ids advance
            // first.
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            // speaker and index each need to be 0..255 to stay a single byte token.
            payload0 = fixHexString(speaker);
            payload1 = fixHexString(index);

            // All 24 following slots are zeroed, so the delay frame never carries data left over
            // from the previous build.
            payload2 = " " + "00";
            payload3 = " " + "00";
            payload4 = " " + "00";

            payload5 = " " + "00";
            payload6 = " " + "00";
            payload7 = " " + "00";

            payload8 = " " + "00";
            payload9 = " " + "00";
            payload10 = " " + "00";

            payload11 = " " + "00";
            payload12 = " " + "00";
            payload13 = " " + "00";

            payload14 = " " + "00";
            payload15 = " " + "00";
            payload16 = " " + "00";

            payload17 = " " + "00";
            payload18 = " " + "00";
            payload19 = " " + "00";

            payload20 = " " + "00";
            payload21 = " " + "00";
            payload22 = " " + "00";

            payload23 = " " + "00";
            payload24 = " " + "00";
            payload25 = " " + "00";

            // Returns category 08 with type 7d.
            return SystemDelay;
        }

        /// <summary>
        /// Builds an alignment frame with the speaker in payload0 and one coefficient, encoded like
        /// the others, in payload1..3; all later slots are zero. For AB = 0.125 the scaled value is
        /// 131072 = 0x20000, padded to "020000", giving the bytes 02 00 00.
        /// </summary>
        public string sysAlignment(bool incrementRequest, bool increamentAttempt, int speaker, double AB)
        {
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            payload0 = fixHexString(speaker);

            string sendA = "";
            // A value of 4.0 or more scales to at least 0x400000, and the mask drops the bits
            // above the low 22. 4.0 itself therefore encodes as 000000.
            sendA = padZeros(Convert.ToString((int)(AB * SCALE_TO_20) & 0x3FFFFF, 16));

            payload1 = " " + sendA.Substring(0, 2);
            payload2 = " " + sendA.Substring(2, 2);
            payload3 = " " + sendA.Substring(4, 2);

            payload4 = " " + "00";
            payload5 = " " + "00";
            payload6 = " " + "00";

            payload7 = " " + "00";
            payload8 = " " + "00";
            payload9 = " " + "00";

            payload10 = " " + "00";
            payload11 = " " + "00";
            payload12 = " " + "00";
            payload13 = " " + "00";

            payload14 = " " + "00";
            payload15 = " " + "00";
            payload16 = " " + "00";

            payload17 = " " + "00";
            payload18 = " " + "00";
            payload19 = " " + "00";

            payload20 = " " + "00";
            payload21 = " " + "00";
            payload22 = " " + "00";

            payload23 = " " + "00";
            payload24 = " " + "00";
            payload25 = " " + "00";

            return SystemAlign;
        }

        // 162 ms
        public string linkUpRmc(bool incrementRequest, bool increamentAttempt, int enable, int config, int leftdelay, int rightdelay, int subdelay, int align)
        {
            // Builds the link-mode RMC update: six integer settings as single bytes in
            // payload0..5, no coefficients, and zeros in payload6..25. Each value should be
            // 0..255, because fixHexString writes larger values with more than two digits.
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            // The frame follows the parameter order: enable, config, left delay, right delay, sub
            // delay, align.
            payload0 = fixHexString(enable);
            payload1 = fixHexString(config);
            payload2 = fixHexString(leftdelay);
            payload3 = fixHexString(rightdelay);
            payload4 = fixHexString(subdelay);
            payload5 = fixHexString(align);

            // The remaining 20 slots are cleared, so the frame content does not depend on earlier
            // calls.
            payload6 = " " + "00";
            payload7 = " " + "00";
            payload8 = " " + "00";

            payload9 = " " + "00";
            payload10 = " " + "00";
            payload11 = " " + "00";

            payload12 = " " + "00";
            payload13 = " " + "00";
            payload14 = " " + "00";

            payload15 = " " + "00";
            payload16 = " " + "00";
            payload17 = " " + "00";

            payload18 = " " + "00";
            payload19 = " " + "00";
            payload20 = " " + "00";

            payload21 = " " + "00";
            payload22 = " " + "00";
            payload23 = " " + "00";

            payload24 = " " + "00";
            payload25 = " " + "00";

            // Returns category 07 with type 70.
            return LinkUpRMC;
        }


        // 62 ms
        public string linkUpSubCommand(bool incrementRequest, bool increamentAttempt, int enable, int polarity, int gain, double B0, double[] AB)
        {

            // Builds the link-mode sub update: three single-byte settings, then B0, AB[2], AB[3]
            // and AB[4] as 3-byte coefficients. AB[0] and AB[1] are not read, but AB still needs
            // at least five elements.
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            string sendA1 = "", sendA2 = "", sendB0 = "", sendB1 = "";

            // B0 is encoded first but placed after the three setting bytes. For example, B0 = -1.0
            // gives -0x100000, masked to 0x300000, so the bytes are 30 00 00.
            sendB0 = padZeros(Convert.ToString((int)(B0 * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA1 = padZeros(Convert.ToString((int)(AB[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA2 = padZeros(Convert.ToString((int)(AB[3] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendB1 = padZeros(Convert.ToString((int)(AB[4] * SCALE_TO_20) & 0x3FFFFF, 16));
                        

            // payload0..2 hold enable, polarity and gain, and the coefficients occupy
            // payload3..14.
            payload0 = fixHexString(enable);

            payload1 = fixHexString(polarity);
            payload2 = fixHexString(gain);

            payload3 = " " + sendB0.Substring(0, 2);
            payload4 = " " + sendB0.Substring(2, 2);
            payload5 = " " + sendB0.Substring(4, 2);

            payload6 = " " + sendA1.Substring(0, 2);
            payload7 = " " + sendA1.Substring(2, 2);
            payload8 = " " + sendA1.Substring(4, 2);

            payload9 = " " + sendA2.Substring(0, 2);
            payload10 = " " + sendA2.Substring(2, 2);
            payload11 = " " + sendA2.Substring(4, 2);

            payload12 = " " + sendB1.Substring(0, 2);
            payload13 = " " + sendB1.Substring(2, 2);
            payload14 = " " + sendB1.Substring(4, 2);

            // Slots 15..25 are cleared so nothing from an earlier, longer payload survives.
            payload15 = " " + "00";
            payload16 = " " + "00";
            payload17 = " " + "00";

            payload18 = " " + "00";
            payload19 = " " + "00";
            payload20 = " " + "00";

            payload21 = " " + "00";
            payload22 = " " + "00";
            payload23 = " " + "00";

            payload24 = " " + "00";
            payload25 = " " + "00";

            // Returns category 07 with type 78.
            return LinkUpSub;



        }

        // 62 ms
        public string linkUpXover(bool incrementRequest, bool increamentAttempt, int command, int sliderIndex, int freq, double[] Q1, double[] Q0)
        {
            // Builds a crossover update: slider index and frequency bytes, then seven 3-byte
            // coefficients in payload2..22, taken as Q1[2], Q1[3], Q1[0], Q1[1], Q0[2], Q0[3],
            // Q0[0]. The command argument only chooses the LP or HP frame afterwards; the payload
            // is the same for both.
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            string sendQ1 = "", sendQ2 = "", sendQ3 = "", sendQ4 = "", sendQ5 = "", sendQ6 = "", sendQ7 = "";

            // Both arrays need at least four elements. The encoding is as elsewhere: 0.75 scales
            // to 786432 = 0xC0000, padded to "0c0000", giving the bytes 0c 00 00.
            sendQ1 = padZeros(Convert.ToString((int)(Q1[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendQ2 = padZeros(Convert.ToString((int)(Q1[3] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendQ3 = padZeros(Convert.ToString((int)(Q1[0] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendQ4 = padZeros(Convert.ToString((int)(Q1[1] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendQ5 = padZeros(Convert.ToString((int)(Q0[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendQ6 = padZeros(Convert.ToString((int)(Q0[3] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendQ7 = padZeros(Convert.ToString((int)(Q0[0] * SCALE_TO_20) & 0x3FFFFF, 16));


            // sliderIndex and freq are written as single bytes, so both should be 0..255.
            payload0 = fixHexString(sliderIndex);
            payload1 = fixHexString(freq);

            payload2 = " " + sendQ1.Substring(0, 2);
            payload3 = " " + sendQ1.Substring(2, 2);
            payload4 = " " + sendQ1.Substring(4, 2);

            payload5 = " " + sendQ2.Substring(0, 2);
            payload6 = " " + sendQ2.Substring(2, 2);
            payload7 = " " + sendQ2.Substring(4, 2);

            payload8 = " " + sendQ3.Substring(0, 2);
            payload9 = " " + sendQ3.Substring(2, 2);
            payload10 = " " + sendQ3.Substring(4, 2);

            payload11 = " " + sendQ4.Substring(0, 2);
            payload12 = " " + sendQ4.Substring(2, 2);
            payload13 = " " + sendQ4.Substring(4, 2);

            payload14 = " " + sendQ5.Substring(0, 2);
            payload15 = " " + sendQ5.Substring(2, 2);
            payload16 = " " + sendQ5.Substring(4, 2);

            payload17 = " " + sendQ6.Substring(0, 2);
            payload18 = " " + sendQ6.Substring(2, 2);
            payload19 = " " + sendQ6.Substring(4, 2);

            payload20 = " " + sendQ7.Substring(0, 2);
            payload21 = " " + sendQ7.Substring(2, 2);
            payload22 = " " + sendQ7.Substring(4, 2);

            // Only three trailing slots remain, since this frame uses 23 of the 26.
            payload23 = " " + "00";
            payload24 = " " + "00";
            payload25 = " " + "00";

            string temp = "";
            // Any command other than linkUPXoverLP or linkUPXoverHP returns an empty string. The ids have still been
            // incremented and the payload overwritten.
            switch ((commands)command)
            {
                case commands.linkUPXoverLP:   // Sets the low pass crossover
                    temp = LinkUpSubXoverLP;
                    break;
                case commands.linkUPXoverHP:   // Sets the high pass crossover
                    temp = LinkUpSubXoverHP;
                    break;
            }
            return temp;

        }

        // rmcBypass: 58ms, rmcTransbypass: 55ms, rmcFilter: 55ms
        public string rmcFilter(bool incrementRequest, bool increamentAttempt, int commandNumber, int filterNumber, double[] AB)
        {
            // Builds a filter coefficient frame with exactly the payload layout of sysWrite. The
            // filter number goes in payload0, then AB[2], AB[3], AB[4], AB[0], AB[1] as 3-byte
            // fields in payload1..15, with zeros after. Only the category and type differ, and
            // commandNumber chooses them below.
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            string sendB0 = "";
            string sendA1 = "";
            string sendA2 = "";
            string sendB1 = "";
            string sendB2 = "";


            // filterNumber must be 0..255 to keep one byte per slot.
            payload0 = fixHexString(filterNumber);

            // AB needs at least five elements. The encoding matches sysWrite, so a coefficient of
            // 1.5 becomes 1572864 = 0x180000 and the bytes 18 00 00.
            sendA1 = padZeros(Convert.ToString((int)(AB[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA2 = padZeros(Convert.ToString((int)(AB[3] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendB0 = padZeros(Convert.ToString((int)(AB[4] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendB1 = padZeros(Convert.ToString((int)(AB[0] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendB2 = padZeros(Convert.ToString((int)(AB[1] * SCALE_TO_20) & 0x3FFFFF, 16));

            payload1 = " " + sendA1.Substring(0, 2);
            payload2 = " " + sendA1.Substring(2, 2);
            payload3 = " " + sendA1.Substring(4, 2);

            payload4 = " " + sendA2.Substring(0, 2);
            payload5 = " " + sendA2.Substring(2, 2);
            payload6 = " " + sendA2.Substring(4, 2);

            payload7 = " " + sendB0.Substring(0, 2);
            payload8 = " " + sendB0.Substring(2, 2);
            payload9 = " " + sendB0.Substring(4, 2);

            payload10 = " " + sendB1.Substring(0, 2);
            payload11 = " " + sendB1.Substring(2, 2);
            payload12 = " " + sendB1.Substring(4, 2);

            payload13 = " " + sendB2.Substring(0, 2);
            payload14 = " " + sendB2.Substring(2, 2);
            payload15 = " " + sendB2.Substring(4, 2);


            // Slots 16..25 are zeroed.
            payload16 = " " + "00";
            payload17 = " " + "00";
            payload18 = " " + "00";

            payload19 = " " + "00";
            payload20 = " " + "00";
            payload21 = " " + "00";

            payload22 = " " + "00";
            payload23 = " " + "00";
            payload24 = " " + "00";

            payload25 = " " + "00";


            string temp = "";
            // Commands other than linkUpRmcFilter and rmcFilter return an empty string without any message,
            // even though the ids may already have advanced.
            switch ((commands)commandNumber)
            {
                // The link-mode variant, category 07 with type 73.
                case commands.linkUpRmcFilter:
                    temp = LinkUpRMCFilter;
                    break;
                // The RMC variant, category 01 with type 14.
                case commands.rmcFilter:
                    temp = RmcFilter;
                    break;
            }

            return temp;
        }


        // Always 55 - 58 ms
        public string rmcAlignment(bool incrementRequest, bool increamentAttempt, int config, int leftdelay, int rightdelay, int subdelay, int align, int subPolarity, int subLevel, double B0, double[] AB)
        {
            // Builds the RMC alignment frame. Seven single-byte settings go in payload0..6:
            // config, three delays, align, sub polarity and sub level. B0, AB[2], AB[3] and AB[4]
            // follow as 3-byte fields in payload7..18. AB needs five elements even though only
            // indices 2..4 are read.
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            string sendB0 = "";
            string sendA1 = "";
            string sendA2 = "";
            string sendB1 = "";


            // Each of these seven ints is written with fixHexString and should be 0..255.
            payload0 = fixHexString(config);
            payload1 = fixHexString(leftdelay);
            payload2 = fixHexString(rightdelay);
            payload3 = fixHexString(subdelay);
            payload4 = fixHexString(align);
            payload5 = fixHexString(subPolarity);
            payload6 = fixHexString(subLevel);

            // B0 = 0.5 encodes as 524288 = 0x80000, padded to "080000", so payload7..9 become 08
            // 00 00.
            sendB0 = padZeros(Convert.ToString((int)(B0 * SCALE_TO_20) & 0x3FFFFF, 16)); 
            sendA1 = padZeros(Convert.ToString((int)(AB[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA2 = padZeros(Convert.ToString((int)(AB[3] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendB1 = padZeros(Convert.ToString((int)(AB[4] * SCALE_TO_20) & 0x3FFFFF, 16));

            payload7 = " " + sendB0.Substring(0, 2);
            payload8 = " " + sendB0.Substring(2, 2);
            payload9 = " " + sendB0.Substring(4, 2);

            payload10 = " " + sendA1.Substring(0, 2);
            payload11 = " " + sendA1.Substring(2, 2);
            payload12 = " " + sendA1.Substring(4, 2);

            payload13 = " " + sendA2.Substring(0, 2);
            payload14 = " " + sendA2.Substring(2, 2);
            payload15 = " " + sendA2.Substring(4, 2);

            payload16 = " " + sendB1.Substring(0, 2);
            payload17 = " " + sendB1.Substring(2, 2);
            payload18 = " " + sendB1.Substring(4, 2);

            // Seven trailing slots are cleared.
            payload19 = " " + "00";
            payload20 = " " + "00";
            payload21 = " " + "00";

            payload22 = " " + "00";
            payload23 = " " + "00";
            payload24 = " " + "00";

            payload25 = " " + "00";

            // Returns category 01 with type 15.
            return RmcAlignment;

        }

        // With and without conversion we get ~55 ms and 2-3 ms per packet count
        public string rmcAndSysLevels(bool incrementRequest, bool increamentAttempt, int command, int sliderIndex, double B0, double[] Q1, double[] Q0)
        {
            // Builds a level frame for link or RMC mode: sliderIndex in payload0, then B0, Q1[2],
            // Q1[3], Q0[2], Q0[3] as 3-byte fields in payload1..15, with zeros after. The command
            // value picks one of four frames that share this payload. Any other value gives an
            // empty string after the ids have already moved.
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            string sendB0 = "";
            string sendB1 = "";
            string sendA1 = "";
            string sendA2 = "";
            string sendB2 = "";


            // Q1 and Q0 need at least four elements each. A negative B0 of -0.25 gives -262144,
            // masked to 0x3C0000, so the bytes are 3c 00 00.
            sendB0 = padZeros(Convert.ToString((int)(B0 * SCALE_TO_20) & 0x3FFFFF, 16));
            sendB1 = padZeros(Convert.ToString((int)(Q1[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA1 = padZeros(Convert.ToString((int)(Q1[3] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA2 = padZeros(Convert.ToString((int)(Q0[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendB2 = padZeros(Convert.ToString((int)(Q0[3] * SCALE_TO_20) & 0x3FFFFF, 16));

            payload0 = fixHexString(sliderIndex);

            payload1 = " " + sendB0.Substring(0, 2);
            payload2 = " " + sendB0.Substring(2, 2);
            payload3 = " " + sendB0.Substring(4, 2);

            payload4 = " " + sendB1.Substring(0, 2);
            payload5 = " " + sendB1.Substring(2, 2);
            payload6 = " " + sendB1.Substring(4, 2);

            payload7 = " " + sendA1.Substring(0, 2);
            payload8 = " " + sendA1.Substring(2, 2);
            payload9 = " " + sendA1.Substring(4, 2);

            payload10 = " " + sendA2.Substring(0, 2);
            payload11 = " " + sendA2.Substring(2, 2);
            payload12 = " " + sendA2.Substring(4, 2);

            payload13 = " " + sendB2.Substring(0, 2);
            payload14 = " " + sendB2.Substring(2, 2);
            payload15 = " " + sendB2.Substring(4, 2);

            // Slots 16..25 are cleared.
            payload16 = " " + "00";
            payload17 = " " + "00";
            payload18 = " " + "00";

            payload19 = " " + "00";
            payload20 = " " + "00";
            payload21 = " " + "00";

            payload22 = " " + "00";
            payload23 = " " + "00";
            payload24 = " " + "00";

            payload25 = " " + "00";

            string temp = "";
            // The link-mode commands yield types 71 and 72 in category 07; the RMC commands yield
            // types 16 and 17 in category 01.
            switch ((commands)command)
            {
                case commands.linkUpLevelLeft:
                    temp = LinkUpLevelLeft;
                    break;
                case commands.linkUpLevelRight:
                    temp = LinkUpLevelRight;
                    break;
                case commands.rmcLevelLeft:
                    temp = RmcLevelLeft;
                    break;
                case commands.rmcLevelRight:
                    temp = RmcLevelRight;
                    break;
            }
            // Returns an empty string for any unmatched command; unlike sinElCommands, no message
            // is shown.
            return temp;

        }

        /// <summary>
        /// Builds an EQ frame for the low or high band in link or RMC mode and records which
        /// request carried it. The payload is gain and freq bytes, then AB[2], AB[3], AB[4], AB[0],
        /// AB[1] as 3-byte fields in payload2..16, with zeros after. For an unmatched command the
        /// ids still advance, the result is empty, and neither eq id is touched.
        /// </summary>
        public string eqLeftRight(bool incrementRequest, bool increamentAttempt, int commandNumber, int gain, int freq, double[] AB)
        {

            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            string sendA1 = "";
            string sendA2 = "";
            string sendB0 = "";
            string sendB1 = "";
            string sendB2 = "";


            // gain and freq are single bytes: 12 becomes " 0c" and 200 becomes " c8".
            payload0 = fixHexString(gain);
            payload1 = fixHexString(freq);

            // Uses the same encoding as the other builders; AB needs at least five elements.
            sendA1 = padZeros(Convert.ToString((int)(AB[2] * SCALE_TO_20) & 0x3FFFFF, 16).Trim());
            sendA2 = padZeros(Convert.ToString((int)(AB[3] * SCALE_TO_20) & 0x3FFFFF, 16).Trim());
            sendB0 = padZeros(Convert.ToString((int)(AB[4] * SCALE_TO_20) & 0x3FFFFF, 16).Trim());
            sendB1 = padZeros(Convert.ToString((int)(AB[0] * SCALE_TO_20) & 0x3FFFFF, 16).Trim());
            sendB2 = padZeros(Convert.ToString((int)(AB[1] * SCALE_TO_20) & 0x3FFFFF, 16).Trim());


            payload2 = " " + sendA1.Substring(0, 2);
            payload3 = " " + sendA1.Substring(2, 2);
            payload4 = " " + sendA1.Substring(4, 2);

            payload5 = " " + sendA2.Substring(0, 2);
            payload6 = " " + sendA2.Substring(2, 2);
            payload7 = " " + sendA2.Substring(4, 2);

            payload8 = " " + sendB0.Substring(0, 2);
            payload9 = " " + sendB0.Substring(2, 2);
            payload10 = " " + sendB0.Substring(4, 2);

            payload11 = " " + sendB1.Substring(0, 2);
            payload12 = " " + sendB1.Substring(2, 2);
            payload13 = " " + sendB1.Substring(4, 2);

            payload14 = " " + sendB2.Substring(0, 2);
            payload15 = " " + sendB2.Substring(2, 2);
            payload16 = " " + sendB2.Substring(4, 2);

            // Slots 17..25 are zeroed.
            payload17 = " 00";
            payload18 = " 00";
            payload19 = " 00";

            payload20 = " 00";
            payload21 = " 00";
            payload22 = " 00";

            payload23 = " 00";
            payload24 = " 00";
            payload25 = " 00";

            string temp = "";
            switch ((commands)commandNumber)
            {
                case commands.linkUpEqLow:
                    temp = LinkUpEQLow;
                    // Copies the request token as it stands after any increment above, so EQLowId
                    // names the request that carried this frame. The numeric eqLow counter does
                    // not change.
                    EQLowId = requestId;
                    break;
                case commands.linkUpEqHigh:
                    temp = LinkUpEQHigh;
                    EQHighId = requestId;
                    break;
                case commands.eqLow:
                    temp = EQLow;
                    // The RMC-mode low band also updates EQLowId, so link and RMC low-band frames
                    // share one recorded id.
                    EQLowId = requestId;
                    break;
                case commands.eqHigh:
                    temp = EQHigh;
                    EQHighId = requestId;
                    break;

            }

            return temp;


        }

        /// <summary>
        /// Builds the sub gain frame: the gain byte in payload0, then B0, AB[2], AB[3], AB[4] as
        /// 3-byte fields in payload1..12, and zeros in payload13..25. Unlike most coefficient
        /// builders here, it does not branch on a command and returns SubGain (category 04, type
        /// 43) on every call.
        /// </summary>
        public string subGainCommand(bool incrementRequest, bool increamentAttempt, int gain, double B0, double[] AB)
        {

            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            string sendA1 = "";
            string sendA2 = "";
            string sendB0 = "";
            string sendB1 = "";


            // AB needs at least five elements. B0 = 2.0 gives 0x200000, which sets the highest of
            // the 22 kept bits and appears as 20 00 00.
            sendB0 = padZeros(Convert.ToString((int)(B0 * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA1 = padZeros(Convert.ToString((int)(AB[2] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendA2 = padZeros(Convert.ToString((int)(AB[3] * SCALE_TO_20) & 0x3FFFFF, 16));
            sendB1 = padZeros(Convert.ToString((int)(AB[4] * SCALE_TO_20) & 0x3FFFFF, 16));


            payload0 = fixHexString(gain);

            payload1 = " " + sendB0.Substring(0, 2);
            payload2 = " " + sendB0.Substring(2, 2);
            payload3 = " " + sendB0.Substring(4, 2);

            payload4 = " " + sendA1.Substring(0, 2);
            payload5 = " " + sendA1.Substring(2, 2);
            payload6 = " " + sendA1.Substring(4, 2);

            payload7 = " " + sendA2.Substring(0, 2);
            payload8 = " " + sendA2.Substring(2, 2);
            payload9 = " " + sendA2.Substring(4, 2);

            payload10 = " " + sendB1.Substring(0, 2);
            payload11 = " " + sendB1.Substring(2, 2);
            payload12 = " " + sendB1.Substring(4, 2);

            // Thirteen trailing slots are cleared.
            payload13 = " 00";
            payload14 = " 00";
            payload15 = " 00";

            payload16 = " 00";
            payload17 = " 00";
            payload18 = " 00";

            payload19 = " 00";
            payload20 = " 00";
            payload21 = " 00";

            payload22 = " 00";
            payload23 = " 00";
            payload24 = " 00";

            payload25 = " 00";

            return SubGain;
        }





        #endregion
        #region Misc. Functions
        /*
         * Purpose of padZeros is to pad a number to unsure that the default setting is supported
         * We want to keep the number to 6 hex characters as much as possible to determine the sign bit
         * */
        private string padZeros(string str)
        {
            // Left-pads with '0' up to six characters and never shortens. A masked value is at
            // most 0x3FFFFF, which is six digits, so every result the builders use is exactly six
            // characters long; "5" becomes "000005".
            while (str.Length < 6)
            {
                str = "0" + str;
            }
            return str;

        }

        /// <summary>
        /// To have to make sure that btye values are used when acquired in decimal in the filterNumber type
        /// method. Especially important when passing in the filter parameter to position in the array.
        /// </summary>
        /// <param name="filter"></param>
        /// <returns></returns>
        public string fixHexString(int filter)
        {
            // Single-digit values get a leading zero, so any value in 0..255 becomes one
            // space-prefixed two-digit token: 10 gives " 0a", 16 gives " 10", 255 gives " ff".
            // Callers need 0..255 to get a single byte token.
            if (filter < 16)
            {
                return " 0" + Convert.ToString(filter, 16);
            }
            return " " + Convert.ToString(filter, 16);
        }

        /// <summary>
        /// Builds a frame for commands that carry at most one value. enable goes into payload0, and
        /// every other slot is zeroed before the command picks the frame property. The ids advance
        /// before the command is checked, so an unsupported command still uses up a request or
        /// attempt number. Commands with their own builders here, such as systemWrite, rmcFilter or
        /// eqLow, are rejected.
        /// </summary>
        public string sinElCommands(bool incrementRequest, bool increamentAttempt, int enable, int command)
        {
            if (incrementRequest)
            {
                incrementSpecificId("request");
            }
            if (increamentAttempt)
            {
                incrementSpecificId("attempt");
            }

            // enable should be 0..255; it is still sent in payload0 even for the read-request
            // frames.
            payload0 = fixHexString(enable);

            payload1 = " " + "00";
            payload2 = " " + "00";
            payload3 = " " + "00";

            payload4 = " " + "00";
            payload5 = " " + "00";
            payload6 = " " + "00";

            payload7 = " " + "00";
            payload8 = " " + "00";
            payload9 = " " + "00";

            payload10 = " " + "00";
            payload11 = " " + "00";
            payload12 = " " + "00";

            payload13 = " " + "00";
            payload14 = " " + "00";
            payload15 = " " + "00";

            payload16 = " " + "00";
            payload17 = " " + "00";
            payload18 = " " + "00";

            payload19 = " " + "00";
            payload20 = " " + "00";
            payload21 = " " + "00";

            payload22 = " " + "00";
            payload23 = " " + "00";
            payload24 = " " + "00";

            payload25 = " " + "00";

            string message = "";
            // The cast accepts any int; values with no case here, named or not, reach the default
            // branch.
            switch ((commands)command)
            {
                case commands.systemPowerUp:
                    message = SystemPowerUp;
                    break;
                case commands.systemPowerDown:
                    message = SystemPowerDown;
                    break;
                case commands.systemPowerLoss:
                    // Cases that set this text are turned into a message box and an empty result
                    // after the switch.
                    message = "Not a valid command for this function.";
                    break;
                case commands.systemFactReset:
                    message = SystemFactoryReset;
                    break;
                case commands.systemFirmDetach:
                    message = SystemFirmwareDetach;
                    break;
                case commands.systemDelay:
                    message = "Not a valid command for this function.";
                    break;
                case commands.systemLevel:
                    message = "Not a valid command for this function.";
                    break;
                case commands.systemAlign:
                    message = SystemAlign;
                    break;
                case commands.systemAck:
                    message = SystemAck;
                    break;
                case commands.linkHello:
                    message = LinkHello;
                    break;
                case commands.linkDataBoot:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkReadRmc:
                    message = LinkReadRMC;
                    break;
                case commands.linkReadLevelLeft:
                    message = LinkReadLevelLeft;
                    break;
                case commands.linkReadLevelRight:
                    message = LinkReadLevelRight;
                    break;
                case commands.linkReadRmcFilter:
                    message = LinkReadRMCFilter;
                    break;
                case commands.linkDataRmcFilter:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkUpRmcFilter:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkReadEq:
                    message = LinkReadEQ;
                    break;
                case commands.linkDataEq:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkUpEq:
                    message = LinkUpEQ;
                    break;
                case commands.linkUpEqLow:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkUpEqHigh:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkReadSub:
                    message = LinkReadSub;
                    break;
                case commands.linkDataSub:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkUpSub:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkReadSubXoverLP:
                    message = LinkReadSubXoverLP;
                    break;
                case commands.linkDataSubXoverLP:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkUPXoverLP:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkReadSubXoverHP:
                    message = LinkReadSubXoverHP;
                    break;
                case commands.linkDataSubXoverHP:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkUPXoverHP:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkReadMute:
                    message = LinkReadMute;
                    break;
                case commands.linkDataMute:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkUpMute:
                    message = LinkUpMute;
                    break;
                case commands.linkReadVolume:
                    message = LinkReadVolume;
                    break;
                case commands.linkDataVolume:
                    message = "Not a valid command for this function.";
                    break;
                case commands.linkEnd:
                    message = LinkEnd;
                    break;
                case commands.rmcEnable:
                    message = RmcEnable;
                    break;
                case commands.rmcStart:
                    message = RmcStart;
                    break;
                case commands.rmcCancel:
                    message = RmcCancel;
                    break;
                case commands.rmcEnd:
                    message = RmcEnd;
                    break;
                case commands.rmcFilter:
                    message = "Not a valid command for this function.";
                    break;
                case commands.rmcSolo:
                    message = RmcSolo;
                    break;
                case commands.eqEnable:
                    message = EQEnable;
                    break;
                case commands.eqLow:
                    message = "Not a valid command for this function.";
                    break;
                case commands.eqHigh:
                    message = "Not a valid command for this function.";
                    break;
                case commands.subEnable:
                    message = SubEnable;
                    break;
                // The same frame as linkReadRmcFilter.
                case commands.subgain:
                    message = LinkReadRMCFilter;
                    break;
                case commands.subPolarity:
                    message = SubPolarity;
                    break;
                case commands.muteEnable:
                    message = MuteEnable;
                    break;
                // Commands not listed, such as the NAK codes, systemWrite, linkDataRmc, linkUpRmc and
                // subXover, fall through to here.
                default:
                    message = "Not a valid command for this function.";
                    break;
            }
            // Detection depends on the exact text, so every rejecting case must use identical
            // wording. Any other wording would be returned as if it were a frame.
            if (message == "Not a valid command for this function.")
            {
                // Shows the text followed by the numeric command value and waits on the calling
                // thread until the user closes it. By this point the ids have already advanced.
                MessageBox.Show(message + " " + command.ToString());
                // Callers get an empty string, never the rejection text.
                message = "";
            }
            return message;

        }

        /**
         * This functions wills used to increment request and attempt id to allow for control of rejected messages. Any
         * long command to the jenga could result in a early termination in the helper process, and this class has all the
         * ids available to appropriately increment them in the right commands
         */
        public void incrementSpecificId(String idType)
        {
            // Only the exact lowercase strings "request" and "attempt" have an effect; any other
            // text is ignored without error. Each counter runs up to 255 and then wraps to 1,
            // skipping 0: a request counter at 255 goes to 1 and its token becomes " 01".
            switch (idType)
            {
                case "request":
                    // request starts at 0, so the first increment gives 1, and this line never
                    // produces 0 afterwards.
                    request = (request == 255) ? 1 : request + 1;
                    // The token is rebuilt from the counter, which discards any value assigned
                    // through RequestId.
                    requestId = fixHexString(request);
                    break;
                case "attempt":
                    // attempt starts at 1 and resetAttempt returns it to 1, so the first increment
                    // after either one yields " 02".
                    attempt = (attempt == 255) ? 1 : attempt + 1;
                    attemptId = fixHexString(attempt);
                    break;

            }
        }
        /**
         * This function will return a proper id based to verify when a rejected message is returned from jenga
         */
        public string getId()
        {
            // Formats the numeric request counter, not the requestId string, so it matches the
            // frames unless RequestId was assigned directly. Before any increment it returns "
            // 00".
            return fixHexString(request);
        }

        /**
         * This function will set jenga indices
         */
        public void setIndex(string index, String type)
        {
            // Parses a hex byte token such as " 0a" or "ff" for the id chosen by type ("sub",
            // "rmc", "leq" or "heq"), then stores both the number and a reformatted token. Other
            // type strings change nothing. Text that is not hex makes int.Parse throw before
            // either field is written, and a null index fails at Trim.
            switch (type)
            {
                case "sub":
                    // Trim removes the space prefix that fixHexString adds, so tokens taken from a
                    // frame string can be passed back in; " 1f" parses to 31 and is stored again
                    // as " 1f".
                    sub = int.Parse(index.Trim(), System.Globalization.NumberStyles.HexNumber);
                    subId = fixHexString(sub);
                    break;
                case "rmc":
                    rmc = int.Parse(index.Trim(), System.Globalization.NumberStyles.HexNumber);
                    rmcId = fixHexString(rmc);
                    break;
                case "leq":
                    // leq updates the same low-eq token that eqLeftRight sets from requestId, so
                    // whichever of the two runs last decides the stored value.
                    eqLow = int.Parse(index.Trim(), System.Globalization.NumberStyles.HexNumber);
                    eqLowId = fixHexString(eqLow);
                    break;
                case "heq":
                    eqHigh = int.Parse(index.Trim(), System.Globalization.NumberStyles.HexNumber);
                    eqHighId = fixHexString(eqHigh);
                    break;
            }
        }

        #endregion
    }
}
