namespace TorroTec
{
	/// <summary>
	/// The summary columns of a %R/I/S analysis. The same column goes by several names in the code
	/// (plain, "Percent..", "..Percent", "Prop..", and short forms); each such name is the same value.
	/// </summary>
	public enum SusceptibilitySummaryTypes
	{
		Total = 0,
		Susceptible = 1,
		Intermediate = 2,
		Resistant = 3,
		SusceptibleDoseDependent = 4,
		NonSusceptible = 5,
		NonResistant = 6,
		WildType = 7,
		NonWildType = 8,

		PercentSusceptible = Susceptible,
		PercentIntermediate = Intermediate,
		PercentResistant = Resistant,
		PercentSuscDoseDependent = SusceptibleDoseDependent,
		PercentNonSusceptible = NonSusceptible,
		PercentNonResistant = NonResistant,
		PercentWildType = WildType,
		PercentNonWildType = NonWildType,

		SusceptiblePercent = Susceptible,
		IntermediatePercent = Intermediate,
		ResistantPercent = Resistant,
		SusceptibleDDPercent = SusceptibleDoseDependent,
		NonSusceptiblePercent = NonSusceptible,
		NonResistantPercent = NonResistant,
		WildTypePercent = WildType,
		NonWildTypePercent = NonWildType,

		PropSusceptible = Susceptible,
		PropIntermediate = Intermediate,
		PropResistant = Resistant,
		PropSDD = SusceptibleDoseDependent,
		PropNonSusceptible = NonSusceptible,
		PropNonResistant = NonResistant,
		PropWildType = WildType,
		PropNonWildType = NonWildType,

		SDD = SusceptibleDoseDependent,
		I_NS = NonSusceptible,
		NR = NonResistant,
		NWT = NonWildType,
	}
}
