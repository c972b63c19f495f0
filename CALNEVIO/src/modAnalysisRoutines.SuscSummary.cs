/*
 * Writes one row of a susceptibility summary into a temporary SQLite table for the organism (or
 * organism group) and summary-row values just finished. The method takes isolate and patient
 * counts from shared module counters, resolves the organism code and name, and fills a cached
 * insert command: identity columns, two optional code/description pairs for the row variables, one
 * count column, and per-drug rates with tested counts for each chosen summary type. The command
 * and its parameter array live in static fields and are reused while the same connection is
 * passed. The row is written only when at least one selected drug passes the minimum count and
 * percentage tests.
 */
using System;
using System.Windows.Forms;
using TorroTec;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class RisAnalysisRoutines
        {
            /// <summary>
            /// Reads the per-drug rate arrays and Globals.s_numTestedByDrug, so those must already
            /// hold the totals for the current group when this is called. thePreviousSummaryValue2
            /// and thePreviousSummaryValue3 are passed by ref but only read here, as the codes for
            /// the two summary-row variables.
            /// </summary>
            private static void MakeSuscSummaryTempFile(System.Data.SQLite.SQLiteConnection connection, string previousRowsOrganism, ref string thePreviousSummaryValue2, ref string thePreviousSummaryValue3)
            {
                // Isolate count for the current group; its source depends on the study type chosen
                // below.
                int numIsolates;
                // Patient count for the current group; only one of the two counts is written,
                // chosen by the one-per-patient option.
                int numPatients;

                // Did this during AnalyzeAllIsolates, and saved so we can reuse here
                TorroTec.Organism lookedUpOrg = new TorroTec.Organism();
                // Starts from a freshly initialized organism so no fields from an earlier call
                // carry over before Code and Name are set.
                lookedUpOrg.Initialize();
                // Shared by both description lookups below; the second lookup overwrites what the
                // first wrote, which is safe because the first value has already been bound to
                // @DESCRIPT1.
                string thePreviousCodeDescription = string.Empty;
                // A susceptibility-summary study uses the per-organism counters, while every other
                // study uses the per-file selection counters indexed by the current analysis file
                // number.
                if (Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary)
                {
                    if (!Globals.Analysis.GroupOrganismsUser)
                    {
                        // Ungrouped, the organism code comes straight from the previous row's
                        // organism value.
                        lookedUpOrg.Code = previousRowsOrganism;  // Neater - we already looked this up in AnalyzeAllIsolates()
                    }
                    else
                    {
                        // Grouped, the group's own code stands in for the individual organisms.
                        lookedUpOrg.Code = modAnalysisRoutines.m1_CurrentAnalysisOrg.Code;
                    }
                    numIsolates = (int)modAnalysisRoutines.s_thisOrganismRecordCount;
                    numPatients = (int)modAnalysisRoutines.s_thisOrganismPatientCount;
                }
                else
                {
                    lookedUpOrg.Code = modAnalysisRoutines.m1_CurrentAnalysisOrg.Code;
                    // Per-file counts are indexed by m1_AnalysisFileNumber, so that number must be
                    // set for the file being analysed.
                    numIsolates = (int)modAnalysisRoutines.s_thisFileCountOrgSelection[modAnalysisRoutines.m1_AnalysisFileNumber];
                    numPatients = (int)modAnalysisRoutines.s_thisFileCountPatientSelection[modAnalysisRoutines.m1_AnalysisFileNumber];
                }

                // Do not enter the values to the table if there are no isolates to process
                if (numIsolates == 0 && numPatients == 0)
                {
                    // Returns before the insert command is built or bound, so nothing is written.
                    // If only one of the two counts is zero the row is still produced.
                    return;
                }

                // Only ungrouped rows need a lookup; a grouped row reuses the name already held by
                // the current analysis organism.
                if (!Globals.Analysis.GroupOrganismsUser)
                {
                    // Fills the organism's other fields, including Name, from the full organism
                    // table by matching on Code.
                    TorroTec.CodeLookup.MatchOrganism(ref lookedUpOrg, Globals.s_allOrganismsTable);
                    // Cuts the name to its first 50 characters, then trims. For example, a
                    // 60-character name keeps characters 1 to 50, and trailing spaces left at the
                    // cut are removed.
                    lookedUpOrg.Name = Strings.Left(lookedUpOrg.Name, 50).Trim();
                }
                else
                {
                    lookedUpOrg.Name = modAnalysisRoutines.m1_CurrentAnalysisOrg.Name;
                }

                // Built on first use and kept while the calls pass the same connection, so they
                // insert into the same table with the same field list (a later study or file opens
                // its own connection).
                if (s_multiSuscInsertCmd == null || s_multiSuscInsertCmd.Connection != connection)
                {
                    // CreateInsertCommand builds the command from the table name and
                    // m1_OutputFileFields and fills s_multiSuscParameters through ref; every
                    // AddParameterByName call below looks parameters up in that array by name.
                    s_multiSuscInsertCmd = TorroTec.SQLite_Database.CreateInsertCommand(connection, modAnalysisRoutines.s_multiSuscTableName,
                        modAnalysisRoutines.m1_OutputFileFields, ref s_multiSuscParameters);
                }
                // Clears the values bound by the previous call before any new ones are set.
                modAnalysisRoutines.ResetAllParameters(s_multiSuscInsertCmd);
                modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, TorroTec.CommonFields.AnalysisOutput.MacroName.ToUpperInvariant().ToParameterName(), s_multiSuscParameters, Globals.Analysis.MacroName);
                modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@" + TorroTec.CommonFields.Hidden.Country_A, s_multiSuscParameters, TorroTec.DatabaseHelper.NullSafeString(modAnalysisRoutines.s_fileCountryCode));
                modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@" + TorroTec.CommonFields.Hidden.Laboratory, s_multiSuscParameters, TorroTec.DatabaseHelper.NullSafeString(modAnalysisRoutines.s_fileLabCode));
                modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@FILENAME", s_multiSuscParameters, TorroTec.DatabaseHelper.NullSafeString(modAnalysisRoutines.s_currentAnalysisFilename.FileName).Trim());
                modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@" + TorroTec.CommonFields.Microbiology.Organism, s_multiSuscParameters, TorroTec.DatabaseHelper.NullSafeString(lookedUpOrg.Code));
                modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@ORG_NAME", s_multiSuscParameters, TorroTec.DatabaseHelper.NullSafeString(lookedUpOrg.Name));
                // When the first summary-row variable is the organism field itself, CODE1 and
                // DESCRIPT1 are stored as NULL, since the organism already goes into its own code
                // and name columns.
                if ((modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbName ?? "") != (TorroTec.CommonFields.Microbiology.Organism ?? ""))
                {
                    // A date-typed row variable stores NULL as its code, but its description is
                    // still looked up from the value below.
                    if ((modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbType ?? "") != (TorroTec.FieldTypes.Date_ ?? ""))
                    {
                        modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@CODE1", s_multiSuscParameters, TorroTec.DatabaseHelper.NullSafeString(thePreviousSummaryValue2));
                    }
                    else
                    {
                        modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@CODE1", s_multiSuscParameters, DBNull.Value);
                    }
                    // Fills thePreviousCodeDescription with the description for this field and
                    // value.
                    modAnalysisRoutines.GetCodeDescription(modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbName, thePreviousSummaryValue2, ref thePreviousCodeDescription);
                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@DESCRIPT1", s_multiSuscParameters, TorroTec.DatabaseHelper.NullSafeString(thePreviousCodeDescription));
                }
                else
                {
                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@CODE1", s_multiSuscParameters, DBNull.Value);
                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@DESCRIPT1", s_multiSuscParameters, DBNull.Value);
                }
                // Same handling as the first pair, applied to the third summary-row variable and
                // written to CODE2 and DESCRIPT2.
                if ((modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbName ?? "") != (TorroTec.CommonFields.Microbiology.Organism ?? ""))
                {
                    if ((modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbType ?? "") != (TorroTec.FieldTypes.Date_ ?? ""))
                    {
                        modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@CODE2", s_multiSuscParameters, TorroTec.DatabaseHelper.NullSafeString(thePreviousSummaryValue3));
                    }
                    else
                    {
                        modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@CODE2", s_multiSuscParameters, DBNull.Value);
                    }
                    modAnalysisRoutines.GetCodeDescription(modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbName, thePreviousSummaryValue3, ref thePreviousCodeDescription);
                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@DESCRIPT2", s_multiSuscParameters, TorroTec.DatabaseHelper.NullSafeString(thePreviousCodeDescription));
                }
                else
                {
                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@CODE2", s_multiSuscParameters, DBNull.Value);
                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@DESCRIPT2", s_multiSuscParameters, DBNull.Value);
                }
                // Only one count column is bound: the isolate count when all isolates are kept,
                // otherwise the patient count. The other count parameter is not set here.
                if (Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.None)
                {
                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@NUM_TESTED", s_multiSuscParameters, numIsolates);
                }
                else
                {  // If not all isolates then patient count must be checked
                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@NUM_PATIEN", s_multiSuscParameters, numPatients);
                }

                // Holds the largest tested count among selected drugs, which is the base for the
                // minimum-percentage test. For example, tested counts of 40, 120 and 0 give 120.
                int maxNumTestedIndx = 0;
                // Drug numbers run from 1 up to s_numAnalysisAntibioticsTruncated inclusive, so
                // the per-drug arrays are read from index 1.
                for (int drugNumber = 1; drugNumber <= modAnalysisRoutines.s_numAnalysisAntibioticsTruncated; drugNumber++)
                {
                    if (modAnalysisRoutines.IfAntibioticSelectedByUser(ref drugNumber))
                    {
                        if (Globals.s_numTestedByDrug[drugNumber] > maxNumTestedIndx)
                        {
                            maxNumTestedIndx = Globals.s_numTestedByDrug[drugNumber];
                        }
                    }
                }

                // Stays false unless some selected drug passes every filter for some summary type;
                // it decides whether the row is inserted at all.
                bool susceptibleHomogeonityValuesPresent = false;
                // Declared outside both loops, so each summary type sets its own value in the
                // switch before that value is formatted.
                float theTempRateControlledByUser = 0f;
                for (int drugNumber = 1; drugNumber <= modAnalysisRoutines.s_numAnalysisAntibioticsTruncated; drugNumber++)
                {
                    // Selected drugs get computed rates for each summary type the analysis asked
                    // for; drugs that are not selected fall to the else branch and get NULLs.
                    if (Conversions.ToBoolean(modAnalysisRoutines.IfAntibioticSelectedByUser(ref drugNumber)))
                    {
                            //Any surveillance summary field containing a non-susceptible rate also contains an N prefixed field containing the # of isolates tested for that given drug; since non-susceptible rates include rates of isolates known to be resistant, intermediate, and nonwild_type this must be tested in addition to the susceptibility field.
                            foreach (TorroTec.SusceptibilitySummaryTypes s in Globals.Analysis.RisSummaryColumnVariables) 
                            {
                                string resultTypeCode = string.Empty;
                                switch (s)
                                {
                                    case SusceptibilitySummaryTypes.Susceptible:
                                        resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.Susceptible;
                                        // Each rate adds the known-interpretation rate to its
                                        // matching unknown rate. For example, susceptible 62.5
                                        // plus unknown 1.5 gives 64.
                                        theTempRateControlledByUser = s_susceptibleRates[drugNumber] + s_susceptibleUnknownRates[drugNumber];
                                        break;
                                    case SusceptibilitySummaryTypes.Resistant:
                                        resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.Resistant;
                                        theTempRateControlledByUser = s_resistantRates[drugNumber] + s_resistantUnknownRates[drugNumber];
                                        break;
                                    case SusceptibilitySummaryTypes.NonSusceptible:
                                        resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.NonSusceptible;
                                        // Non-susceptible adds resistant, intermediate and
                                        // non-susceptible rates with their unknown parts. For
                                        // example, resistant 10 and intermediate 5 with the rest
                                        // at 0 give 15.
                                        theTempRateControlledByUser = s_resistantRates[drugNumber] + s_intermediateRates[drugNumber] + s_intermediateUnknownRates[drugNumber] + s_nonSusceptibleRates[drugNumber] + s_nonSusceptibleUnknownRates[drugNumber] + s_resistantUnknownRates[drugNumber];
                                        break;
                                    case SusceptibilitySummaryTypes.NonResistant:
                                        resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.NonResistant;
                                        // Non-resistant adds susceptible, intermediate,
                                        // non-susceptible and susceptible-dose-dependent rates,
                                        // each with its unknown part.
                                        theTempRateControlledByUser = (s_susceptibleRates[drugNumber] + s_intermediateRates[drugNumber] + s_intermediateUnknownRates[drugNumber] + s_nonSusceptibleRates[drugNumber] + s_nonSusceptibleUnknownRates[drugNumber] + s_susceptibleUnknownRates[drugNumber]) + s_susceptibleDoseDependentRates[drugNumber] + s_susceptibleDoseDependentUnknownRates[drugNumber];
                                        break;
                                    case SusceptibilitySummaryTypes.Intermediate:
                                        resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.Intermediate;
                                        theTempRateControlledByUser = s_intermediateRates[drugNumber] + s_intermediateUnknownRates[drugNumber];
                                        break;
                                    case SusceptibilitySummaryTypes.SusceptibleDoseDependent:
                                        resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.SusceptibleDoseDependent;
                                        theTempRateControlledByUser = s_susceptibleDoseDependentRates[drugNumber] + s_susceptibleDoseDependentUnknownRates[drugNumber];
                                        break;
                                    case SusceptibilitySummaryTypes.WildType:
                                        resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.WildType;
                                        theTempRateControlledByUser = s_wildTypeRates[drugNumber] + s_wildTypeUnknownRates[drugNumber];
                                        break;
                                    case SusceptibilitySummaryTypes.NonWildType:
                                        resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.NonWildType;
                                        theTempRateControlledByUser = s_nonWildTypeRates[drugNumber] + s_nonWildTypeUnknownRates[drugNumber];
                                        break;
                                    default: // undefined interpretation
                                        break;
                                }
                                // A drug needs a non-zero tested count and, when each option is
                                // on, at least the minimum isolate count and at least the minimum
                                // percentage of maxNumTestedIndx. The percentage divisor is never
                                // zero here, because this drug is selected, so maxNumTestedIndx is
                                // at least its non-zero count. For example, 30 tested against a
                                // maximum of 120 gives 25, which passes a 20 percent minimum.
                                if (Globals.s_numTestedByDrug[drugNumber] != 0 && (!Globals.s_analysisOptions.RIS_EnableMinimumNumberOfIsolates || (Globals.s_numTestedByDrug[drugNumber] >= Globals.s_analysisOptions.RIS_MinimumNumberOfIsolates)) && 
                                    (!Globals.s_analysisOptions.RIS_EnableMinimumPercentageOfIsolates || (Convert.ToDecimal(Globals.s_numTestedByDrug[drugNumber]) * 100M) / maxNumTestedIndx >= Convert.ToDecimal(Globals.s_analysisOptions.RIS_MinimumPercentageOfIsolates)))
                                {
                                    // Certain summary reports only include antibiotics passing minimum number/percentage requirements; the rest are empty/NULL
                                    string n = theTempRateControlledByUser.ToString("##0.#", System.Globalization.CultureInfo.InvariantCulture);
                                    // The column name is "@" plus the summary-type code plus the
                                    // drug's complete code, found through the current lab drug's
                                    // DrugNumber. The rate is formatted with invariant culture to
                                    // one decimal, so Conversion.Val, which reads only a period as
                                    // the decimal point, parses it back. For example, 45.67
                                    // becomes "45.7" and then 45.7.
                                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@" + resultTypeCode + modAnalysisRoutines.s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugNumber].DrugNumber].DrugCodeComplete, s_multiSuscParameters, Conversion.Val(n));
                                    // The tested count goes to the N-prefixed column for the drug
                                    // as a whole-number string. With more than one summary type it
                                    // is set again on each pass, with the same value.
                                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@N" + modAnalysisRoutines.s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugNumber].DrugNumber].DrugCodeComplete, s_multiSuscParameters, Globals.s_numTestedByDrug[drugNumber].ToString("#####0"));
                                    // One qualifying value is enough for the whole row to be
                                    // written.
                                    susceptibleHomogeonityValuesPresent = true; // to allow saving of these values to "Susceptible" field in database temporary susceptibility summary table
                                }
                                else
                                {
                                // A drug that fails the filters gets NULL in both this summary
                                // column and its N column, not a zero rate.
                                modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@" + resultTypeCode + modAnalysisRoutines.s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugNumber].DrugNumber].DrugCodeComplete, s_multiSuscParameters, DBNull.Value);
                                modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@N" + modAnalysisRoutines.s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugNumber].DrugNumber].DrugCodeComplete, s_multiSuscParameters, DBNull.Value);
                                }
                            }
                    }
                    else
                    {
                        // Need to pass NULL if drug does not pass filter
                        foreach (TorroTec.SusceptibilitySummaryTypes s in Globals.Analysis.RisSummaryColumnVariables) 
                        {
                                    // For drugs that are not selected only the column name is
                                    // needed, so the switch sets the code without touching any
                                    // rate.
                                    string resultTypeCode = string.Empty;
                                    switch (s)
                                    {
                                        case SusceptibilitySummaryTypes.Susceptible:
                                            resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.Susceptible;
                                            break;
                                        case SusceptibilitySummaryTypes.Resistant:
                                           resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.Resistant;
                                            break;
                                        case SusceptibilitySummaryTypes.NonSusceptible:
                                            resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.NonSusceptible;
                                            break;
                                        case SusceptibilitySummaryTypes.NonResistant:
                                            resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.NonResistant;
                                            break;
                                        case SusceptibilitySummaryTypes.Intermediate:
                                            resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.Intermediate;
                                            break;
                                        case SusceptibilitySummaryTypes.SusceptibleDoseDependent:
                                            resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.SusceptibleDoseDependent;
                                            break;
                                        case SusceptibilitySummaryTypes.WildType:
                                            resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.WildType;
                                            break;
                                        case SusceptibilitySummaryTypes.NonWildType:
                                            resultTypeCode = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.NonWildType;
                                            break;
                                        default: // undefined interpretation
                                            break;
                                    }
                                    // Sets NULL for every requested summary column of a drug that
                                    // is not selected.
                                    modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@" + resultTypeCode + modAnalysisRoutines.s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugNumber].DrugNumber].DrugCodeComplete, s_multiSuscParameters, DBNull.Value);
                        }
                        // The N column is set once per drug, outside the summary-type loop,
                        // because its name does not depend on the summary type.
                        modAnalysisRoutines.AddParameterByName(s_multiSuscInsertCmd, "@N" + modAnalysisRoutines.s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugNumber].DrugNumber].DrugCodeComplete, s_multiSuscParameters, DBNull.Value);
                    }
                }
                if (susceptibleHomogeonityValuesPresent)
                {
                   // Inserts exactly one row per call, using the parameters bound above; a group
                   // with no qualifying drug leaves the table unchanged.
                   s_multiSuscInsertCmd.ExecuteNonQuery();
                }
            }
        }
    }
}
