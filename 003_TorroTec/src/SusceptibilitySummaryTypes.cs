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
        PercentResistant,
        PercentIntermediate,
        PercentSusceptible,
        PercentSuscDoseDependent,
        PercentNonSusceptible,
        PercentNonResistant,
        PercentWildType,
        PercentNonWildType,
        PropResistant,
        PropIntermediate,
        PropSusceptible,
        PropSDD,
        PropNonSusceptible,
        PropNonResistant,
        PropWildType,
        PropNonWildType,
    }
}
