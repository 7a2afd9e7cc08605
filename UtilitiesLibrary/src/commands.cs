/*
 * Gives each command name a fixed integer code, in one consecutive run from 0x01 to 0x44 with no
 * gaps or duplicates.
 */
namespace UtilitiesLibrary
{
    /// <summary>
    /// No member has the value 0, so default(commands) or an unset field holds a value that matches
    /// no name, and Enum.IsDefined returns false for it.
    /// </summary>
    public enum commands
    {
        /// <summary>
        /// Each value is written out, so moving a member does not change its code; a new member
        /// needs an unused value, such as 0x45 after outputChanSelect.
        /// </summary>
        systemPowerUp = 0x01,
        systemPowerDown = 0x02,
        systemPowerLoss = 0x03,
        systemFactReset = 0x04,
        systemFirmDetach = 0x05,
        systemDelay = 0x06,
        systemLevel = 0x07,
        systemAlign = 0x08,
        systemAck = 0x09,
        systemNakInvalid = 0x0A,
        systemNakSleep = 0x0B,
        systemNakBusy = 0x0C,
        systemNakChannel = 0x0D,
        systemWrite = 0x0E,
        /// <summary>
        /// The link group spans 0x0F to 0x30, mostly in Read, Data, Up triples; linkUpEqLow and
        /// linkUpEqHigh break that pattern.
        /// </summary>
        linkHello = 0x0F,
        linkDataBoot = 0x10,
        linkReadRmc = 0x11,
        linkDataRmc = 0x12,
        linkUpRmc = 0x13,
        linkReadLevelLeft = 0x14,
        linkDataLevelLeft = 0x15,
        linkUpLevelLeft = 0x16,
        linkReadLevelRight = 0x17,
        linkDataLevelRight = 0x18,
        linkUpLevelRight = 0x19,
        linkReadRmcFilter = 0x1A,
        linkDataRmcFilter = 0x1B,
        linkUpRmcFilter = 0x1C,
        linkReadEq = 0x1D,
        linkDataEq = 0x1E,
        linkUpEq = 0x1F,
        linkUpEqLow = 0x20,
        linkUpEqHigh = 0x21,
        linkReadSub = 0x22,
        linkDataSub = 0x23,
        linkUpSub = 0x24,
        linkReadSubXoverLP = 0x25,
        linkDataSubXoverLP = 0x26,
        linkUPXoverLP = 0x27,
        linkReadSubXoverHP = 0x28,
        linkDataSubXoverHP = 0x29,
        linkUPXoverHP = 0x2A,
        linkReadMute = 0x2B,
        linkDataMute = 0x2C,
        linkUpMute = 0x2D,
        linkReadVolume = 0x2E,
        linkDataVolume = 0x2F,
        linkEnd = 0x30,
        /// <summary>
        /// The rmc, eq, sub, mute, volume and channel members follow without a gap, ending at 0x44.
        /// </summary>
        rmcEnable = 0x31,
        rmcStart = 0x32,
        rmcCancel = 0x33,
        rmcEnd = 0x34,
        rmcFilter = 0x35,
        rmcAlignment = 0x36,
        rmcLevelLeft = 0x37,
        rmcLevelRight = 0x38,
        rmcSolo = 0x39,
        eqEnable = 0x3A,
        eqLow = 0x3B,
        eqHigh = 0x3C,
        subEnable = 0x3D,
        subgain = 0x3E,
        subXover = 0x3F,
        subPolarity = 0x40,
        muteEnable = 0x41,
        volumeSelect = 0x42,
        inputChanSelect = 0x43,
        outputChanSelect = 0x44
        
    }
}
