/*
 * Classifies Microsoft Project assignment field identifiers and turns a set of raw integer
 * identifiers into named PjAssignmentField members. GetCorrectedPjAssignmentField maps each
 * integer from 255868928 to 255869007, and from 255869018 to 255869057, to a named Date, Flag,
 * Cost, Duration, Finish, Number, Start or Text member, and returns any other value unchanged. The
 * cost, work and percent checks pass a field through that mapping first and then compare it with
 * fixed lists of enum members, so a raw identifier and its named member get the same answer. The
 * custom and task-usage checks skip the mapping and test the raw integer against numeric ranges
 * and lists. Each of those two checks has an enum overload that casts to int and an int overload
 * that does the work. No state is shared, and the methods can be called in any order.
 */
using MSProject = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Utilities
{
    public static partial class MSPAssignmentUtilities
    {
        /// <summary>
        /// Added because some code for assignment fields were re-mapped to different values.
        /// </summary>
        /// <param name="field"></param>
        /// <returns></returns>
        public static MSProject.PjAssignmentField GetCorrectedPjAssignmentField(MSProject.PjAssignmentField field)
        {
            // All may changed depending of the enumeration initialisation.
            switch ((int)field)
            {
                // Each case compares the raw integer, so a field built by casting an int to
                // PjAssignmentField is recognised whether or not it equals the named member's own
                // numeric value. The cases form one sequence: subtract 255868928 from the input to
                // get its position. Positions 0 to 9 are Date1 to Date10, so 255868928 gives Date1
                // and 255868937 gives Date10.
                case 255868928:
                   return MSProject.PjAssignmentField.pjAssignmentDate1; // Date1
                case 255868929:
                    return MSProject.PjAssignmentField.pjAssignmentDate2; // Date2
                case 255868930:
                    return MSProject.PjAssignmentField.pjAssignmentDate3; // Date3
                case 255868931:
                    return MSProject.PjAssignmentField.pjAssignmentDate4; // Date4
                case 255868932:
                    return MSProject.PjAssignmentField.pjAssignmentDate5; // Date5
                case 255868933:
                    return MSProject.PjAssignmentField.pjAssignmentDate6; // Date6
                case 255868934:
                    return MSProject.PjAssignmentField.pjAssignmentDate7; // Date7
                case 255868935:
                    return MSProject.PjAssignmentField.pjAssignmentDate8; // Date8
                case 255868936:
                    return MSProject.PjAssignmentField.pjAssignmentDate9; // Date9
                case 255868937:
                    return MSProject.PjAssignmentField.pjAssignmentDate10; // Date10
                // Flags take the next twenty positions, 10 to 29: 255868938 is Flag1, and
                // 255868957, which is 255868938 plus 19, is Flag20.
                case 255868938:
                    return MSProject.PjAssignmentField.pjAssignmentFlag1; // Flag1
                case 255868939:
                    return MSProject.PjAssignmentField.pjAssignmentFlag2; // Flag2
                case 255868940:
                    return MSProject.PjAssignmentField.pjAssignmentFlag3; // Flag3
                case 255868941:
                    return MSProject.PjAssignmentField.pjAssignmentFlag4; // Flag4
                case 255868942:
                    return MSProject.PjAssignmentField.pjAssignmentFlag5; // Flag5
                case 255868943:
                    return MSProject.PjAssignmentField.pjAssignmentFlag6; // Flag6
                case 255868944:
                    return MSProject.PjAssignmentField.pjAssignmentFlag7; // Flag7
                case 255868945:
                    return MSProject.PjAssignmentField.pjAssignmentFlag8; // Flag8
                case 255868946:
                    return MSProject.PjAssignmentField.pjAssignmentFlag9; // Flag9
                case 255868947:
                    return MSProject.PjAssignmentField.pjAssignmentFlag10; // Flag10
                case 255868948:
                    return MSProject.PjAssignmentField.pjAssignmentFlag11; // Flag11
                case 255868949:
                    return MSProject.PjAssignmentField.pjAssignmentFlag12; // Flag12
                case 255868950:
                    return MSProject.PjAssignmentField.pjAssignmentFlag13; // Flag13
                case 255868951:
                    return MSProject.PjAssignmentField.pjAssignmentFlag14; // Flag14
                case 255868952:
                    return MSProject.PjAssignmentField.pjAssignmentFlag15; // Flag15
                case 255868953:
                    return MSProject.PjAssignmentField.pjAssignmentFlag16; // Flag16
                case 255868954:
                    return MSProject.PjAssignmentField.pjAssignmentFlag17; // Flag17
                case 255868955:
                    return MSProject.PjAssignmentField.pjAssignmentFlag18; // Flag18
                case 255868956:
                    return MSProject.PjAssignmentField.pjAssignmentFlag19; // Flag19
                case 255868957:
                    return MSProject.PjAssignmentField.pjAssignmentFlag20; // Flag20
                // Positions 30 to 39 are Cost1 to Cost10. IsAssignmentFieldCost relies on this
                // step, so that 255868958 comes back as pjAssignmentCost1 and matches its cost
                // case there.
                case 255868958:
                    return MSProject.PjAssignmentField.pjAssignmentCost1; // Cost1
                case 255868959:
                    return MSProject.PjAssignmentField.pjAssignmentCost2; // Cost2
                case 255868960:
                    return MSProject.PjAssignmentField.pjAssignmentCost3; // Cost3
                case 255868961:
                    return MSProject.PjAssignmentField.pjAssignmentCost4; // Cost4
                case 255868962:
                    return MSProject.PjAssignmentField.pjAssignmentCost5; // Cost5
                case 255868963:
                    return MSProject.PjAssignmentField.pjAssignmentCost6; // Cost6
                case 255868964:
                    return MSProject.PjAssignmentField.pjAssignmentCost7; // Cost7
                case 255868965:
                    return MSProject.PjAssignmentField.pjAssignmentCost8; // Cost8
                case 255868966:
                    return MSProject.PjAssignmentField.pjAssignmentCost9; // Cost9
                case 255868967:
                    return MSProject.PjAssignmentField.pjAssignmentCost10; // Cost10
                // Positions 40 to 49 are Duration1 to Duration10; for example, 255868973 is
                // position 45 and gives Duration6.
                case 255868968:
                    return MSProject.PjAssignmentField.pjAssignmentDuration1; // Duration1
                case 255868969:
                    return MSProject.PjAssignmentField.pjAssignmentDuration2; // Duration2
                case 255868970:
                    return MSProject.PjAssignmentField.pjAssignmentDuration3; // Duration3
                case 255868971:
                    return MSProject.PjAssignmentField.pjAssignmentDuration4; // Duration4
                case 255868972:
                    return MSProject.PjAssignmentField.pjAssignmentDuration5; // Duration5
                case 255868973:
                    return MSProject.PjAssignmentField.pjAssignmentDuration6; // Duration6
                case 255868974:
                    return MSProject.PjAssignmentField.pjAssignmentDuration7; // Duration7
                case 255868975:
                    return MSProject.PjAssignmentField.pjAssignmentDuration8; // Duration8
                case 255868976:
                    return MSProject.PjAssignmentField.pjAssignmentDuration9; // Duration9
                case 255868977:
                    return MSProject.PjAssignmentField.pjAssignmentDuration10; // Duration10
                // Positions 50 to 59 are Finish1 to Finish10, so 255868983, which is position 55,
                // gives Finish6.
                case 255868978:
                    return MSProject.PjAssignmentField.pjAssignmentFinish1; // Finish1
                case 255868979:
                    return MSProject.PjAssignmentField.pjAssignmentFinish2; // Finish2
                case 255868980:
                    return MSProject.PjAssignmentField.pjAssignmentFinish3; // Finish3
                case 255868981:
                    return MSProject.PjAssignmentField.pjAssignmentFinish4; // Finish4
                case 255868982:
                    return MSProject.PjAssignmentField.pjAssignmentFinish5; // Finish5
                case 255868983:
                    return MSProject.PjAssignmentField.pjAssignmentFinish6; // Finish6
                case 255868984:
                    return MSProject.PjAssignmentField.pjAssignmentFinish7; // Finish7
                case 255868985:
                    return MSProject.PjAssignmentField.pjAssignmentFinish8; // Finish8
                case 255868986:
                    return MSProject.PjAssignmentField.pjAssignmentFinish9; // Finish9
                case 255868987:
                    return MSProject.PjAssignmentField.pjAssignmentFinish10; // Finish10
                // Positions 60 to 79 are Number1 to Number20 and end at 255869007, which is also
                // the upper bound of the first range in IsAssignmentFieldCustom.
                case 255868988:
                    return MSProject.PjAssignmentField.pjAssignmentNumber1; // Number1
                case 255868989:
                    return MSProject.PjAssignmentField.pjAssignmentNumber2; // Number2
                case 255868990:
                    return MSProject.PjAssignmentField.pjAssignmentNumber3; // Number3
                case 255868991:
                    return MSProject.PjAssignmentField.pjAssignmentNumber4; // Number4
                case 255868992:
                    return MSProject.PjAssignmentField.pjAssignmentNumber5; // Number5
                case 255868993:
                    return MSProject.PjAssignmentField.pjAssignmentNumber6; // Number6
                case 255868994:
                    return MSProject.PjAssignmentField.pjAssignmentNumber7; // Number7
                case 255868995:
                    return MSProject.PjAssignmentField.pjAssignmentNumber8; // Number8
                case 255868996:
                    return MSProject.PjAssignmentField.pjAssignmentNumber9; // Number9
                case 255868997:
                    return MSProject.PjAssignmentField.pjAssignmentNumber10; // Number10
                case 255868998:
                    return MSProject.PjAssignmentField.pjAssignmentNumber11; // Number11
                case 255868999:
                    return MSProject.PjAssignmentField.pjAssignmentNumber12; // Number12
                case 255869000:
                    return MSProject.PjAssignmentField.pjAssignmentNumber13; // Number13
                case 255869001:
                    return MSProject.PjAssignmentField.pjAssignmentNumber14; // Number14
                case 255869002:
                    return MSProject.PjAssignmentField.pjAssignmentNumber15; // Number15
                case 255869003:
                    return MSProject.PjAssignmentField.pjAssignmentNumber16; // Number16
                case 255869004:
                    return MSProject.PjAssignmentField.pjAssignmentNumber17; // Number17
                case 255869005:
                    return MSProject.PjAssignmentField.pjAssignmentNumber18; // Number18
                case 255869006:
                    return MSProject.PjAssignmentField.pjAssignmentNumber19; // Number19
                case 255869007:
                    return MSProject.PjAssignmentField.pjAssignmentNumber20; // Number20
                // The ten integers from 255869008 to 255869017 have no case, so they leave the
                // switch and are returned unchanged. Start1 to Start10 resume at 255869018.
                case 255869018:
                    return MSProject.PjAssignmentField.pjAssignmentStart1; // Start1
                case 255869019:
                    return MSProject.PjAssignmentField.pjAssignmentStart2; // Start2
                case 255869020:
                    return MSProject.PjAssignmentField.pjAssignmentStart3; // Start3
                case 255869021:
                    return MSProject.PjAssignmentField.pjAssignmentStart4; // Start4
                case 255869022:
                    return MSProject.PjAssignmentField.pjAssignmentStart5; // Start5
                case 255869023:
                    return MSProject.PjAssignmentField.pjAssignmentStart6; // Start6
                case 255869024:
                    return MSProject.PjAssignmentField.pjAssignmentStart7; // Start7
                case 255869025:
                    return MSProject.PjAssignmentField.pjAssignmentStart8; // Start8
                case 255869026:
                    return MSProject.PjAssignmentField.pjAssignmentStart9; // Start9
                case 255869027:
                    return MSProject.PjAssignmentField.pjAssignmentStart10; // Start10
                // Text1 to Text30 run from 255869028 to 255869057. That last value is the highest
                // one mapped and is the upper bound used by both IsAssignmentFieldCustom and
                // IsAssignmentFieldFromTaskUsage. 255869057 minus 29 gives Text1's 255869028. Any
                // value not matched here, including zero, negatives or integers outside the enum,
                // falls through to the final return without an exception.
                case 255869028:
                    return MSProject.PjAssignmentField.pjAssignmentText1; // Text1
                case 255869029:
                    return MSProject.PjAssignmentField.pjAssignmentText2; // Text2
                case 255869030:
                    return MSProject.PjAssignmentField.pjAssignmentText3; // Text3
                case 255869031:
                    return MSProject.PjAssignmentField.pjAssignmentText4; // Text4
                case 255869032:
                    return MSProject.PjAssignmentField.pjAssignmentText5; // Text5
                case 255869033:
                    return MSProject.PjAssignmentField.pjAssignmentText6; // Text6
                case 255869034:
                    return MSProject.PjAssignmentField.pjAssignmentText7; // Text7
                case 255869035:
                    return MSProject.PjAssignmentField.pjAssignmentText8; // Text8
                case 255869036:
                    return MSProject.PjAssignmentField.pjAssignmentText9; // Text9
                case 255869037:
                    return MSProject.PjAssignmentField.pjAssignmentText10; // Text10
                case 255869038:
                    return MSProject.PjAssignmentField.pjAssignmentText11; // Text11
                case 255869039:
                    return MSProject.PjAssignmentField.pjAssignmentText12; // Text12
                case 255869040:
                    return MSProject.PjAssignmentField.pjAssignmentText13; // Text13
                case 255869041:
                    return MSProject.PjAssignmentField.pjAssignmentText14; // Text14
                case 255869042:
                    return MSProject.PjAssignmentField.pjAssignmentText15; // Text15
                case 255869043:
                    return MSProject.PjAssignmentField.pjAssignmentText16; // Text16
                case 255869044:
                    return MSProject.PjAssignmentField.pjAssignmentText17; // Text17
                case 255869045:
                    return MSProject.PjAssignmentField.pjAssignmentText18; // Text18
                case 255869046:
                    return MSProject.PjAssignmentField.pjAssignmentText19; // Text19
                case 255869047:
                    return MSProject.PjAssignmentField.pjAssignmentText20; // Text20
                case 255869048:
                    return MSProject.PjAssignmentField.pjAssignmentText21; // Text21
                case 255869049:
                    return MSProject.PjAssignmentField.pjAssignmentText22; // Text22
                case 255869050:
                    return MSProject.PjAssignmentField.pjAssignmentText23; // Text23
                case 255869051:
                    return MSProject.PjAssignmentField.pjAssignmentText24; // Text24
                case 255869052:
                    return MSProject.PjAssignmentField.pjAssignmentText25; // Text25
                case 255869053:
                    return MSProject.PjAssignmentField.pjAssignmentText26; // Text26
                case 255869054:
                    return MSProject.PjAssignmentField.pjAssignmentText27; // Text27
                case 255869055:
                    return MSProject.PjAssignmentField.pjAssignmentText28; // Text28
                case 255869056:
                    return MSProject.PjAssignmentField.pjAssignmentText29; // Text29
                case 255869057:
                    return MSProject.PjAssignmentField.pjAssignmentText30; // Text30
            }

            // Default return the value.
            return field;
        }

        /// <summary>
        /// Method to ccheck if PjAssignmentField is a custom field or not.
        /// </summary>
        /// <param name="field">Field to check</param>
        public static bool IsAssignmentFieldCustom(MSProject.PjAssignmentField field)
        {
            // Casting the enum to int lets a named member and a raw identifier share one check. No
            // correction is applied first, so the answer depends only on the numeric value the
            // enum carries.
            return IsAssignmentFieldCustom((int)field);
        }

        /// <summary>
        /// Method to ccheck if PjAssignmentField is a custom field or not.
        /// </summary>
        /// <param name="fieldValue">Field to check</param>
        public static bool IsAssignmentFieldCustom(int fieldValue)
        {
            // Returns true for any value in the explicit case list or in either range tested by
            // the default branch, and false for everything else, including zero and negative
            // numbers. The explicit list and the ranges do not overlap, so the position of the
            // default branch does not change the result.
            switch (fieldValue)
            {
                // Default is taken by any value not listed below. Its two ranges match exactly the
                // integers that GetCorrectedPjAssignmentField maps to named fields and leave out
                // 255869008 to 255869017. So 255869010 returns false here, while
                // IsAssignmentFieldFromTaskUsage returns true for it.
                default:
                    // Date1 through Number20 and Start1 through Text30.
                    return (fieldValue >= 255868928 && fieldValue <= 255869007)
                        || (fieldValue >= 255869018 && fieldValue <= 255869057);

                // Customs fields.
                //----------------
                case 255852632:
                // Together with the case just above, 255852632 to 255852659 form the first run of
                // 28 consecutive values that return true.
                case 255852633:
                case 255852634:
                case 255852635:
                case 255852636:
                case 255852637:
                case 255852638:
                case 255852639:
                case 255852640:
                case 255852641:
                case 255852642:
                case 255852643:
                case 255852644:
                case 255852645:
                case 255852646:
                case 255852647:
                case 255852648:
                case 255852649:
                case 255852650:
                case 255852651:
                case 255852652:
                case 255852653:
                case 255852654:
                case 255852655:
                case 255852656:
                case 255852657:
                case 255852658:
                case 255852659:
                // 255852660, 255852661 and 255852662 are not listed and lie outside the default
                // ranges, so they return false. The second run, 255852663 to 255852675, holds 13
                // values.
                case 255852663:
                case 255852664:
                case 255852665:
                case 255852666:
                case 255852667:
                case 255852668:
                case 255852669:
                case 255852670:
                case 255852671:
                case 255852672:
                case 255852673:
                case 255852674:
                case 255852675:
                // The 27 values from 255852676 to 255852702 are skipped and return false. The
                // third run covers the 79 values from 255852703 to 255852781.
                case 255852703:
                case 255852704:
                case 255852705:
                case 255852706:
                case 255852707:
                case 255852708:
                case 255852709:
                case 255852710:
                case 255852711:
                case 255852712:
                case 255852713:
                case 255852714:
                case 255852715:
                case 255852716:
                case 255852717:
                case 255852718:
                case 255852719:
                case 255852720:
                case 255852721:
                case 255852722:
                case 255852723:
                case 255852724:
                case 255852725:
                case 255852726:
                case 255852727:
                case 255852728:
                case 255852729:
                case 255852730:
                case 255852731:
                case 255852732:
                case 255852733:
                case 255852734:
                case 255852735:
                case 255852736:
                case 255852737:
                case 255852738:
                case 255852739:
                case 255852740:
                case 255852741:
                case 255852742:
                case 255852743:
                case 255852744:
                case 255852745:
                case 255852746:
                case 255852747:
                case 255852748:
                case 255852749:
                case 255852750:
                case 255852751:
                case 255852752:
                case 255852753:
                case 255852754:
                case 255852755:
                case 255852756:
                case 255852757:
                case 255852758:
                case 255852759:
                case 255852760:
                case 255852761:
                case 255852762:
                case 255852763:
                case 255852764:
                case 255852765:
                case 255852766:
                case 255852767:
                case 255852768:
                case 255852769:
                case 255852770:
                case 255852771:
                case 255852772:
                case 255852773:
                case 255852774:
                case 255852775:
                case 255852776:
                case 255852777:
                case 255852778:
                case 255852779:
                case 255852780:
                case 255852781:
                    // Every listed value falls through to this single return, so adding an
                    // identifier means adding one more case label. A duplicate label would stop
                    // compilation.
                    return true;
            }
        }

        /// <summary>
        /// Method to check if field comes from task usage or not.
        /// </summary>
        /// <param name="field">PjAssignmentField to check.</param>
        public static bool IsAssignmentFieldFromTaskUsage(MSProject.PjAssignmentField field)
        {
            // Uses the same cast-and-delegate pattern as the custom check, with no correction
            // applied, so only the raw numeric value matters.
            return IsAssignmentFieldFromTaskUsage((int)field);
        }

        /// <summary>
        /// Method to check if field comes from task usage or not.
        /// </summary>
        /// <param name="fieldValue">PjAssignmentField to check.</param>
        public static bool IsAssignmentFieldFromTaskUsage(int fieldValue)
        {
            // One inclusive range from 255868928 to 255869057 decides the answer and covers 130
            // values. It includes the ten values from 255869008 to 255869017 that the custom check
            // leaves out. The explicitly listed custom values from 255852632 onward all return
            // false here.
            if (fieldValue >= 255868928 && fieldValue <= 255869057)
            // Date1 through Text30 are TRUE.
            {
                return true;
            }
            // Reached for anything below 255868928 or above 255869057, so 255868927 and 255869058
            // both give false.
            return false;
        }

        /// <summary>
        /// Method to check if assignment field is a cost field.
        /// </summary>
        /// <param name="aField">Field to check.</param>
        public static bool IsAssignmentFieldCost(MSProject.PjAssignmentField aField)
        {
            // Correcting first turns a raw identifier such as 255868958 into pjAssignmentCost1,
            // which then hits its case below. Without this step, that raw value would match only
            // if it equalled the enum member's own numeric value.
            aField = MSPAssignmentUtilities.GetCorrectedPjAssignmentField(aField);
            // C# requires case labels to be distinct constants, so the enum members listed here
            // must all carry different numeric values for the code to compile. The same holds for
            // the work and percent switches.
            switch (aField)
            {
                // Written first but taken only when no case matches, so any field outside the
                // list, including unmapped raw values, is reported as not a cost field.
                default:
                    return false;

                // Cost fields
                //------------
                case MSProject.PjAssignmentField.pjAssignmentCost:
                case MSProject.PjAssignmentField.pjAssignmentOvertimeCost:
                case MSProject.PjAssignmentField.pjAssignmentActualCost:
                case MSProject.PjAssignmentField.pjAssignmentRemainingCost:
                case MSProject.PjAssignmentField.pjAssignmentActualOvertimeCost:
                case MSProject.PjAssignmentField.pjAssignmentRemainingOvertimeCost:
                case MSProject.PjAssignmentField.pjAssignmentBaselineCost:
                case MSProject.PjAssignmentField.pjAssignmentBCWS:
                case MSProject.PjAssignmentField.pjAssignmentBCWP:
                case MSProject.PjAssignmentField.pjAssignmentACWP:
                case MSProject.PjAssignmentField.pjAssignmentSV:
                case MSProject.PjAssignmentField.pjAssignmentCostVariance:
                // Cost1 to Cost10 are the only members in this list that
                // GetCorrectedPjAssignmentField can produce from a raw integer. Every other member
                // here matches only when passed in as that named member.
                case MSProject.PjAssignmentField.pjAssignmentCost1:
                case MSProject.PjAssignmentField.pjAssignmentCost2:
                case MSProject.PjAssignmentField.pjAssignmentCost3:
                case MSProject.PjAssignmentField.pjAssignmentCost4:
                case MSProject.PjAssignmentField.pjAssignmentCost5:
                case MSProject.PjAssignmentField.pjAssignmentCost6:
                case MSProject.PjAssignmentField.pjAssignmentCost7:
                case MSProject.PjAssignmentField.pjAssignmentCost8:
                case MSProject.PjAssignmentField.pjAssignmentCost9:
                case MSProject.PjAssignmentField.pjAssignmentCost10:
                case MSProject.PjAssignmentField.pjAssignmentCV:
                case MSProject.PjAssignmentField.pjAssignmentVAC:
                case MSProject.PjAssignmentField.pjAssignmentBaseline1Cost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline2Cost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline3Cost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline4Cost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline5Cost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline6Cost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline7Cost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline8Cost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline9Cost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline10Cost:
                // Enterprise cost members have no entry in GetCorrectedPjAssignmentField, so they
                // are recognised only when passed as the named members.
                case MSProject.PjAssignmentField.pjAssignmentEnterpriseCost1:
                case MSProject.PjAssignmentField.pjAssignmentEnterpriseCost2:
                case MSProject.PjAssignmentField.pjAssignmentEnterpriseCost3:
                case MSProject.PjAssignmentField.pjAssignmentEnterpriseCost4:
                case MSProject.PjAssignmentField.pjAssignmentEnterpriseCost5:
                case MSProject.PjAssignmentField.pjAssignmentEnterpriseCost6:
                case MSProject.PjAssignmentField.pjAssignmentEnterpriseCost7:
                case MSProject.PjAssignmentField.pjAssignmentEnterpriseCost8:
                case MSProject.PjAssignmentField.pjAssignmentEnterpriseCost9:
                case MSProject.PjAssignmentField.pjAssignmentEnterpriseCost10:
                // Budget cost and its eleven baseline variants end the list, and every case shares
                // the single true return below.
                case MSProject.PjAssignmentField.pjAssignmentBudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaselineBudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline1BudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline2BudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline3BudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline4BudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline5BudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline6BudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline7BudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline8BudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline9BudgetCost:
                case MSProject.PjAssignmentField.pjAssignmentBaseline10BudgetCost:
                    return true; // Contains references to "rtCost" or "rtMonetary" data types.
            }
        }

        /// <summary>
        /// Method to check if assignment field is a work field.
        /// </summary>
        /// <param name="aField">Field to check.</param>
        public static bool IsAssignmentFieldWork(MSProject.PjAssignmentField aField)
        {
            // Correction runs first, as in the cost check. None of the members that
            // GetCorrectedPjAssignmentField returns is named in the list below.
            aField = MSPAssignmentUtilities.GetCorrectedPjAssignmentField(aField);
            // Matching uses the enum's numeric value, so a raw integer cast to PjAssignmentField
            // matches a case only when it equals that member's value exactly.
            switch (aField)
            {
                // Any field not named below is not treated as work. That includes the Duration
                // members and unmapped raw values.
                default:
                    return false;

                // Work fields
                //------------
                case MSProject.PjAssignmentField.pjAssignmentWork:
                case MSProject.PjAssignmentField.pjAssignmentOvertimeWork:
                case MSProject.PjAssignmentField.pjAssignmentActualWork:
                case MSProject.PjAssignmentField.pjAssignmentRegularWork:
                case MSProject.PjAssignmentField.pjAssignmentRemainingWork:
                case MSProject.PjAssignmentField.pjAssignmentActualOvertimeWork:
                case MSProject.PjAssignmentField.pjAssignmentRemainingOvertimeWork:
                case MSProject.PjAssignmentField.pjAssignmentBaselineWork:
                case MSProject.PjAssignmentField.pjAssignmentWorkVariance:
                case MSProject.PjAssignmentField.pjAssignmentBaseline1Work:
                case MSProject.PjAssignmentField.pjAssignmentBaseline2Work:
                case MSProject.PjAssignmentField.pjAssignmentBaseline3Work:
                case MSProject.PjAssignmentField.pjAssignmentBaseline4Work:
                case MSProject.PjAssignmentField.pjAssignmentBaseline5Work:
                case MSProject.PjAssignmentField.pjAssignmentBaseline6Work:
                case MSProject.PjAssignmentField.pjAssignmentBaseline7Work:
                case MSProject.PjAssignmentField.pjAssignmentBaseline8Work:
                case MSProject.PjAssignmentField.pjAssignmentBaseline9Work:
                case MSProject.PjAssignmentField.pjAssignmentBaseline10Work:
                // The protected actual work and protected actual overtime work members count as
                // work, alongside the plain actual members above.
                case MSProject.PjAssignmentField.pjAssignmentActualWorkProtected:
                case MSProject.PjAssignmentField.pjAssignmentActualOvtWorkProtected:
                // Budget work and its eleven baseline variants close the list, matching the budget
                // entries in the cost check.
                case MSProject.PjAssignmentField.pjAssignmentBudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaselineBudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaseline1BudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaseline2BudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaseline3BudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaseline4BudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaseline5BudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaseline6BudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaseline7BudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaseline8BudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaseline9BudgetWork:
                case MSProject.PjAssignmentField.pjAssignmentBaseline10BudgetWork:
                    return true; // Contains reference to "rtWork" data types.
            }
        }

        /// <summary>
        /// Method to check if field is type "Percent".
        /// </summary>
        /// <param name="aField"></param>
        /// <returns></returns>
        public static bool IsAssignmentFieldPercent(MSProject.PjAssignmentField aField)
        {
            // The same correction step is applied as in the cost and work checks. It can only
            // yield Date to Text members, none of which is listed below.
            aField = MSPAssignmentUtilities.GetCorrectedPjAssignmentField(aField);
            // Exactly three members return true, and all three share one return. The default is
            // written last here, unlike in the cost and work checks, but that changes nothing
            // because C# picks the default only when no case matches.
            switch (aField)
            {
                // Percent work complete fields (Unit).
                case MSProject.PjAssignmentField.pjAssignmentPercentWorkComplete:
                case MSProject.PjAssignmentField.pjAssignmentAssignmentUnits: // Contains type "rtPercent" reference (not sure it is already percent !).
                case MSProject.PjAssignmentField.pjAssignmentPeak:
                    return true; // Contains reference to "rtPercent" or "rtUnits" data types.

                // Every other field returns false, including all mapped Date to Text members and
                // unmapped raw values.
                default:
                    return false;
            }
        }

    }
}
