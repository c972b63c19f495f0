/*
 * Columns a susceptibility summary can show: counts, percentages and proportions per
 * interpretation.
 */
namespace TorroTec
{
    public enum SusceptibilitySummaryTypes
    {
        Total,
        Resistant,
        Intermediate,
        Susceptible,
        SusceptibleDoseDependent,
        NonSusceptible,
        NonResistant,
        WildType,
        NonWildType,
        SDD,
        I_NS,
        NR,
        NWT,
        ResistantPercent,
        IntermediatePercent,
        SusceptiblePercent,
        SusceptibleDDPercent,
        NonSusceptiblePercent,
        NonResistantPercent,
        WildTypePercent,
        NonWildTypePercent,
        // the macro's "%SUSCEPTIBLE" etc. columns: the same summary types that the output
        // definitions and the summary rows read
        PercentResistant = Resistant,
        PercentIntermediate = Intermediate,
        PercentSusceptible = Susceptible,
        PercentSuscDoseDependent = SusceptibleDoseDependent,
        PercentNonSusceptible = NonSusceptible,
        PercentNonResistant = NonResistant,
        PercentWildType = WildType,
        PercentNonWildType = NonWildType,
        PropResistant = NonWildTypePercent + 1,
        PropIntermediate,
        PropSusceptible,
        PropSDD,
        PropNonSusceptible,
        PropNonResistant,
        PropWildType,
        PropNonWildType,
    }
}
