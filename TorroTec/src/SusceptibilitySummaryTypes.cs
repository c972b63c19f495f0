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
        // Other names of the same columns, as the macro files, the macro saving and the graphs call them
        SDD = SusceptibleDoseDependent,
        I_NS = NonSusceptible,
        NR = NonResistant,
        NWT = NonWildType,
        ResistantPercent = Resistant,
        IntermediatePercent = Intermediate,
        SusceptiblePercent = Susceptible,
        SusceptibleDDPercent = SusceptibleDoseDependent,
        NonSusceptiblePercent = NonSusceptible,
        NonResistantPercent = NonResistant,
        WildTypePercent = WildType,
        NonWildTypePercent = NonWildType,
        PercentResistant = Resistant,
        PercentIntermediate = Intermediate,
        PercentSusceptible = Susceptible,
        PercentSuscDoseDependent = SusceptibleDoseDependent,
        PercentNonSusceptible = NonSusceptible,
        PercentNonResistant = NonResistant,
        PercentWildType = WildType,
        PercentNonWildType = NonWildType,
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
