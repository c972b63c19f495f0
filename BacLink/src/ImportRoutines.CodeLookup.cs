/*
 * Translates one local code from an import record into a target code, choosing the method by the
 * field the code belongs to. DictionaryCodeLookup works out a field name from the field number, or
 * from the antibiotic whokey name when the number is zero or below. Ward, antibiotic, specimen
 * type and organism codes go to MatchDictionary. Sex, beta-lactamase style tests, test method and
 * guideline codes are compared against configured code lists, and other fields use a per-field
 * cached dictionary. MatchDictionary searches the import dictionary, then codes already copied
 * from the master dictionary, then the master dictionary, and appends master hits to shared arrays
 * so later calls find them earlier. With tracking on, unmatched codes go into four parallel static
 * per-field arrays, and the NewCode event is raised.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using DatabaseHelper = TorroTec.DatabaseHelper;
using Microsoft.VisualBasic;
using CommonFields = TorroTec.CommonFields;
using CodeListConstants = TorroTec.CodeListConstants;


namespace BacLink
{
	/// <summary>
	/// Methods for translating terms in BacLink import file
	/// </summary>
	static internal partial class ImportRoutines
	{
		/// <summary>
		/// This procedure translates import code into WHO-NET code
		/// </summary>
		/// <param name="theLocalCode">The import code to translate</param>
		/// <param name="theDictionaryCodes">Cached code dictionaries from BacLink import file (if specified)</param>
		/// <param name="theMasterDictionaryCodes">Master code dictionary</param>
		/// <param name="theAdditionalInfo">Additional information (out)</param>
		/// <param name="theFieldNumber">The index of the field we are translating (1-based)</param>
		/// <param name="theInstitutionCode">Institution code related to location (out)</param>
		/// <param name="theLocationType">Location type related to location (out)</param>
		/// <param name="theNhsnLocationCode">NHSN location code (out)</param>
		/// <param name="theNhsnLocationSave">NHSN location save (out)</param>
		/// <param name="theOrganismFlag">Flags related to organism (out)</param>
		/// <param name="theTrackNewCodes">Whether or not to track new codes for later display in the UI</param>
		/// <returns>The translated code (or an empty string if no match is found)</returns>
		private static string DictionaryCodeLookup(string theLocalCode,
												ref DictionaryInfoEntry[] theDictionaryCodes,
												ref DictionaryInfoEntry[] theMasterDictionaryCodes,
												ref string theAdditionalInfo, ref int theFieldNumber, string theAntibioticFieldName,
												ref string theInstitutionCode, ref string theLocationType,
												ref string theNhsnLocationCode, ref bool theNhsnLocationSave,
												ref string theOrganismFlag,
												ref string theAntibioticName,
												bool theTrackNewCodes)
		{
			string functionReturnValue = null;

			// Any path that never assigns a result returns this empty string, and the caller reads
			// empty as no translation.
			functionReturnValue = string.Empty;

			int count;
			string whoMatching;
			string[] tempStringArray;
			string[] tempStringArray2;
			string[] tempStringArray3;
			int[] tempIntArray;
			var matchFound = false;
			var alreadyExists = false;
			var fieldName = string.Empty;

			try
			{
				// Field number zero with no antibiotic whokey name leaves nothing to look up, so
				// this returns early without recording the code as unmatched.
				if (theFieldNumber == 0 && string.IsNullOrEmpty(theAntibioticFieldName))
				{
					functionReturnValue = string.Empty;
					return functionReturnValue;
				}

				// The list comparisons further down use this trimmed value, while the dictionary
				// path uses the formatted value built below.
				theLocalCode = Strings.Trim(theLocalCode);
				// Positive numbers index Globals.BacLinkFields directly. For antibiotic calls
				// fieldName stays empty here and is taken from theAntibioticFieldName further
				// down.
				if (theFieldNumber > 0)
				{
					fieldName = Globals.BacLinkFields[theFieldNumber].ExportField.dbName;
				}

				// FormatCode gets true only for the organism field, so organism codes can be
				// normalised differently from the others. The result feeds MatchDictionary and the
				// empty checks just below.
				whoMatching = CodeLookup.FormatCode(theLocalCode, CommonFields.Microbiology.Organism == fieldName);
				// These three outputs are reset on every call. theNhsnLocationCode,
				// theNhsnLocationSave and theOrganismFlag keep their incoming values unless a
				// branch below sets them.
				theAntibioticName = string.Empty;
				theInstitutionCode = string.Empty;
				theLocationType = string.Empty;

				// An empty formatted code counts as matched with an empty result, so a blank cell
				// is never reported as a new code.
				if (string.IsNullOrEmpty(whoMatching))
				{
					functionReturnValue = string.Empty;
					matchFound = true;
				}
				else if (Strings.Asc(whoMatching) == 0)
				{
					// Strings.Asc reads the first character, so a value that starts with a NUL
					// character is treated the same as an empty one.
					functionReturnValue = string.Empty;
					matchFound = true;
				}
				else
				{
					// Antibiotic
					if (theFieldNumber <= 0)
					{
						// Find the next Whokey variable
						fieldName = theAntibioticFieldName;
						// The antibiotic whokeys get field numbers just past the last
						// BacLinkFields index. For example, with an upper bound of 40, antibiotic
						// codes use 41 and result codes use 42. The ref parameter passes the new
						// number back to the caller, and it chooses the unmatched-code slot
						// further down.
						switch (theAntibioticFieldName)
						{
							case BacLink.Globals.StandardWhokeys.Antibiotic:
								theFieldNumber = Information.UBound(Globals.BacLinkFields, 1) + 1;
								break;
							case BacLink.Globals.StandardWhokeys.AntibioticResult:
								theFieldNumber = Information.UBound(Globals.BacLinkFields, 1) + 2;
								break;
						}
					}

					// The chosen branch sets functionReturnValue and matchFound. Those two values
					// then decide the ignored-code cleanup and the new-code tracking after the
					// switch.
					switch (fieldName)
					{
						case var _ when fieldName == CommonFields.Location.Ward:
						case BacLink.Globals.StandardWhokeys.Antibiotic:
						case var _ when fieldName == CommonFields.Specimen.SpecimenType:
						case var _ when fieldName == CommonFields.Microbiology.Organism:
							// MatchDictionary receives the formatted code and writes the
							// translated code and the found flag straight into this method's
							// locals.
							MatchDictionary(whoMatching, ref functionReturnValue, theDictionaryCodes, theMasterDictionaryCodes, ref theAdditionalInfo,
											ref theOrganismFlag, ref theNhsnLocationSave, ref theNhsnLocationCode, ref theLocationType,
											ref theInstitutionCode, ref theAntibioticName, fieldName, ref matchFound);
							break;
						case var _ when fieldName == CommonFields.Origin.Sex:
							// The lists are checked in a fixed order: male, female, other,
							// unknown, then ignored. The first hit wins, so a code configured in
							// two lists gets the earlier meaning. If all five configuration
							// strings are empty, no list is consulted and the code stays
							// unmatched.
							matchFound = false;
							// Male
							if (!(string.IsNullOrEmpty(Globals.BaclinkConfig.MaleCodes) && string.IsNullOrEmpty(Globals.BaclinkConfig.FemaleCodes) && string.IsNullOrEmpty(Globals.BaclinkConfig.OtherSexCodes) && string.IsNullOrEmpty(Globals.BaclinkConfig.UnknownSexCodes) && string.IsNullOrEmpty(Globals.BaclinkConfig.IgnoredSexCodes)))
							{
								// The code arrays are read from index 1 up to their upper bound,
								// and index 0 is skipped. Comparison is case-insensitive under the
								// invariant culture.
								for (count = 1; count <= Information.UBound(s_maleCodes, 1); count++)
								{
									if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_maleCodes[count]))
									{
										functionReturnValue = "m";
										matchFound = true;
										break;
									}
								}

								if (!matchFound)
								{
									for (count = 1; count <= Information.UBound(s_femaleCodes, 1); count++)
									{
										if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_femaleCodes[count]))
										{
											functionReturnValue = "f";
											matchFound = true;
											break;
										}
									}
								}

								if (!matchFound)
								{
									for (count = 1; count <= Information.UBound(s_otherSexCodes, 1); count++)
									{
										if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_otherSexCodes[count]))
										{
											functionReturnValue = "o";
											matchFound = true;
											break;
										}
									}
								}

								if (!matchFound)
								{
									for (count = 1; count <= Information.UBound(s_unknownSexCodes, 1); count++)
									{
										if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_unknownSexCodes[count]))
										{
											functionReturnValue = "u";
											matchFound = true;
											break;
										}
									}
								}

								if (matchFound)
								{
									// This break leaves the whole sex case, so a code already
									// matched is never checked against the ignored list.
									break;
								}

								for (count = 1; count <= Information.UBound(s_ignoredSexCodes, 1); count++)
								{
									if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_ignoredSexCodes[count]))
									{
										// IgnoredCode counts as a match, so the code is not
										// tracked. It is turned into an empty result by the
										// cleanup after the switch.
										functionReturnValue = CodeListConstants.IgnoredCode;
										matchFound = true;
										break;
									}
								}
							}

							break;
						case var _ when fieldName == CommonFields.Microbiology.BetaLactamase:
						case var _ when fieldName == CommonFields.Microbiology.ESBL:
						case var _ when fieldName == CommonFields.Microbiology.MrsaScreeningTest:
						case var _ when fieldName == CommonFields.Microbiology.InducibleClindamycinResistance:
						case var _ when fieldName == CommonFields.Microbiology.MRSA:
						case var _ when fieldName == CommonFields.Microbiology.VRE:
						case var _ when fieldName == CommonFields.Microbiology.BLNAR:
						case var _ when fieldName == CommonFields.Microbiology.CarbapenemResistance:
						// All nine microbiology test fields share the same positive, negative and
						// ignored lists. They translate to "+", "-" or the ignored marker.
						case var _ when fieldName == CommonFields.Microbiology.AmpC:
							//  special antibiotic CODE translation
							if (!(string.IsNullOrEmpty(Globals.BaclinkConfig.BetaPositiveCodes) && string.IsNullOrEmpty(Globals.BaclinkConfig.BetaNegativeCodes)))
							{
								for (count = 1; count <= Information.UBound(s_betaPositiveCodes, 1); count++)
								{
									if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_betaPositiveCodes[count]))
									{
										functionReturnValue = "+";
										matchFound = true;
										break;
									}
								}
								if (!matchFound)
								{
									for (count = 1; count <= Information.UBound(s_betaNegativeCodes, 1); count++)
									{
										if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_betaNegativeCodes[count]))
										{
											functionReturnValue = "-";
											matchFound = true;
											break;
										}
									}
								}
								if (!matchFound)
								{
									for (count = 1; count <= Information.UBound(s_ignoredBetaLactamaseCodes, 1); count++)
									{
										if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_ignoredBetaLactamaseCodes[count]))
										{
											functionReturnValue = CodeListConstants.IgnoredCode;
											matchFound = true;
											break;
										}
									}
								}
							}

							// This test runs after the lists, so for BD Epicenter files a "0"
							// becomes an empty matched value even if a list mapped it first.
							if (theLocalCode == "0" && Globals.BaclinkConfig.ImportFile.FileFormat == BacLinkInputFileFormats.BD_Epicenter)
							{
								functionReturnValue = string.Empty;
								matchFound = true;
							}

							break;
						case var _ when fieldName == CommonFields.Microbiology.TestMethod:
							//  special antibiotic CODE translation
							for (count = 1; count <= Information.UBound(s_diskCodes, 1); count++)
							{
								if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_diskCodes[count]))
								{
									functionReturnValue = "0";
									matchFound = true;
									break;
								}
							}

							if (matchFound)
							{
								break;
							}

							for (count = 1; count <= Information.UBound(s_micCodes, 1); count++)
							{
								if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_micCodes[count]))
								{
									functionReturnValue = "1";
									matchFound = true;
									break;
								}
							}

							if (matchFound)
							{
								break;
							}

							for (count = 1; count <= Information.UBound(s_etestCodes, 1); count++)
							{
								if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_etestCodes[count]))
								{
									functionReturnValue = "2";
									matchFound = true;
									break;
								}
							}

							if (matchFound)
							{
								break;
							}

							for (count = 1; count <= Information.UBound(s_ignoredTestMethods, 1); count++)
							{
								if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_ignoredTestMethods[count]))
								{
									functionReturnValue = "-1";
									matchFound = true;
									break;
								}
							}

							if (matchFound)
							{
								break;
							}

							// A code found in the beta list or the ESBL list is counted as
							// matched, but it carries no test method. The non-empty check stops
							// blank list entries from matching.
							for (count = 1; count <= Information.UBound(s_betaCodes, 1); count++)
							{
								if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_betaCodes[count]) && !string.IsNullOrEmpty(s_betaCodes[count]))
								{
									matchFound = true;
									break;
								}
							}

							if (!matchFound)
							{
								for (count = 1; count <= Information.UBound(s_esblCodes, 1); count++)
								{
									if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_esblCodes[count]) && !string.IsNullOrEmpty(s_esblCodes[count]))
									{
										matchFound = true;
										break;
									}
								}
							}

							// Every path that reaches this line returns "-1". matchFound alone
							// decides whether the code is then recorded as unmatched.
							functionReturnValue = "-1";
							break;
						case var _ when fieldName == CommonFields.Microbiology.TestGuideline:
							// The guideline sets are tried in the order CLSI, EUCAST, CA-SFM, then
							// ignored, and the first one that contains the code wins.
							if (Globals.BaclinkConfig.CLSI_GuidelineCodes.Contains(theLocalCode))
							{
								functionReturnValue = BacLinkGuidelineCodes.CLSI;
								matchFound = true;
							}
							else if (Globals.BaclinkConfig.EUCAST_GuidelineCodes.Contains(theLocalCode))
							{
								functionReturnValue = BacLinkGuidelineCodes.EUCAST;
								matchFound = true;
							}
							else if (Globals.BaclinkConfig.SFM_GuidelineCodes.Contains(theLocalCode))
							{
								// The French code is CA-SFM, this refers to the French organizationa that creates these guidelines, called "Comité de l'antibiogramme de la Société Française de Microbiologie"
								// CA-SFM = "Comité de l'Antibiogramme - Société Française de Microbiologie"
								functionReturnValue = BacLinkGuidelineCodes.CA_SFM;
								matchFound = true;
							}
							else if (Globals.BaclinkConfig.Ignored_GuidelineCodes.Contains(theLocalCode))
							{
								functionReturnValue = CodeListConstants.IgnoredCode;
								matchFound = true;
							}

							break;
						case BacLink.Globals.StandardWhokeys.AntibioticResult:
							// Antibiotic result codes never match here. With tracking on, each
							// distinct result is recorded under the field number two past the
							// BacLinkFields upper bound.
							matchFound = false;
							break;
						default:
							// No filter is configured for importing codes for this whokey.
							// This means that no special pre-matching processing is required and
							// the matching can occur as a standard code-based lookup.

							// The existence of a dictionary configuration doesn't always mean
							// that the code-based lookup will pull a match from the BacLink import
							// file.

							if (!string.IsNullOrWhiteSpace(Globals.BacLinkFields[theFieldNumber].ExportField.CodeDictionary.DictListType))
							{
								// We're dealing with lab variables for which Dictionaries have been configured

								var dictionary = s_codeDictionaries.ContainsKey(Globals.BacLinkFields[theFieldNumber].ExportField.dbName)
									? s_codeDictionaries[Globals.BacLinkFields[theFieldNumber].ExportField.dbName]
									: default;

								// The per-field dictionary is keyed by the field's dbName and then
								// by the trimmed local code, not the formatted one. A field with
								// no cached dictionary gives null, so the code counts as unmatched
								// instead of failing.
								matchFound = dictionary?.ContainsKey(theLocalCode) == true;

								if (matchFound)
								{
									functionReturnValue = s_codeDictionaries[Globals.BacLinkFields[theFieldNumber].ExportField.dbName][theLocalCode].DictCalnevioCode;
								}
							}

							// If no match is found for the ORIGIN field, which is required but not always included in BacLink import file,
							// a default value is used for QUARIVAN Excel files.
							if (fieldName == CommonFields.Hidden.Origin && !matchFound)
							{
								// This fallback applies only to the origin field in QUARIVAN Excel
								// files. An unmatched origin from any other format stays unmatched
								// and is tracked.
								if (Globals.BaclinkConfig.ImportFile.FileFormat == BacLinkInputFileFormats.QUARIVAN_Excel)
								{
									// The fallback counts as a match, so a missing origin in these
									// files is not reported as a new code.
									matchFound = true;
									functionReturnValue = "a";
								}
							}

							break;
					}
				}

				if (matchFound)
				{
					// An ignored code is still a match, so it is never tracked. The caller gets an
					// empty result with every lookup output cleared, including the NHSN code and
					// the organism flag that MatchDictionary may have set.
					if (functionReturnValue == CodeListConstants.IgnoredCode)
					{
						functionReturnValue = string.Empty;
						theAntibioticName = string.Empty;
						theInstitutionCode = string.Empty;
						theLocationType = string.Empty;
						theNhsnLocationCode = string.Empty;
						theOrganismFlag = string.Empty;
					}
				}

				// Unmatched codes are recorded per field only when the caller asked for tracking.
				if (!matchFound & theTrackNewCodes)
				{
					// Array declared at form level is [1 to X], so 1 is field 1
					if (s_unmatchedCodesAllFields[theFieldNumber] == null)
					{
						// A new field starts its four parallel arrays with a placeholder at index
						// 0 and the first code at index 1, with a count of 1. The same index in
						// each array always describes the same code.
						s_unmatchedCodesAllFields[theFieldNumber] = new[] { string.Empty, theLocalCode };
						s_unmatchedCodesAllFieldsNumberOfIsolates[theFieldNumber] = new[] { 0, 1 };
						s_unmatchedCodesAllFieldsPatientNumbers[theFieldNumber] = new[] { string.Empty, DatabaseHelper.NullSafeString(s_currentPatientNumber) };
						s_unmatchedCodesAllFieldsSpecimenNumbers[theFieldNumber] = new[] { string.Empty, DatabaseHelper.NullSafeString(s_currentSpecimenNumber) };
					}
					else
					{
						// Codes are compared without regard to case. A repeat of a code already
						// stored raises its count instead of adding a new entry.
						for (count = 1; count <= Information.UBound(s_unmatchedCodesAllFields[theFieldNumber], 1); count++)
						{
							if (StringComparer.InvariantCultureIgnoreCase.Equals(theLocalCode, s_unmatchedCodesAllFields[theFieldNumber][count].ToString()))
							{
								s_unmatchedCodesAllFieldsNumberOfIsolates[theFieldNumber][count] = s_unmatchedCodesAllFieldsNumberOfIsolates[theFieldNumber][count] + 1;
								// We don't need to store all 500 numbers, up to 3 should be enough to see what's going on
								switch (s_unmatchedCodesAllFieldsNumberOfIsolates[theFieldNumber][count])
								{
									case var @case when 1 <= @case && @case <= 3:
										s_unmatchedCodesAllFieldsPatientNumbers[theFieldNumber][count] = s_unmatchedCodesAllFieldsPatientNumbers[theFieldNumber][count] + ", " + s_currentPatientNumber;
										s_unmatchedCodesAllFieldsSpecimenNumbers[theFieldNumber][count] = s_unmatchedCodesAllFieldsSpecimenNumbers[theFieldNumber][count] + ", " + s_currentSpecimenNumber;
										break;
									case 4:
										s_unmatchedCodesAllFieldsPatientNumbers[theFieldNumber][count] = s_unmatchedCodesAllFieldsPatientNumbers[theFieldNumber][count] + "...";
										s_unmatchedCodesAllFieldsSpecimenNumbers[theFieldNumber][count] = s_unmatchedCodesAllFieldsSpecimenNumbers[theFieldNumber][count] + "...";
										break;
								}

								alreadyExists = true;
								break;
							}
						}

						if (!alreadyExists)
						{
							tempStringArray = s_unmatchedCodesAllFields[theFieldNumber];
							tempIntArray = s_unmatchedCodesAllFieldsNumberOfIsolates[theFieldNumber];
							tempStringArray2 = s_unmatchedCodesAllFieldsPatientNumbers[theFieldNumber];
							tempStringArray3 = s_unmatchedCodesAllFieldsSpecimenNumbers[theFieldNumber];

							// The code array grows by one slot. The other three arrays are resized
							// from its new upper bound, so all four keep the same length. For
							// example, an upper bound of 2 becomes 3, and index 3 gets the new
							// code.
							Array.Resize(ref tempStringArray, Information.UBound(tempStringArray, 1) + 1 + 1);
							Array.Resize(ref tempIntArray, Information.UBound(tempStringArray, 1) + 1);
							Array.Resize(ref tempStringArray2, Information.UBound(tempStringArray, 1) + 1);
							Array.Resize(ref tempStringArray3, Information.UBound(tempStringArray, 1) + 1);

							tempStringArray[Information.UBound(tempStringArray, 1)] = theLocalCode;
							tempIntArray[Information.UBound(tempStringArray, 1)] = 1;
							tempStringArray2[Information.UBound(tempStringArray, 1)] = s_currentPatientNumber;
							tempStringArray3[Information.UBound(tempStringArray, 1)] = s_currentSpecimenNumber;

							// Array.Resize replaced the arrays held in the local variables, so
							// they must be written back into the static per-field slots.
							s_unmatchedCodesAllFields[theFieldNumber] = tempStringArray;
							s_unmatchedCodesAllFieldsNumberOfIsolates[theFieldNumber] = tempIntArray;
							s_unmatchedCodesAllFieldsPatientNumbers[theFieldNumber] = tempStringArray2;
							s_unmatchedCodesAllFieldsSpecimenNumbers[theFieldNumber] = tempStringArray3;
						}
					}

					// The event fires for every unmatched occurrence, repeats included, and it
					// does nothing when no handler is attached.
					NewCode?.Invoke(fieldName, theLocalCode, s_currentSpecimenNumber, s_currentPatientNumber);

					// An unmatched location is kept as the raw code, cut to the export field's
					// dbLength, instead of coming back empty.
					if (theFieldNumber == Globals.FieldNumber.Location)
					{
						functionReturnValue = Strings.Left(theLocalCode, Globals.BacLinkFields[Globals.FieldNumber.Location].ExportField.dbLength);
					}
				}

				return functionReturnValue;
			}
			catch (Exception ex)
			{
				bool cancelTheOperation = false;
				// The error handler is called with the cancel flag false and the method then
				// returns empty. Any ref outputs that were set before the exception keep their
				// values.
				MainModule.SystemErrorHandler(ex, "DictionaryCodeLookup", ModuleName, false, ref cancelTheOperation);
			}
			return string.Empty;
		}

		/// <summary>
		/// This function looks up a dictionary using the specified code.
		/// </summary>
		/// <param name="codeTemp">The local code</param>
		/// <param name="whoMatching">The output CALNEVIO ID matched with local code</param>
		/// <param name="theDictionaryCodes">Cached code dictionaries from BacLink import file (if specified)</param>
		/// <param name="theMasterDictionaryCodes">Master code dictionary</param>
		/// <param name="theAdditionalInfo">Additional info retrieved by code</param>
		/// <param name="theOrganismFlag">Organism flag retrieved by code</param>
		/// <param name="theNhsnLocationCode">NHSN location code retrieved</param>
		/// <param name="theLocationType">Location type retrieved by the code</param>
		/// <param name="theInstitutionCode">Institution code retrieved by the code</param>
		/// <param name="theAntibioticName">Antibiotics name retrieved by the code</param>
		/// <param name="variableName">The fields to match, e.g. "Organism", "Specimen type", etc</param>
		/// <param name="localCodeFound">(out) Set by this function to indicate if the codeis found.</param>
		private static void MatchDictionary(string codeTemp, ref string whoMatching, DictionaryInfoEntry[] theDictionaryCodes, DictionaryInfoEntry[] theMasterDictionaryCodes, ref string theAdditionalInfo, ref string theOrganismFlag,
											ref bool theNhsnLocationSave, ref string theNhsnLocationCode, ref string theLocationType, ref string theInstitutionCode,
											ref string theAntibioticName,
											string variableName, ref bool localCodeFound)
		{
			// The found flag is cleared first, so a caller never sees a stale true. Variable names
			// other than the four handled here never match.
			localCodeFound = false;
			string formattedEntry;
			var linenumber = -1;

			switch (variableName)
			{
				case var _ when variableName == CommonFields.Location.Ward:
					// Each Map method returns an index into theDictionaryCodes, or -1 when there
					// is no match. Index 530 is read from the same local array reference.
					linenumber = CodeLookup.MapWard(codeTemp, ref theDictionaryCodes);
					break;
				case var _ when variableName == CommonFields.Microbiology.Organism:
					linenumber = CodeLookup.MapOrganism(codeTemp, ref theDictionaryCodes);
					break;
				case BacLink.Globals.StandardWhokeys.Antibiotic:
					linenumber = CodeLookup.MapAntibiotic(codeTemp, ref theDictionaryCodes);
					break;
				case var _ when variableName == CommonFields.Specimen.SpecimenType:
					linenumber = CodeLookup.MapSpecType(codeTemp, ref theDictionaryCodes);
					break;
			}

			// The value -1 is the not-found sentinel. It also remains when variableName is not one
			// of the four mapped fields.
			if (linenumber != -1)
			{
				// Match has been found
				localCodeFound = true;
				DictionaryInfoEntry localcode = theDictionaryCodes[linenumber];

				whoMatching = localcode.DictCalnevioCode;

				switch (variableName)
				{
					// Ward matches carry the department code as the additional info, and they
					// always clear the NHSN location and its save flag.
					case var _ when variableName == CommonFields.Location.Ward:
						theAdditionalInfo = localcode.DictCalnevioDepartmentCode;
						theInstitutionCode = localcode.DictCalnevioInstitutionCode;
						theLocationType = localcode.DictCalnevioLocationType;
						theNhsnLocationCode = string.Empty;
						theNhsnLocationSave = false;
						break;
					case var _ when variableName == CommonFields.Microbiology.Organism:
						theAdditionalInfo = localcode.DictCalnevioOrganismType;
						theOrganismFlag = localcode.DictCalnevioOrganismFlags;
						break;
					case var _ when variableName == CommonFields.Specimen.SpecimenType:
						theAdditionalInfo = localcode.DictCalnevioSpecimenNumber;
						break;
					case BacLink.Globals.StandardWhokeys.Antibiotic:
						theAdditionalInfo = localcode.DictCalnevioDiskPotency;
						theAntibioticName = localcode.DictCalnevioAntibioticName;
						break;
				}
			}

			// We don't have a match yet so, need to look in the codes already taken from the master dictionary
			if (!localCodeFound)
			{
				// Second stage: search the codes this run has already copied from the master
				// dictionary. Ward has no second or third stage, so an unmatched ward stops after
				// the import dictionary.
				switch (variableName)
				{
					case BacLink.Globals.StandardWhokeys.Antibiotic:
						for (var count2 = 1; count2 <= Information.UBound(s_newAntibioticsFromMasterDictionary, 1); count2++)
						{
							ref var entry = ref s_newAntibioticsFromMasterDictionary[count2];

							// The stored code is formatted the same way the caller formatted
							// codeTemp, with organisms formatted separately, before the
							// case-insensitive comparison.
							formattedEntry = CodeLookup.FormatCode(entry.DictLocalCode, false);

							if (StringComparer.InvariantCultureIgnoreCase.Equals(codeTemp, formattedEntry))
							{
								whoMatching = entry.DictCalnevioCode;
								theAdditionalInfo = entry.DictCalnevioDiskPotency;
								theAntibioticName = entry.DictCalnevioAntibioticName;
								localCodeFound = true;
								break;
							}
						}

						break;
					case var _ when variableName == CommonFields.Microbiology.Organism:
						for (var count2 = 1; count2 <= Information.UBound(s_newOrganismsFromMasterDictionary, 1); count2++)
						{
							ref var entry = ref s_newOrganismsFromMasterDictionary[count2];

							formattedEntry = CodeLookup.FormatCode(entry.DictLocalCode, true);

							if (StringComparer.InvariantCultureIgnoreCase.Equals(codeTemp, formattedEntry))
							{
								whoMatching = entry.DictCalnevioCode;
								theAdditionalInfo = entry.DictCalnevioOrganismType;
								theOrganismFlag = entry.DictCalnevioOrganismFlags;
								localCodeFound = true;
								break;
							}
						}

						break;
					case var _ when variableName == CommonFields.Specimen.SpecimenType:
						for (var count2 = 1; count2 <= Information.UBound(s_newSpecimensFromMasterDictionary, 1); count2++)
						{
							ref var entry = ref s_newSpecimensFromMasterDictionary[count2];

							formattedEntry = CodeLookup.FormatCode(entry.DictLocalCode, false);

							if (StringComparer.InvariantCultureIgnoreCase.Equals(codeTemp, formattedEntry))
							{
								whoMatching = entry.DictCalnevioCode;
								theAdditionalInfo = entry.DictCalnevioSpecimenNumber;
								localCodeFound = true;
								break;
							}
						}

						break;
				}
			}

			// Still no match so, need to get from master dictionary and add to new code lists
			if (!localCodeFound)
			{
				// Third stage: look in the master dictionary itself. A code found there is
				// appended to the matching new-code array, so the next occurrence is resolved in
				// the second stage.
				switch (variableName)
				{
					case BacLink.Globals.StandardWhokeys.Antibiotic:
						// Each master lookup dictionary is built once, on first use, from the
						// master array passed in that call, and it is then shared by all later
						// calls. It maps a code to an index into theMasterDictionaryCodes.
						if (MasterAntibioticLookup == null) { MasterAntibioticLookup = CodeLookup.GenerateLookupDictionary(ref theMasterDictionaryCodes, false); }

						if (MasterAntibioticLookup.ContainsKey(codeTemp))
						{
							var masterLineNumber = MasterAntibioticLookup[codeTemp];
							whoMatching = theMasterDictionaryCodes[masterLineNumber].DictCalnevioCode;
							theAdditionalInfo = theMasterDictionaryCodes[masterLineNumber].DictCalnevioDiskPotency;
							theAntibioticName = theMasterDictionaryCodes[masterLineNumber].DictCalnevioAntibioticName;

							// Growing to UBound + 2 adds exactly one slot; for example, an upper
							// bound of 5 becomes 6, and the new entry is written at index 6.
							Array.Resize(ref s_newAntibioticsFromMasterDictionary, Information.UBound(s_newAntibioticsFromMasterDictionary, 1) + 1 + 1);
							ref var newEntry = ref s_newAntibioticsFromMasterDictionary[Information.UBound(s_newAntibioticsFromMasterDictionary, 1)];

							// The stored local code is codeTemp as the caller formatted it, and
							// the second stage compares against it on later calls.
							newEntry.DictLocalCode = codeTemp;
							newEntry.DictCalnevioCode = theMasterDictionaryCodes[masterLineNumber].DictCalnevioCode;
							newEntry.DictFullText = theMasterDictionaryCodes[masterLineNumber].DictFullText;
							newEntry.DictCalnevioDiskPotency = theMasterDictionaryCodes[masterLineNumber].DictCalnevioDiskPotency;
							newEntry.DictCalnevioAntibioticName = theMasterDictionaryCodes[masterLineNumber].DictCalnevioAntibioticName;
							localCodeFound = true;
						}

						break;
					case var _ when variableName == CommonFields.Microbiology.Organism:
						// The organism dictionary is built with true, which matches the
						// organism-specific formatting used when codeTemp was produced.
						if (MasterOrganismLookup == null) { MasterOrganismLookup = CodeLookup.GenerateLookupDictionary(ref theMasterDictionaryCodes, true); }

						if (MasterOrganismLookup.ContainsKey(codeTemp))
						{
							var masterLineNumber = MasterOrganismLookup[codeTemp];
							whoMatching = theMasterDictionaryCodes[masterLineNumber].DictCalnevioCode;
							theAdditionalInfo = theMasterDictionaryCodes[masterLineNumber].DictCalnevioOrganismType;
							theOrganismFlag = theMasterDictionaryCodes[masterLineNumber].DictCalnevioOrganismFlags;

							// The organism array grows by one slot in the same way, and the new
							// entry takes the last index.
							Array.Resize(ref s_newOrganismsFromMasterDictionary, Information.UBound(s_newOrganismsFromMasterDictionary, 1) + 1 + 1);

							ref var newEntry = ref s_newOrganismsFromMasterDictionary[Information.UBound(s_newOrganismsFromMasterDictionary, 1)];

							newEntry.DictLocalCode = codeTemp;
							newEntry.DictCalnevioCode = theMasterDictionaryCodes[masterLineNumber].DictCalnevioCode;
							newEntry.DictFullText = theMasterDictionaryCodes[masterLineNumber].DictFullText;
							newEntry.DictCalnevioOrganismType = theMasterDictionaryCodes[masterLineNumber].DictCalnevioOrganismType;
							newEntry.DictCalnevioOrganismFlags = theMasterDictionaryCodes[masterLineNumber].DictCalnevioOrganismFlags;
							localCodeFound = true;
						}

						break;
					case var _ when variableName == CommonFields.Specimen.SpecimenType:
						// Specimen types get their own lazily built dictionary, created with false
						// just like the antibiotic one.
						if (MasterSpecimenTypeLookup == null) { MasterSpecimenTypeLookup = CodeLookup.GenerateLookupDictionary(ref theMasterDictionaryCodes, false); }

						if (MasterSpecimenTypeLookup.ContainsKey(codeTemp))
						{
							var masterLineNumber = MasterSpecimenTypeLookup[codeTemp];
							whoMatching = theMasterDictionaryCodes[masterLineNumber].DictCalnevioCode;
							theAdditionalInfo = theMasterDictionaryCodes[masterLineNumber].DictCalnevioSpecimenNumber;

							// The specimen array also grows by one slot, and the code, target
							// code, full text and specimen number are copied into it.
							Array.Resize(ref s_newSpecimensFromMasterDictionary, Information.UBound(s_newSpecimensFromMasterDictionary, 1) + 1 + 1);
							ref var newEntry = ref s_newSpecimensFromMasterDictionary[Information.UBound(s_newSpecimensFromMasterDictionary, 1)];

							newEntry.DictLocalCode = codeTemp;
							newEntry.DictCalnevioCode = theMasterDictionaryCodes[masterLineNumber].DictCalnevioCode;
							newEntry.DictFullText = theMasterDictionaryCodes[masterLineNumber].DictFullText;
							newEntry.DictCalnevioSpecimenNumber = theMasterDictionaryCodes[masterLineNumber].DictCalnevioSpecimenNumber;
							localCodeFound = true;
						}

						break;
				}
			}
		}
	}
}
