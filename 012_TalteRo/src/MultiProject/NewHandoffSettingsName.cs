/*
 * Current names for the handoff code field and the giver and receiver flags.
 */
using TalteRo.Settings;

namespace TalteRo.MultiProject
{
    public enum NewHandoffSettingsName
    {

        BRASATECMultiProject_HandoffCodeField, 

        BRASATECMultiProject_GiverFlag,

        BRASATECMultiProject_ReceiverFlag,
    }
}
