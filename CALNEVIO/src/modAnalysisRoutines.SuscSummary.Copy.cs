/*
 * Builds one antibiotic susceptibility summary row for the current organism and analysis file, and
 * inserts it into a temporary SQLite table. The method reads shared static state that must already
 * be filled: the organism and patient counts, the per-drug rate and tested-count arrays (index 1
 * upwards), and the selected drug list. It then binds values to an insert command that is cached
 * across calls. The organism columns and the two breakdown-code columns are bound first. Each
 * selected drug then gets a rounded percentage per chosen summary column plus a tested count, or
 * nulls when a minimum threshold fails. The row is written only if at least one drug produced a
 * value.
 */
using System;
using System.Data.SQLite;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using static CALNEVIO.modAnalysisRoutines;

namespace CALNEVIO
{
    /* Module: z_Analysis
     * Contains: Organism and antibiotic susceptibility summary functions
     *
     */
    internal static partial class modAnalysisRoutines
    {
        internal partial class RisAnalysisRoutines
        {
            /// <summary>
            /// previousRowsOrganism supplies the organism code only for an ungrouped susceptibility
            /// summary study. thePreviousSummaryValue2 and thePreviousSummaryValue3 are only read
            /// here and become CODE1 and CODE2.
            /// </summary>
            private static void MakeSuscSummaryTempFile(SQLiteConnection connection, string previousRowsOrganism, ref string thePreviousSummaryValue2, ref string thePreviousSummaryValue3)
                {
                int thisFileCount;
                int thisFilePatientCount;
                Organism thisOrganism = new Organism();
                thisOrganism.Initialize();
                string description = string.Empty;
                // A susceptibility summary study takes its counts from the running totals of the
                // current organism. Every other study takes them from the per-file selection
                // arrays, indexed by m1_AnalysisFileNumber.
                if (Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary)
                    {
                    if (Globals.Analysis.GroupOrganismsUser == false)
                        {
                        thisOrganism.Code = previousRowsOrganism;
                        }
                    else
                        {
                        thisOrganism.Code = m1_CurrentAnalysisOrg.Code;
                        }
                    thisFileCount = (int)s_thisOrganismRecordCount;
                    thisFilePatientCount = (int)s_thisOrganismPatientCount;
                    }
                else
                    {
                    thisOrganism.Code = m1_CurrentAnalysisOrg.Code;
                    thisFileCount = (int)s_thisFileCountOrgSelection[m1_AnalysisFileNumber];
                    thisFilePatientCount = (int)s_thisFileCountPatientSelection[m1_AnalysisFileNumber];
                    }
                // With no isolates and no patients, nothing is bound or inserted, and the insert
                // command is not created on this call.
                if (thisFileCount == 0 && thisFilePatientCount == 0)
                    {
                    return;
                    }
                // Ungrouped codes are matched against the full organism table for a name, which is
                // cut to 50 characters and then trimmed; a 60-character name keeps its first 50.
                // Grouped organisms reuse the group's own name.
                if (Globals.Analysis.GroupOrganismsUser == false)
                    {
                    CodeLookup.MatchOrganism(ref thisOrganism, Globals.s_allOrganismsTable);
                    thisOrganism.Name = Strings.Left(thisOrganism.Name, 50).Trim();
                    }
                else
                    {
                    thisOrganism.Name = m1_CurrentAnalysisOrg.Name;
                    }
                // The command is built once, from m1_OutputFileFields and the first connection
                // passed in, and is reused for every later row; the connection argument is not
                // used again.
                if (s_multiSuscInsertCmd == null)
                    {
                    s_multiSuscInsertCmd = SQLite_Database.CreateInsertCommand(connection, s_multiSuscTableName, m1_OutputFileFields, ref s_multiSuscParameters);
                    }
                // Resetting happens before any binding, because the command object is shared
                // between rows.
                ResetAllParameters(s_multiSuscInsertCmd);

                AddParameterByName(s_multiSuscInsertCmd, CommonFields.AnalysisOutput.MacroName.ToUpperInvariant().ToParameterName(), s_multiSuscParameters, Globals.Analysis.MacroName);
                AddParameterByName(s_multiSuscInsertCmd, "@" + CommonFields.Hidden.Country_A, s_multiSuscParameters, DatabaseHelper.NullSafeString(s_fileCountryCode));
                AddParameterByName(s_multiSuscInsertCmd, "@" + CommonFields.Hidden.Laboratory, s_multiSuscParameters, DatabaseHelper.NullSafeString(s_fileLabCode));
                AddParameterByName(s_multiSuscInsertCmd, "@FILENAME", s_multiSuscParameters, DatabaseHelper.NullSafeString(s_currentAnalysisFilename.FileName).Trim());
                AddParameterByName(s_multiSuscInsertCmd, "@" + CommonFields.Microbiology.Organism, s_multiSuscParameters, DatabaseHelper.NullSafeString(thisOrganism.Code));
                AddParameterByName(s_multiSuscInsertCmd, "@ORG_NAME", s_multiSuscParameters, DatabaseHelper.NullSafeString(thisOrganism.Name));
                // CODE1 and DESCRIPT1 describe the second row variable. They are left null when
                // that variable is the organism field, since the organism already has its own
                // columns.
                if (m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable2].dbName != CommonFields.Microbiology.Organism)
                    {
                    // A date-typed variable still gets a description lookup, but its code column
                    // is bound as null.
                    if (m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable2].dbType != FieldTypes.Date_)
                        {
                        AddParameterByName(s_multiSuscInsertCmd, "@CODE1", s_multiSuscParameters, DatabaseHelper.NullSafeString(thePreviousSummaryValue2));
                        }
                    else
                        {
                        AddParameterByName(s_multiSuscInsertCmd, "@CODE1", s_multiSuscParameters, DBNull.Value);
                        }
                    // The same description variable is reused for DESCRIPT2 below.
                    GetCodeDescription(m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable2].dbName, thePreviousSummaryValue2, ref description);
                    AddParameterByName(s_multiSuscInsertCmd, "@DESCRIPT1", s_multiSuscParameters, DatabaseHelper.NullSafeString(description));
                    }
                else
                    {
                    AddParameterByName(s_multiSuscInsertCmd, "@CODE1", s_multiSuscParameters, DBNull.Value);
                    AddParameterByName(s_multiSuscInsertCmd, "@DESCRIPT1", s_multiSuscParameters, DBNull.Value);
                    }
                // Same rule as CODE1, applied to the third row variable and the CODE2 and
                // DESCRIPT2 columns.
                if (m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable3].dbName != CommonFields.Microbiology.Organism)
                    {
                    if (m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable3].dbType != FieldTypes.Date_)
                        {
                        AddParameterByName(s_multiSuscInsertCmd, "@CODE2", s_multiSuscParameters, DatabaseHelper.NullSafeString(thePreviousSummaryValue3));
                        }
                    else
                        {
                        AddParameterByName(s_multiSuscInsertCmd, "@CODE2", s_multiSuscParameters, DBNull.Value);
                        }
                    GetCodeDescription(m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable3].dbName, thePreviousSummaryValue3, ref description);
                    AddParameterByName(s_multiSuscInsertCmd, "@DESCRIPT2", s_multiSuscParameters, DatabaseHelper.NullSafeString(description));
                    }
                else
                    {
                    AddParameterByName(s_multiSuscInsertCmd, "@CODE2", s_multiSuscParameters, DBNull.Value);
                    AddParameterByName(s_multiSuscInsertCmd, "@DESCRIPT2", s_multiSuscParameters, DBNull.Value);
                    }
                // Only one count column is bound: the isolate count when one-per-patient is off,
                // the patient count otherwise.
                if (Globals.s_analysisOptions.OnePerPatientOption == SelectCriteriaOnePerPatientOption.NoOnePerPatient)
                    {
                    AddParameterByName(s_multiSuscInsertCmd, "@NUM_TESTED", s_multiSuscParameters, thisFileCount);
                    }
                else
                    {
                    AddParameterByName(s_multiSuscInsertCmd, "@NUM_PATIEN", s_multiSuscParameters, thisFilePatientCount);
                    }
                int testType;
                // maxNumTested becomes the largest tested count among selected drugs and serves as
                // the denominator of the minimum-percentage test. Example: selected drugs tested
                // 200, 150 and 40 give 200.
                int maxNumTested = 0;
                // Drug arrays are used from index 1 through s_numAnalysisAntibioticsTruncated
                // inclusive.
                for (int drugIdx = 1, loopTo = s_numAnalysisAntibioticsTruncated; drugIdx <= loopTo; drugIdx++)
                    {
                    if (IfAntibioticSelectedByUser(ref drugIdx) && maxNumTested < Globals.s_numTestedByDrug[drugIdx])
                    {
                        maxNumTested = Globals.s_numTestedByDrug[drugIdx];
                    }
                }
                bool hasRecords = false;
                // valueToCheck is not reset per column; each summary type listed in the switch
                // assigns it before use.
                float valueToCheck = 0f;
                for (int drugIdx = 1, loopTo1 = s_numAnalysisAntibioticsTruncated; drugIdx <= loopTo1; drugIdx++)
                    {
                    // The selection result is turned into 0 or 1 and back to a boolean for the
                    // branch.
                    testType = Conversions.ToInteger(IfAntibioticSelectedByUser(ref drugIdx));
                    if (Conversions.ToBoolean(testType))
                        {
                        // Each chosen summary type gives one column per drug, named by the type's
                        // column code followed by the drug's complete code. A separate "@N" column
                        // holds the tested count.
                        foreach (SusceptibilitySummaryTypes type in Globals.Analysis.RisSummaryColumnVariables)
    {
                            string variable = string.Empty;
                            switch (type)
    {
                                case SusceptibilitySummaryTypes.Susceptible:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.Susceptible;
                                    // Each category adds its interpreted rate to the matching
                                    // "unknown" rate.
                                    valueToCheck = s_susceptibleRates[drugIdx] + s_susceptibleUnknownRates[drugIdx];
                                    break;
                                }

                                case SusceptibilitySummaryTypes.Resistant:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.Resistant;
                                    valueToCheck = s_resistantRates[drugIdx] + s_resistantUnknownRates[drugIdx];
                                    break;
                                }

                                case SusceptibilitySummaryTypes.NonSusceptible:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.NonSusceptible;
                                    // Non-susceptible adds resistant, intermediate and
                                    // non-susceptible, each together with its unknown counterpart.
                                    valueToCheck = s_resistantRates[drugIdx] + s_intermediateRates[drugIdx] + s_intermediateUnknownRates[drugIdx] + s_nonSusceptibleRates[drugIdx] + s_nonSusceptibleUnknownRates[drugIdx] + s_resistantUnknownRates[drugIdx];
                                    break;
                                }

                                case SusceptibilitySummaryTypes.NonResistant:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.NonResistant;
                                    // Non-resistant adds susceptible, intermediate,
                                    // non-susceptible and susceptible-dose-dependent, each
                                    // together with its unknown counterpart.
                                    valueToCheck = s_susceptibleRates[drugIdx] + s_intermediateRates[drugIdx] + s_intermediateUnknownRates[drugIdx] + s_nonSusceptibleRates[drugIdx] + s_nonSusceptibleUnknownRates[drugIdx] + s_susceptibleUnknownRates[drugIdx] + s_susceptibleDoseDependentRates[drugIdx] + s_susceptibleDoseDependentUnknownRates[drugIdx];
                                    break;
                                }

                                case SusceptibilitySummaryTypes.Intermediate:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.Intermediate;
                                    valueToCheck = s_intermediateRates[drugIdx] + s_intermediateUnknownRates[drugIdx];
                                    break;
                                }

                                case SusceptibilitySummaryTypes.SusceptibleDoseDependent:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.SusceptibleDoseDependent;
                                    valueToCheck = s_susceptibleDoseDependentRates[drugIdx] + s_susceptibleDoseDependentUnknownRates[drugIdx];
                                    break;
                                }

                                case SusceptibilitySummaryTypes.WildType:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.WildType;
                                    valueToCheck = s_wildTypeRates[drugIdx] + s_wildTypeUnknownRates[drugIdx];
                                    break;
                                }

                                case SusceptibilitySummaryTypes.NonWildType:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.NonWildType;
                                    valueToCheck = s_nonWildTypeRates[drugIdx] + s_nonWildTypeUnknownRates[drugIdx];
                                    break;
                                }
                            }
                            // A drug with zero tested falls through to nulls. Passing this check
                            // also means maxNumTested is at least this drug's count, so the
                            // division below never has a zero denominator.
                            if (Globals.s_numTestedByDrug[drugIdx] != 0)
    {
                                // When the minimum-isolate option is enabled, drugs tested fewer
                                // times than the minimum get nulls.
                                if (Globals.s_analysisOptions.RIS_EnableMinimumNumberOfIsolates == false || Globals.s_numTestedByDrug[drugIdx] >= Globals.s_analysisOptions.RIS_MinimumNumberOfIsolates)
    {
                                    // The percentage test is done in decimal. Example: 40 tested
                                    // against a maximum of 200 gives 40*100/200 = 20, which fails
                                    // a 25% minimum and gets nulls.
                                    if (Globals.s_analysisOptions.RIS_EnableMinimumPercentageOfIsolates == false || (decimal)Globals.s_numTestedByDrug[drugIdx] * 100 / (decimal)maxNumTested >= (decimal)Globals.s_analysisOptions.RIS_MinimumPercentageOfIsolates)
    {
                                        // The format keeps at most one decimal, and Conversion.Val
                                        // turns the string back into a number. Example: 33.3333
                                        // becomes "33.3", then 33.3; 50 becomes "50".
                                        string finalValueToCheckString = valueToCheck.ToString("##0.#", System.Globalization.CultureInfo.InvariantCulture);
                                        AddParameterByName(s_multiSuscInsertCmd, "@" + variable + s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugIdx].DrugNumber].DrugCodeComplete, s_multiSuscParameters, Conversion.Val(finalValueToCheckString));
                                        // The tested count is bound as a digit string, and it is
                                        // rebound with the same value for every summary type of
                                        // this drug.
                                        AddParameterByName(s_multiSuscInsertCmd, "@N" + s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugIdx].DrugNumber].DrugCodeComplete, s_multiSuscParameters, Globals.s_numTestedByDrug[drugIdx].ToString("#####0"));
                                        hasRecords = true;
                                        // continue skips the null bindings below. hasRecords marks
                                        // that the row has at least one real value.
                                        continue;
                                    }
                                }
                            }
                            // Reached when no isolates were tested or a threshold failed; both the
                            // percentage column and the count column are set to null.
                            AddParameterByName(s_multiSuscInsertCmd, "@" + variable + s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugIdx].DrugNumber].DrugCodeComplete, s_multiSuscParameters, DBNull.Value);
                            AddParameterByName(s_multiSuscInsertCmd, "@N" + s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugIdx].DrugNumber].DrugCodeComplete, s_multiSuscParameters, DBNull.Value);
                        }
                    }
                    else
                    {
                        // Unselected drugs get null in every chosen summary column. Their count
                        // column is nulled once, after the loop.
                        foreach (SusceptibilitySummaryTypes type in Globals.Analysis.RisSummaryColumnVariables)
    {
                            string variable = string.Empty;
                            switch (type)
    {
                                case SusceptibilitySummaryTypes.Susceptible:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.Susceptible;
                                    break;
                                }

                                case SusceptibilitySummaryTypes.Resistant:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.Resistant;
                                    break;
                                }

                                case SusceptibilitySummaryTypes.NonSusceptible:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.NonSusceptible;
                                    break;
                                }

                                case SusceptibilitySummaryTypes.NonResistant:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.NonResistant;
                                    break;
                                }

                                case SusceptibilitySummaryTypes.Intermediate:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.Intermediate;
                                    break;
                                }

                                case SusceptibilitySummaryTypes.SusceptibleDoseDependent:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.SusceptibleDoseDependent;
                                    break;
                                }

                                case SusceptibilitySummaryTypes.WildType:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.WildType;
                                    break;
                                }

                                case SusceptibilitySummaryTypes.NonWildType:
    {
                                    variable = SusceptibilitySummaryTypeColumnNameCodes.NonWildType;
                                    break;
                                }
                            }
                            AddParameterByName(s_multiSuscInsertCmd, "@" + variable + s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugIdx].DrugNumber].DrugCodeComplete, s_multiSuscParameters, DBNull.Value);
                        }
                        AddParameterByName(s_multiSuscInsertCmd, "@N" + s_analysisLabDrugs[Globals.s_analysisCurrentLabDrugs[drugIdx].DrugNumber].DrugCodeComplete, s_multiSuscParameters, DBNull.Value);
                    }
                }
                // A row in which every drug was unselected or below threshold is never inserted,
                // even though its organism and count columns were bound.
                if (hasRecords)
    {
                    s_multiSuscInsertCmd.ExecuteNonQuery();
                }
            }
        }
    }
}
