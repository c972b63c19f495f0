/*
 * How a drug criterion of an expert rule compares a result: by interpretation (R, I, S, NS, NR),
 * by value (>, <, =, >=, <=) or by whether the drug was tested. The numbers are stored in the
 * criteria's TextValues and written back to macros by SaveMacroExpertRuleDrugCriteriaAbridged.
 */
namespace CALNEVIO
{
    internal enum AntibioticComparisonType
    {
        Resistant = 0,
        Intermediate = 1,
        Susceptible = 2,
        NonSusceptible = 3,
        NonResistant = 4,
        GreaterThan = 5,
        LessThan = 6,
        Equal = 7,
        GreaterThanOrEqual = 8,
        LessThanOrEqual = 9,
        Tested = 10,
        NotTested = 11,
    }
}
