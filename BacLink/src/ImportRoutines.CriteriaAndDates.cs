/*
 * Turns raw antibiotic result text into a numeric value, checks an isolate's fields against a list
 * of criteria, and parses date-format patterns and typed dates. GetDrugResultValue rewrites the
 * caller's result string in place to a canonical operator-plus-number form and returns the value
 * used for the chosen test method, reading country, laboratory and disk settings from
 * Globals.BaclinkConfig. CalculateStartEndAge turns the first age criterion's bounds into years.
 * CheckTextAndDateCriteria compares an age field against start and end bounds in years of that
 * same form, and combines every criterion's outcome under AND or OR rules, honouring exclusions.
 * DefineDateFormat fills a Type_ImportDate with a delimiter and day, month and year positions, and
 * CheckDateText checks and reformats a date typed in a TextBox.
 */
using System; using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace BacLink
{
	internal static partial class ImportRoutines
	{
	/// <summary>
	/// Executes the GetDrugResultValue procedure.
	/// </summary>
 #region "GetDrugResultValue"

 private static float GetDrugResultValue(ref string drugResultString, int theTestMethod)
		{
			// Stays empty unless the result is not numeric, when it is passed by ref to
			// DictionaryCodeLookup as both entry arguments.
			TorroTec.DictionaryInfoEntry[] theDictionaryEntry = Array.Empty<TorroTec.DictionaryInfoEntry>();
			// drugResultString is by ref, so the caller gets back this normalized text; trimming
			// and uppercasing let the exact tests below such as "0" or "501" and the
			// first-character switch work.
			drugResultString = Strings.UCase(Strings.Trim(drugResultString));
			// Conversion.Val reads only a dot as the decimal separator, so "0,5" must become "0.5"
			// or it would read as 0.
			drugResultString = drugResultString.Replace(",", ".");
			drugResultString = drugResultString.Replace("=<", "<=");
			drugResultString = drugResultString.Replace("=>", ">=");
			// These character codes and the two-character sequences below are mapped to the
			// two-character operators, so later steps only have to handle "<", ">" and "=" as
			// leading characters.
			drugResultString = drugResultString.Replace(Conversions.ToString(Strings.Chr(242)), ">=");
			drugResultString = drugResultString.Replace(Conversions.ToString(Strings.Chr(243)), "<=");
			drugResultString = drugResultString.Replace(Conversions.ToString(Strings.Chr(0xF2)), ">=");
			drugResultString = drugResultString.Replace(Conversions.ToString(Strings.Chr(0xF3)), "<=");
			drugResultString = drugResultString.Replace(Conversions.ToString(Strings.Chr(0x81)) + Conversions.ToString(Strings.Chr(0x85)), ">=");
			drugResultString = drugResultString.Replace(Conversions.ToString(Strings.Chr(0x81)) + Conversions.ToString(Strings.Chr(0x86)), "<=");
			drugResultString = drugResultString.Replace("≤", "<=");
            drugResultString = drugResultString.Replace("≥", ">=");

            // For this country and laboratory pair a bare "<" means "<=": "<2" becomes "<=2",
            // while "<=2" first becomes "<==2" and the next line folds it back.
            if (Globals.BaclinkConfig.CountryCode == "USA" && Globals.BaclinkConfig.LaboratoryCode == "NAR")
			{
				drugResultString = drugResultString.Replace("<", "<=");
				drugResultString = drugResultString.Replace("<==", "<=");
			}

			// These exact values become open-ended results and take the ">" path, e.g. MIC "501"
			// becomes ">500", returning 1000 with the string left as ">500".
			if (drugResultString == "501")
			{
				drugResultString = ">500";
			}

			if (drugResultString == "1001")
			{
				drugResultString = ">1000";
			}

			// The first character picks the branch; an empty string (blank input after trimming)
			// returns 0 and leaves the string empty.
			string drugValueString = Strings.Left(drugResultString, 1);
			switch (drugValueString ?? "")
			{
				case "":
				{
					return 0f;
				}
				case ".":
				case "<":
				case ">":
				case "=":
				case string _ when s_decimalDigitRegex.IsMatch(drugValueString):
				{
					// Only disk diffusion, MIC and Etest give a value; any other method returns 0.
					switch (theTestMethod)
					{
						case (int)TorroTec.AST_Method.AST_Method_DiskDiffusion:
						{

							// For country "BLZ" a disk result of exactly "1" is handled as if it
							// were "0".
							if (Strings.UCase(Globals.BaclinkConfig.CountryCode) == "BLZ" && drugResultString == "1")
							{
								drugResultString = "0";
							}

							// A zero zone becomes "6", or "9" under the "NEOSENSITAB-DK"
							// guidelines, when DiskZeroIsSixMM is set; otherwise it becomes empty,
							// which Val reads as 0 and so returns 0.
							if (drugResultString == "0")
							{
								if (Globals.BaclinkConfig.DiskZeroIsSixMM)
								{
									if (Globals.BaclinkConfig.ImportFile.TestGuidelines != "NEOSENSITAB-DK")
									{
										drugResultString = "6";
									}
									else
									{
										drugResultString = "9";
									}
								}
								else
								{
									drugResultString = string.Empty;
								}
							}
							// Val stops at the first non-numeric character, so a disk result with
							// a leading "<" or ">" reads as 0 and returns 0.
							var theResult = Convert.ToSingle(Conversion.Val(drugResultString));
							// Only zones from 6 to 80 inclusive are kept: "22.6" returns 22.6 and
							// rewrites the string to "23"; anything outside returns 0 and keeps
							// the normalized text.
							if (theResult >= 6f & theResult <= 80f)
							{
								drugResultString = Conversions.ToString(Convert.ToInt32(theResult));
								return theResult;
							}
							return 0f;
						}
						case (int)TorroTec.AST_Method.AST_Method_MIC:
						case (int)TorroTec.AST_Method.AST_Method_Etest:
						{

							// The second character tells "<=" and ">=" apart from a bare "<" or
							// ">".
							string theGreatherLessIndicator = Strings.Mid(drugResultString, 2, 1);
							string drugValueStringSlice;
							float theResult;
							float theRewrittenValue;
							string theGreatherLess;
							// theResult is returned, while theRewrittenValue goes into the string:
							// "<=0.5" gives 0.5 for both, "<0.5" gives 0.25 for both with prefix
							// "<=", ">=8" returns 8 and writes ">4", ">8" returns 16 and writes
							// ">8".
							switch (drugValueString ?? "")
							{
								case "<":
								{
									if ((theGreatherLessIndicator ?? "") == "=")
									{
										drugValueStringSlice = Strings.Mid(drugResultString, 3);
										theResult = Convert.ToSingle(Conversion.Val(drugValueStringSlice));
										theRewrittenValue = Convert.ToSingle(Conversion.Val(drugValueStringSlice));
									}
									else
									{
										drugValueStringSlice = Strings.Mid(drugResultString, 2);
										theResult = Convert.ToSingle(Conversion.Val(drugValueStringSlice)) / 2f;
										theRewrittenValue = Convert.ToSingle(Conversion.Val(drugValueStringSlice)) / 2f;
									}

									theGreatherLess = "<=";
									break;
								}
								case ">":
								{
									if ((theGreatherLessIndicator ?? "") == "=")
									{
										drugValueStringSlice = Strings.Mid(drugResultString, 3);
										theResult = Convert.ToSingle(Conversion.Val(drugValueStringSlice));
										theRewrittenValue = Convert.ToSingle(Conversion.Val(drugValueStringSlice)) / 2f;
									}
									else
									{
										drugValueStringSlice = Strings.Mid(drugResultString, 2);
										theResult = Convert.ToSingle(Conversion.Val(drugValueStringSlice)) * 2f;
										theRewrittenValue = Convert.ToSingle(Conversion.Val(drugValueStringSlice));
									}

									theGreatherLess = ">";
									break;
								}
								case "=":
								{
									drugValueStringSlice = Strings.Mid(drugResultString, 2);
									theRewrittenValue = Convert.ToSingle(Conversion.Val(drugValueStringSlice));
									theGreatherLess = string.Empty;
									theResult = theRewrittenValue;
									break;
								}
								// Digits or a leading dot: ".5" reads as 0.5 with no prefix.
								default:
								{
									drugValueStringSlice = drugResultString;
									theRewrittenValue = Convert.ToSingle(Conversion.Val(drugValueStringSlice));
									theGreatherLess = string.Empty;
									theResult = theRewrittenValue;
									break;
								}
							}

							// Only plain values of 4 or more ending in ".1" or ".5" are changed,
							// so "0.5" is left as it is.
							if (string.IsNullOrEmpty(theGreatherLess) && theRewrittenValue >= 4f)
							{
								// rare results of  "20.1" "15.1" or "45.1 mic values. Sometimes live instrument values have
								// various offsets complicating life...so we pragmatically simplify to > 45 "15" "20"
								// and round to "." # to see if they are .1 or .5
								if (Strings.Right(drugResultString, 2) == ".1" || Strings.Right(drugResultString, 2) == ".5")
								{
									// "20.1" becomes ">20" while 20.1 is still returned;
									// Math.Round rounds halves to even, so "4.5" gives ">4".
									theRewrittenValue = (int)Math.Round((double)theRewrittenValue);
									theGreatherLess = ">";
								}
							}

							// The string is rebuilt from the prefix and the invariant text of the
							// rewritten value, e.g. "<=" plus the text for 0.25.
							drugResultString = theGreatherLess + Strings.Trim(TorroTec.NumericExtensions.ToInvariant(theRewrittenValue));

							// The string is already rewritten by this point, so an out-of-range
							// value returns 0 yet keeps its new text; ">2048" passes and returns
							// 4096.
							if (theRewrittenValue <= 0f || theRewrittenValue > 2048f)
							{
								return 0f;
							}

							return theResult;
						}
						default:
						{

							return 0f;
						}
					}
				}

				// A first character that is not a digit, dot or operator is looked up as a
				// dictionary code with new-code tracking on; the lookup's outputs are not used
				// here and the method returns 0.
				default:
				{
					int n = 0;
					string sourceField = "ANTIBIOTIC RESULT";
					bool nhsnLocationSave = false;
					bool trackNewCodes = true;
					string additionalInfo = string.Empty;
					string institutionCode = string.Empty;
					string locationType = string.Empty;
					string nhsnLocationCode = string.Empty;
					string organismFlag = string.Empty;
					string antibioticName = string.Empty;
					DictionaryCodeLookup(drugResultString, ref theDictionaryEntry, ref theDictionaryEntry, ref additionalInfo, ref n, sourceField, ref institutionCode, ref locationType, ref nhsnLocationCode, ref nhsnLocationSave, ref organismFlag, ref antibioticName, trackNewCodes);
					break;
				}
			}
			return 0;
		}
 #endregion
	/// <summary>
	/// Executes the CalculateStartEndAge procedure.
	/// </summary>
 #region "CalculateStartEndAge"

 private static void CalculateStartEndAge(TorroTec.Criteria[] theCriteria,
 TorroTec.Type_ImportExportFields[] theBacLinkFields, ref float theStartAge, ref float theEndAge)
		{
			int a, theAgeValue;
			bool ifFound = false;

			// Both loops start at index 1 and run to UBound, so index 0 of theCriteria is never
			// read.
			int loopTo = (int)Information.UBound(theCriteria, 1);
			for (a = 1; a <= loopTo; a++)
			{
				// A field number of -1 marks a criterion with no field; indexing theBacLinkFields
				// with it would throw.
				if (theCriteria[a].VariableFieldNumber != -1)
				{
					if (Operators.ConditionalCompareObjectEqual(theBacLinkFields[theCriteria[a].VariableFieldNumber].ExportField.dbName, TorroTec.CommonFields.Origin.Age, false))
					{
						// Val reads only the leading number, so "6m" gives 6, and Convert.ToInt32
						// rounds any fraction, so "1.5" gives 2.
						theAgeValue = Convert.ToInt32(Conversion.Val(theCriteria[a].StartAge));
						// A suffix "m", "d" or "w" converts to years, e.g. "6m" gives 0.5 and
						// "14d" about 0.038; with no suffix the value is taken as years.
						switch (Strings.LCase(Strings.Right(theCriteria[a].StartAge, 1)) ?? "")
						{
							case "m":
							{
								theStartAge = theAgeValue / 12f;
								break;
							}
							case "d":
							{
								theStartAge = theAgeValue / 365f;
								break;
							}
							case "w":
							{
								theStartAge = theAgeValue / 52f;
								break;
							}
							default:
							{
								theStartAge = theAgeValue;
								break;
							}
						}

						// "18" with no suffix gives 18 years. If no age criterion is found, both
						// ref outputs keep the caller's values.
						theAgeValue = Convert.ToInt32(Conversion.Val(theCriteria[a].EndAge));
						switch (Strings.LCase(Strings.Right(theCriteria[a].EndAge, 1)) ?? "")
						{
							case "m":
							{
								theEndAge = theAgeValue / 12f;
								break;
							}
							case "d":
							{
								theEndAge = theAgeValue / 365f;
								break;
							}
							case "w":
							{
								theEndAge = theAgeValue / 52f;
								break;
							}
							default:
							{
								theEndAge = theAgeValue;
								break;
							}
						}

						ifFound = true;
					}
				}

				// Only the first age criterion counts; later ones are ignored.
				if (ifFound)
				{
					break;
				}
			}
		}
 #endregion
	/// <summary>
	/// Executes the CheckTextAndDateCriteria procedure.
	/// </summary>
 #region "CheckTextAndDateCriteria"

 private static void CheckTextAndDateCriteria(TorroTec.Criteria[] theCriteria, bool theOrCriteria,
 TorroTec.Type_ImportExportFields[] theDataFields, ref bool ifMeetsTextAndDateCriteria,
 float theAgeStartValue, float theAgeEndValue)
		{
			int a, i;
			string fieldValue = string.Empty;
			int theAgeValue;
			float isolateAge;
			bool ifMeetsCriteria;
			var textValueArray = default(string[]);
			bool mfLeadingAsterisk = false;
			bool mfTrailingAsterisk = false;
			bool ifJustChecking;
			// Starting from the incoming flag means the output is unchanged when theCriteria holds
			// nothing past index 0.
			ifMeetsCriteria = ifMeetsTextAndDateCriteria;
			bool exitTheLoop = false;
			int loopTo = (int)Information.UBound(theCriteria, 1);
			for (a = 1; a <= loopTo; a++)
			{
				var criterion = theCriteria[a];
				// The field number indexes theDataFields directly, with no -1 test as in
				// CalculateStartEndAge, so every criterion from index 1 needs a valid field.
				string fieldName = theDataFields[criterion.VariableFieldNumber].ExportField.dbName;
				string fieldType = theDataFields[criterion.VariableFieldNumber].ExportField.dbType;
				// For field types other than TEXT and DATE, fieldValue is the field's current
				// text.
				switch (fieldType ?? "")
				{
					case "TEXT":
					{
						ref var dataField = ref theDataFields[criterion.VariableFieldNumber];
						if (!Globals.DoubleByteSystem)
						{
							// Text is cut to the field's dbLength before matching, using
							// MainModule.LeftDoubleByte when Globals.DoubleByteSystem is set.
							fieldValue = Strings.Left(dataField.ImportField.CurrentCalnevioText, dataField.ExportField.dbLength);
						}
						else
						{
							fieldValue = MainModule.LeftDoubleByte(dataField.ImportField.CurrentCalnevioText, dataField.ExportField.dbLength);
						}

						break;
					}
					case "DATE":
					{
						// A date is reduced to "exists" or empty only so the emptiness test below
						// applies; the range check further down uses the date itself.
						if (theDataFields[criterion.VariableFieldNumber].ImportField.CurrentCalnevioDate == DateTime.MinValue)
						{
							fieldValue = string.Empty;
						}
						else
						{
							fieldValue = "exists";
						}

						break;
					}
					default:
					{
						fieldValue = theDataFields[criterion.VariableFieldNumber].ImportField.CurrentCalnevioText;
						break;
					}
				}

				if (string.IsNullOrEmpty(fieldValue))
				{
					// An empty value never matches, so an exclude criterion on an empty field does
					// not fail the isolate.
					ifJustChecking = false;
				}
				else
				{
					switch (fieldType ?? "")
					{
						case "TEXT":
						{
							// The age field is compared with the bounds passed in, not with the
							// criterion's own text: "2w" gives 2/52, about 0.038 years, and both
							// bounds are inclusive.
							if (Operators.ConditionalCompareObjectEqual(fieldName, TorroTec.CommonFields.Origin.Age, false))
							{
								theAgeValue = Convert.ToInt32(Conversion.Val(fieldValue));
								switch (Strings.LCase(Strings.Right(fieldValue, 1)) ?? "")
								{
									case "m":
									{
										isolateAge = theAgeValue / 12f;
										break;
									}
									case "d":
									{
										isolateAge = theAgeValue / 365f;
										break;
									}
									case "w":
									{
										isolateAge = theAgeValue / 52f;
										break;
									}

									default:
									{
										isolateAge = theAgeValue;
										break;
									}
								}

								if (isolateAge >= theAgeStartValue && isolateAge <= theAgeEndValue)
								{
									ifJustChecking = true;
								}
								else
								{
									ifJustChecking = false;
								}
							}

							else if (Strings.InStr(criterion.TextValues, "*") == 0)
							{
								// Wrapping the value in tabs matches only a whole item,
								// case-insensitively, in the tab-separated list; the loop below
								// skips the first and last pieces, which fits a list framed by
								// tabs.
								if (Strings.InStr(Strings.UCase(criterion.TextValues), "\t" + Strings.UCase(fieldValue) + "\t", Microsoft.VisualBasic.CompareMethod.Binary) != 0)
								{
									ifJustChecking = true;
								}
								else
								{
									ifJustChecking = false;
								}
							}

							else
							{
								// "\tAB*\t*XY\t" splits into "", "AB*", "*XY", ""; the loop bound
								// UBound - 1 leaves out the empty outer pieces.
								textValueArray = Strings.Split(criterion.TextValues, "\t");
								ifJustChecking = false;
								int loopTo1 = Information.UBound(textValueArray) - 1;
								for (i = 1; i <= loopTo1; i++)
								{
									if (!string.IsNullOrEmpty(textValueArray[i]))
									{
										// there is really a string of at least "X" length. (could be "X " or " " but not "")
										if (Strings.InStr(textValueArray[i], "*") != 1 && Strings.InStr(textValueArray[i], "*") != Strings.Len(textValueArray[i]))
										{
											// No leading or trailing asterisk: the whole value must match the item, where
											// only * is a wildcard ("ST*TION" matches "STATION").
											if (LikeOperator.LikeString(Strings.UCase(fieldValue), Strings.UCase(textValueArray[i]).Replace("[", "[[]").Replace("?", "[?]").Replace("#", "[#]"), CompareMethod.Binary))
											{
												// YES, this one is true
												ifJustChecking = true;
												// The first matching item settles the criterion and
												// ends the search.
												break;
											}
										}
										else if (Strings.Left(textValueArray[i], 1) == "*")
										{
											// Here the item starts with "*", so the trailing
											// asterisk alone decides between "contains" ("*OUT*")
											// and "ends with" ("*OUT").
											mfLeadingAsterisk = true;
											mfTrailingAsterisk = Strings.Right(textValueArray[i], 1) == "*";

											string textValueStringToMatch;
											if (mfLeadingAsterisk)
											{
												if (mfTrailingAsterisk)
												{
													// Math.Max keeps the length at zero for "*" on its
													// own; InStr with an empty search string returns 1,
													// so "*" matches any non-empty value.
													textValueStringToMatch = Strings.Mid(textValueArray[i], 2, Math.Max(Strings.Len(textValueArray[i]) - 2, 0));
													if (Strings.InStr(Strings.UCase(fieldValue), Strings.UCase(textValueStringToMatch)) != 0)
													{
														// YES, this one is true
														ifJustChecking = true;
														break;
													}
												}
												else
												{
													// RIGHT compare
													textValueStringToMatch = Strings.Mid(textValueArray[i], 2);
													// "*ICU" matches any value ending in "ICU", ignoring
													// case.
													if (StringComparer.InvariantCultureIgnoreCase.Equals(Strings.Right(fieldValue, Strings.Len(textValueStringToMatch)), textValueStringToMatch))
													{
														// YES, this one is true
														ifJustChecking = true;
														break;
													}
												}
											}
										}
										else
										{
											// LEFT compare
											string textValueStringToMatch = Strings.Left(textValueArray[i], Strings.Len(textValueArray[i]) - 1);
											// "WARD*" matches any value starting with "WARD"; Left
											// on a shorter value returns it whole, which then
											// fails the compare.
											if (StringComparer.InvariantCultureIgnoreCase.Equals(Strings.Left(fieldValue, Strings.Len(textValueStringToMatch)), textValueStringToMatch))
											{
												// YES, this one is true
												ifJustChecking = true;
												break;
											}
										}
									}
								}
							}

							break;
						}
						case "DATE":
						{
							// Dates match only inside StartDate to EndDate inclusive;
							// DateTime.MinValue stands for no date.
							if (theDataFields[criterion.VariableFieldNumber].ImportField.CurrentCalnevioDate == DateTime.MinValue)
							{
								ifJustChecking = false;
							}
							else if (theDataFields[criterion.VariableFieldNumber].ImportField.CurrentCalnevioDate >= criterion.StartDate && theDataFields[criterion.VariableFieldNumber].ImportField.CurrentCalnevioDate <= criterion.EndDate)
							{
								ifJustChecking = true;
							}
							else
							{
								ifJustChecking = false;
							}

							break;
						}

						default:
						{
							// Other field types use the same whole-item list match as plain text,
							// with no wildcards.
							if (Strings.InStr(Strings.UCase(criterion.TextValues), "\t" + Strings.UCase(fieldValue) + "\t", Microsoft.VisualBasic.CompareMethod.Binary) != 0)
							{
								ifJustChecking = true;
							}
							else
							{
								ifJustChecking = false;
							}

							break;
						}
					}
				}

				// AND mode: a match on an exclude criterion or a miss on an include criterion
				// fails the isolate and stops the loop at once.
				if (theOrCriteria == false)
				{
					if (ifJustChecking)
					{
						if (criterion.ExcludeIsolate)
						{
							ifMeetsCriteria = false;
						}
					}
					else if (criterion.ExcludeIsolate == false)
					{
						ifMeetsCriteria = false;
					}

					if (ifMeetsCriteria == false)
					{
						exitTheLoop = true;
					}
				}
				else
				{
					// OR mode: each criterion sets the flag from its own outcome and the first
					// pass stops the loop, so if none passes the result is false.
					if (ifJustChecking)
					{
						if (criterion.ExcludeIsolate)
						{
							ifMeetsCriteria = false;
						}
						else
						{
							ifMeetsCriteria = true;
						}
					}
					else if (criterion.ExcludeIsolate == false)
					{
						ifMeetsCriteria = false;
					}
					else
					{
						ifMeetsCriteria = true;
					}

					if (ifMeetsCriteria)
					{
						exitTheLoop = true;
					}
				}

				if (exitTheLoop)
				{
					break;
				}
			}
			// Written back only once the loop ends, so callers see just the final outcome.
			ifMeetsTextAndDateCriteria = ifMeetsCriteria;
		}
 #endregion
	/// <summary>
	/// Executes the DefineDateFormat procedure.
	/// </summary>
 #region "DefineDateFormat"

 public static void DefineDateFormat(string TheDateFormat, ref TorroTec.Type_ImportDate TheDateType, bool TheRecentYears)
		{
			// Resets the structure so nothing from a previous format carries over into this one.
			TheDateType.Initialize();
			// An empty format or "TODAY" counts as valid with no delimiter or positions set.
			if (string.IsNullOrEmpty(TheDateFormat))
			{
				// Default Calnevio
				TheDateType.ValidFormat = true;
				return;
			}

			TheDateType.DateFormat = TheDateFormat;
			if (Strings.UCase(TheDateFormat) == "TODAY")
			{
				// Default Calnevio
				TheDateType.ValidFormat = true;
				return;
			}


			TheDateType.DateFormat = TheDateFormat;
			var dateFormat = Strings.Trim(Strings.UCase(TheDateType.DateFormat));
			TheDateType.RecentYears = TheRecentYears;
			// InStr is 1-based and returns 0 when the character is absent, so a sum of 0 means no
			// delimiter at all.
			int slashPosition = Strings.InStr(dateFormat, "/");
			int hyphenPosition = Strings.InStr(dateFormat, "-");
			int dotPosition = Strings.InStr(dateFormat, ".");
			int spacePosition = Strings.InStr(dateFormat, " ");
			// Determine the delimiter used in the date & set a pointer to where it is in the year
			if (slashPosition + hyphenPosition + dotPosition + spacePosition == 0)
			{
				// no date delimiter
				TheDateType.DateDelimiter = string.Empty;
				// With no delimiter the positions are character offsets: "YYYYMMDD" gives year 1,
				// month 5, day 7 and HasCentury true; with a delimiter they are slot numbers 1 to
				// 3 instead.
				TheDateType.DayPosition = Strings.InStr(dateFormat, "D");
				TheDateType.MonthPosition = Strings.InStr(dateFormat, "M");
				TheDateType.YearPosition = Strings.InStr(dateFormat, "Y");
				if (TheDateType.YearPosition > 0)
				{
					TheDateType.HasCentury = Strings.Mid(dateFormat, TheDateType.YearPosition, 4) == "YYYY";
				}
			}
			else
			{
				// There is a delimiter:  Determine how many "slots" are possible in the partial dateFormat.
				// Example:  "dd-yy" has 2 slots, while "mm/dd/yy has 3 slots
				if (spacePosition != 0)
				{
					// Later checks overwrite earlier ones, so "/" beats "-", then ".", then space:
					// "DD.MM/YYYY" uses "/".
					TheDateType.DateDelimiter = " ";
				}

				if (dotPosition != 0)
				{
					TheDateType.DateDelimiter = ".";
				}

				if (hyphenPosition != 0)
				{
					TheDateType.DateDelimiter = "-";
				}

				if (slashPosition != 0)
				{
					TheDateType.DateDelimiter = "/";
				}

				// date1stPart is the first delimiter's position; date2ndPart is the second one's,
				// or one past the end when there are only two slots.
				int date1stPart = Strings.InStr(dateFormat, TheDateType.DateDelimiter);
				int date2ndPart = Strings.InStr(date1stPart + 1, dateFormat, TheDateType.DateDelimiter);
				if (date2ndPart == 0)
				{
					date2ndPart = Strings.Len(dateFormat) + 1;
				}

				// "MM/DD/YY" gives delimiters at 3 and 6, so D at 4 is slot 2, M at 1 is slot 1
				// and Y at 7 is slot 3; a letter that is absent gets no slot.
				int dayPointer = Strings.InStr(dateFormat, "D");
				if (dayPointer >= 1 && dayPointer <= date1stPart)
				{
					TheDateType.DayPosition = 1;
				}
				else if (date1stPart + 1 <= dayPointer && dayPointer <= date2ndPart - 1)
				{
					TheDateType.DayPosition = 2;
				}
				else if (dayPointer > date2ndPart)
				{
					TheDateType.DayPosition = 3;
				}

				int monthPointer = Strings.InStr(dateFormat, "M");
				if (monthPointer >= 1 && monthPointer <= date1stPart)
				{
					TheDateType.MonthPosition = 1;
				}
				else if (date1stPart + 1 <= monthPointer && monthPointer <= date2ndPart - 1)
				{
					TheDateType.MonthPosition = 2;
				}
				else if (monthPointer > date2ndPart)
				{
					TheDateType.MonthPosition = 3;
				}

				int yearPointer = Strings.InStr(dateFormat, "Y");
				if (yearPointer >= 1 && yearPointer <= date1stPart)
				{
					TheDateType.YearPosition = 1;
				}
				else if (date1stPart + 1 <= yearPointer && yearPointer <= date2ndPart - 1)
				{
					TheDateType.YearPosition = 2;
				}
				else if (yearPointer > date2ndPart)
				{
					TheDateType.YearPosition = 3;
				}
			}
			// Day, month and year; month and year; or year alone are valid. Any other mix, such as
			// a day with no year, is invalid.
			if (TheDateType.DayPosition > 0 && (TheDateType.MonthPosition > 0 && TheDateType.YearPosition > 0))
			{
				TheDateType.ValidFormat = true;
				return;
			}

			if (TheDateType.DayPosition == 0 && (TheDateType.MonthPosition > 0 && TheDateType.YearPosition > 0))
			{
				// Month/Year or Year/Month format specified
				TheDateType.ValidFormat = true;
				return;
			}

			if (TheDateType.DayPosition == 0 && TheDateType.MonthPosition == 0 && TheDateType.YearPosition > 0)
			{
				// Year Only format specified
				TheDateType.ValidFormat = true;
				return;
			}

			TheDateType.ValidFormat = false;
		}
 #endregion
	/// <summary>
	/// Executes the CheckDateText procedure.
	/// </summary>
 #region "CheckDateText"

 public static void CheckDateText(ref System.Windows.Forms.TextBox TheTextBox)
		{
			// A blank box is left alone; an invalid date shows a message, clears the box and puts
			// focus back on it; a valid one is rewritten in g_DefaultDateFormatText.
			try
			{
				if (!string.IsNullOrEmpty(Strings.Trim(TheTextBox.Text)))
				{
					if (Information.IsDate(TheTextBox.Text) == false)
					{
						Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.YouHaveNotEnteredAValidDate + "\r\n" + TorroTec.TorroTec_Resources.Resources.PleaseReEnter, MsgBoxStyle.OkOnly);
						TheTextBox.Text = string.Empty;
						TheTextBox.Focus();
					}
					else
					{
						TheTextBox.Text = Conversions.ToDate(TheTextBox.Text).ToString(TorroTec.DateFormatStrings.g_DefaultDateFormatText);
					}
				}
			}
			catch
			{
				bool mfRedisplayForm = false;
				// Any exception goes to MainModule.SystemErrorHandler with the Err number and
				// description, the method name and ModuleName.
				MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "CheckDateText", ModuleName, false, ref mfRedisplayForm);
			}
		}
	}
 #endregion
}
