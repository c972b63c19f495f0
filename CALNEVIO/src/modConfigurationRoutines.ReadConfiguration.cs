/*
 * Reads the laboratory configuration text file line by line into the shared Globals state, then
 * derives and defaults everything the rest of the program expects to find there. Each line is
 * routed first by the current bracketed section header and then, for key = value lines, by the key
 * name. Any line that no key claims falls to a per-section handler for antibiotics, panels,
 * profiles, data fields, locations, cluster fields, privacy and code list settings. Code list
 * lines are copied to a temporary file, which ReadValidCodes reads back once the input is closed.
 * After parsing, raw panel and profile values become display positions, expert rules are loaded,
 * fields and locations are normalized, and breakpoint update dialogs may be shown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using System.Data;
using System.Windows.Forms;

namespace CALNEVIO
{
	internal static partial class modConfigurationRoutines
	{
		
		/// <summary>
		/// Returns false when the configuration file is missing or when any step throws; in the
		/// throwing case Globals can be left partly filled. It returns true in every other case,
		/// including a file whose first line is not the expected header. modifyLab skips copying
		/// panels from parent groups and is passed on to the breakpoint dialogs.
		/// _LoadBreakpointsFromFile (the dialogs themselves re-read the file with it) skips those dialogs entirely, as batch mode also does.
		/// </summary>
		public static bool ReadConfigurationFile(bool modifyLab = false, bool _LoadBreakpointsFromFile = false)
		{
			
			// Runs before the file is checked for existence, so it takes effect even when the
			// method then returns false at the missing-file check.
			ResetKnownCodes();
			
			try
			{
				// Every list built below is 1-based with index 0 left unused, so each count also
				// serves as the highest used index of its array.
				int curPos = 0;
				int fieldCount = 0;
				int x = 0;
				int panelIndex = 0;
				int profileIndex = 0;
				int profileCount = 0;
				int drugCount = 0;
				int locationCount = 0;
				int institutionCount = 0;
				int departmentCount = 0;
				int specialBreakpointCount = 0;
				int sourcePanel = 0;
				
				// Working panel table: the row is the organism group index 1 to 20 (row 0 unused)
				// and the column is the lab drug number. It starts with one column and gains one
				// per antibiotic line. It holds the raw file values (0 for none, -1 for X,
				// otherwise the number written) until the end of the method turns them into
				// display positions in s_drugPanels.
				int[,] panels = new int[21, 1];
				// Counts, per profile index 0 to 30, how many listed drugs were actually matched
				// to a lab drug; it is resized to 31 entries on each antibiotic line.
				int[] numProfileDrugs = Array.Empty<int>();
				// Holds the validated upper-case drug code of each lab drug at the same index as
				// s_labDrugs; profiles and species-specific breakpoints are matched against it by
				// exact string comparison.
				string[] labDrugNames = Array.Empty<string>();
				
				InitializeLaboratory(false);
				
				// These two flags start true so that a file without the matching keys keeps them
				// on. When the keys are present, any value other than YES or TRUE turns them off.
				Globals.s_clinicalReportFormat.ConditionalAntibioticReporting = true;
				Globals.s_clinicalReportFormat.PrintClinicalMessage = true;
				
				// Shared split buffer, sized so that 1-based indexes up to MaximumSplitFieldCount
				// exist. Several branches resize or replace it, so its length is not stable from
				// one line to the next; each branch uses only the indexes it has just filled.
				string[] tempArray = new string[TorroTec.CommonFields.MaximumSplitFieldCount + 1];
				
				// Length 1 leaves index 0 unused. Each disabled rule grows both arrays by one,
				// which keeps the source and the description paired at the same index.
				Globals.s_disabledPredefinedExpertRulesSource = new string[1];
				Globals.s_disabledPredefinedExpertRulesDescriptionShort = new string[1];
				
				// Set only by BEGIN REPORT; when it stays false, DefineDefaultClinicalReportFormat
				// is applied after parsing.
				bool ifConfigLocationDefined = false;
				bool ifLineHandled = false;
				// Set by INCLUDE FOOTER; when it stays false, the footer is switched on after
				// parsing.
				bool ifDoingStandardReportHeadingFooter = false;
				// Reassigned on every data field line, so after parsing it reflects only whether
				// the last such line had a seventh column.
				bool ifIsolateListingDefined = false;
				// Set by the first HEADING TEXT key; when it stays false, a default four-line
				// heading carrying the laboratory name replaces any heading arrays.
				bool ifNotUsingExistingReportTitle = false;
				bool ifDoingOptions;
				bool ifDrugsAvailable;
				
				string workString = string.Empty;
				string keyName = string.Empty;
				string keyQualifier = string.Empty;
				string workString1 = string.Empty;
				
				string currentSection = string.Empty;
				
				// In these list sections a line containing '=' is not split into key and value. An
				// entry whose text contains '=' therefore still reaches its section handler
				// instead of being tested against the key table.
				HashSet<string> sectionsToIgnore = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase) { "[WARDS]", "[INSTITUTIONS]", "[SERVICES]", "[DEPARTMENTS]" };
				
				bool ifTestingAvailability = false;
				// ifTestingAvailability is only a ref argument here and is reused later as a
				// general flag. A missing file ends the method with false.
				if (!modDatabaseTools.FileExists(Globals.s_applicationConfigPath, Globals.Laboratory.ConfigurationFile, true, ref ifTestingAvailability))
					return false;
				
				// The folder and the file name are joined by plain concatenation, so
				// s_applicationConfigPath must already end with a path separator.
				using (System.IO.StreamReader inputFile = new System.IO.StreamReader(Globals.s_applicationConfigPath + Globals.Laboratory.ConfigurationFile))
				{
					
					if (!inputFile.EndOfStream)
					{
						workString = inputFile.ReadLine();
						
						// The first line must be the header, compared case-insensitively.
						// Otherwise no further line is read, yet all the defaults and
						// post-processing after the using block still run.
						if (TorroTec.String_Ext.NullSafeUpperInvariant(workString) == "[CALNEVIO CONFIGURATION FILE]")
						{
							// The writer overwrites the session's temporary valid-entries file on
							// each read. It receives the code list lines and is closed at the end
							// of this block, before ReadValidCodes reads the same file near the
							// end of the method.
							using (System.IO.StreamWriter outputFile = new System.IO.StreamWriter(Globals.TemporaryFilesPath + Globals.TempFileValidEntriesSession))
							{
								// Properties cannot be passed by ref, so the country code and name
								// are copied to locals, passed to
								// GetCountryAndLabCodesFromConfigFileName and written back; its
								// return value becomes the laboratory code.
								string @ref = Globals.Laboratory.CountryCode;
								string ref2 = Globals.Laboratory.CountryName;
								Globals.Laboratory.LaboratoryCode = GetCountryAndLabCodesFromConfigFileName("WINDOWS", ref @ref, ref ref2);
								Globals.Laboratory.CountryCode = @ref;
								Globals.Laboratory.CountryName = ref2;
								while (!inputFile.EndOfStream)
								{
									workString = inputFile.ReadLine();
									
									// Whitespace-only lines skip all parsing and go to the else
									// branch at the bottom, where only the code list section keeps
									// them.
									if (!string.IsNullOrWhiteSpace(workString))
									{
										workString = workString.Trim();
										
										// A header that starts with '[CODE LIST:' or '[ERROR
										// CHECKING:' is copied verbatim to the temporary file so
										// that its reader sees which list follows. It is then
										// rewritten to the generic '[CODE LIST]' so the switch
										// below selects the code list section. InStr returns 1
										// only when the text is at the very start of the line.
										if (Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(workString), "[CODE LIST:", CompareMethod.Binary) == 1 || Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(workString), "[ERROR CHECKING:", CompareMethod.Binary) == 1)
										{
											outputFile.WriteLine(workString);
											workString = "[CODE LIST]";
										}
										
										// A recognized header only changes the current section;
										// continue skips every other step for that line.
										switch (TorroTec.String_Ext.NullSafeUpperInvariant(workString) ?? "")
										{
											case "[NHSN]":
											case "[WARDS]":
											case "[SERVICES]":
											case "[HARDWARE]":
											case "[CODE LIST]":
											case "[LABORATORY]":
											case "[DATA FIELDS]":
											case "[ANTIBIOTICS]":
											case "[DEPARTMENTS]":
											case "[INSTITUTIONS]":
											case "[ANTIBIOTIC PANELS]":
											case "[CODE LIST SETTINGS]":
											case "[ANTIBIOTIC PROFILES]":
											case "[ENCRYPTION SETTINGS]":
											case "[CLINICAL REPORT FORMAT]":
											case "[CALNEVIO CONFIGURATION FILE]":
											case "[ADDITIONAL CLUSTER FIELDS]":
											case "[ANTIBIOTIC SPECIES-SPECIFIC BREAKPOINTS]":
												currentSection = TorroTec.String_Ext.NullSafeUpperInvariant(workString.Trim());
												continue;
										}
										
										// Any other bracketed line also becomes the current
										// section. No section handler matches such names, so their
										// lines are kept only when a key in the table below claims
										// them.
										if (Strings.Left(workString, 1) == "[")
										{
											currentSection = TorroTec.String_Ext.NullSafeUpperInvariant(workString.Trim());
										}
										
										// Strings.InStr is 1-based and returns 0 when there is no
										// '='. Such lines skip key parsing and reach the section
										// handler with an empty keyName and workString1, which is
										// how plain comma-separated list lines are read.
										int equalsPos = Strings.InStr(workString, "=");
										ifLineHandled = false;
										keyName = string.Empty;
										workString1 = string.Empty;
										
										if (equalsPos != 0 && !sectionsToIgnore.Contains(currentSection))
										{
											curPos = 0;
											// ParseDelimitedLine fills tempArray from index 1;
											// only element 1, the key, is used, because the value
											// is cut from the raw line below so that any further
											// '=' in it survives.
											TorroTec.Misc.ParseDelimitedLine(workString, "=", true, ref curPos, ref tempArray, 0, true);
											
											keyName = tempArray[1];
											if (!string.IsNullOrEmpty(keyName))
											{
												// The search for '=' starts at the key's length. For
												// example, with 'GLASS=True' the key length is 5,
												// the '=' is found at 6, and Mid from 7 gives
												// 'True'.
												int pos = Strings.InStr(Strings.Len(keyName), workString, "=");
												workString1 = Strings.Mid(workString, pos + 1).Trim();
												
												// Only in these two sections is a key such as
												// 'Heading text (Center, Arial, 14, Bold)' split:
												// the text inside the parentheses becomes
												// keyQualifier and the text before '(' becomes
												// keyName. keyQualifier is not cleared per line, so
												// it keeps its last value until another qualified
												// key replaces it.
												switch (currentSection ?? "")
												{
													case "[CLINICAL REPORT FORMAT]":
													case "[EXPERT RULES:  ALERTS]":
														int openPos = Strings.InStr(keyName, "(");
														int closePos = Strings.InStr(keyName, ")");
														if (openPos > 0 && closePos > openPos)
														{
															keyQualifier = Strings.Mid(keyName, openPos + 1, closePos - openPos - 1).Trim();
															keyName = Strings.Left(keyName, openPos - 1).Trim();
														}
														break;
												}
												
												// Assume the key is known; the default branch clears
												// this flag so that the line continues to the
												// section handler. Because this table is consulted
												// in every section outside sectionsToIgnore, a key
												// such as GLASS is accepted in whichever section it
												// appears.
												ifLineHandled = true;
												
												switch (TorroTec.String_Ext.NullSafeUpperInvariant(keyName) ?? "")
												{
													case "CONFIGURATION VERSION":
														// Stored lower-cased.
														Globals.Laboratory.ConfigFileVersion = TorroTec.String_Ext.NullSafeLowerInvariant(workString1);
														break;
													case "SUPPLEMENTAL DATA FIELD LIST":
														Globals.Laboratory.SupplementalDataFieldList = workString1.Trim();
														break;
													// These keys are recognized but store nothing;
													// listing them keeps them out of the section
													// handlers.
													case "ANTIBIOTIC CODE LIST VERSION":
													case "MESSAGE LANGUAGE":
													case "SPECIMEN LANGUAGE":
													case "ANTIBIOTIC LANGUAGE":
														break;
													case "LABORATORY NAME":
														Globals.Laboratory.LaboratoryName = workString1;
														// The flag is set only for a USA country code, which
														// was derived from the file name above, and only
														// when the laboratory name contains NARMS in any
														// letter case.
														if (Globals.Laboratory.CountryCode == "USA")
														{
															Globals.s_narmsLab = Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(Globals.Laboratory.LaboratoryName), "NARMS", CompareMethod.Binary) > 0;
														}
														else
														{
															Globals.s_narmsLab = false;
														}
														break;
													case "LABORATORY TYPE":
														// The singular key turns on all four laboratory
														// types when the value mentions ANIMAL, and
														// otherwise sets only HumanLab. It never clears a
														// flag that is already set.
														if (TorroTec.String_Ext.NullSafeUpperInvariant(workString1).Contains("ANIMAL"))
														{
															Globals.Laboratory.HumanLab = true;
															Globals.Laboratory.AnimalLab = true;
															Globals.Laboratory.FoodLab = true;
															Globals.Laboratory.EnvironmentalLab = true;
														}
														else
														{
															Globals.Laboratory.HumanLab = true;
														}
														break;
													case "LABORATORY TYPES":
														// Each type is on when its word appears anywhere in
														// the value, for example 'Human, Food' sets HumanLab
														// and FoodLab. A value naming none of the four falls
														// back to a human laboratory.
														Globals.Laboratory.HumanLab = TorroTec.String_Ext.NullSafeUpperInvariant(workString1).Contains("HUMAN");
														Globals.Laboratory.AnimalLab = TorroTec.String_Ext.NullSafeUpperInvariant(workString1).Contains("ANIMAL");
														Globals.Laboratory.FoodLab = TorroTec.String_Ext.NullSafeUpperInvariant(workString1).Contains("FOOD");
														Globals.Laboratory.EnvironmentalLab = TorroTec.String_Ext.NullSafeUpperInvariant(workString1).Contains("ENVIRONMENT");
														if (!(Globals.Laboratory.HumanLab || Globals.Laboratory.AnimalLab || Globals.Laboratory.FoodLab || Globals.Laboratory.EnvironmentalLab))
														{
															Globals.Laboratory.HumanLab = true;
														}
														break;
													case "GLASS":
														// bool.Parse accepts only true or false in any
														// letter case. Any other text throws, and the catch
														// at the end then makes the whole read return false;
														// the same applies to every bool.Parse, int.Parse
														// and ParseExact below.
														Globals.Laboratory.GlassMode = bool.Parse(workString1);
														break;
													case "EGASP":
														Globals.Laboratory.EGASP_Mode = bool.Parse(workString1);
														break;
													case "DEFAULT BREAKPOINTS":
														Globals.Laboratory.BreakpointReference = workString1;
														// Only these two exact spellings are rewritten; any
														// other value is stored as written, with its
														// original case.
														if (Globals.Laboratory.BreakpointReference == "NCCLS")
														{
															Globals.Laboratory.BreakpointReference = "CLSI";
														}
														else if (Globals.Laboratory.BreakpointReference == "EUCST")
														{
															Globals.Laboratory.BreakpointReference = "EUCAST";
														}
														break;
													case "DEFAULT TEST METHOD":
														// DISK DIFFUSION gives 0, MIC gives 1 and ETEST
														// gives 2; any other value also gives 0.
														switch (TorroTec.String_Ext.NullSafeUpperInvariant(workString1) ?? "")
														{
															case "DISK DIFFUSION":
																Globals.Laboratory.DefaultTestMethod = 0;
																break;
															case "MIC":
																Globals.Laboratory.DefaultTestMethod = 1;
																break;
															case "ETEST":
																Globals.Laboratory.DefaultTestMethod = 2;
																break;
															default:
																Globals.Laboratory.DefaultTestMethod = 0;
																break;
														}
														break;
													case "CALIPER":
														// True only for the exact word YES in any letter
														// case; TRUE or 1 leave the caliper off.
														Globals.Laboratory.Caliper = "YES" == TorroTec.String_Ext.NullSafeUpperInvariant(workString1);
														break;
													case "CALIPER PORT":
														// Only COM followed by a single digit is kept,
														// upper-cased; for example com3 becomes COM3, while
														// COM10 or an empty value becomes NONE.
														var comPortRegex = new System.Text.RegularExpressions.Regex("^COM\\d$", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
														if (comPortRegex.IsMatch(workString1))
														{
															Globals.Laboratory.CaliperPort = TorroTec.String_Ext.NullSafeUpperInvariant(workString1);
														}
														else
														{
															Globals.Laboratory.CaliperPort = "NONE";
														}
														break;
													case "NUMBER OF REPORTS PER PAGE":
														// Conversion.Val reads the leading number and gives
														// 0 for text, so an absent, zero or non-numeric
														// value results in 2 reports per page.
														Globals.s_clinicalReportFormat.NumberOfReportsPerPage = Convert.ToInt32(Conversion.Val(workString1));
														if (Globals.s_clinicalReportFormat.NumberOfReportsPerPage == 0)
														{
															Globals.s_clinicalReportFormat.NumberOfReportsPerPage = 2;
														}
														break;
													case "BEGIN REPORT":
														ifConfigLocationDefined = true;
														if (Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(workString1), "LINE", CompareMethod.Binary) > 0)
														{
															Globals.s_clinicalReportFormat.BeginReport = Convert.ToInt32(Conversion.Val(Strings.Mid(workString1, Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(workString1), "LINE", CompareMethod.Binary) + 4).Trim()));
														}
														if (Globals.s_clinicalReportFormat.BeginReport == 0)
														{
															Globals.s_clinicalReportFormat.BeginReport = 2;
														}
														break;
													case "LOGO FILE":
														Globals.s_clinicalReportFormat.LogoFile = workString1.Trim();
														break;
													case "HEADING TEXT":
														ifNotUsingExistingReportTitle = true;
														// Each heading line grows the text, font and
														// alignment arrays by one (UBound + 2 is the new
														// length), so the new entry sits at the new upper
														// bound and all three stay aligned by index.
														Array.Resize(ref Globals.s_clinicalReportFormat.ReportHeading, Information.UBound(Globals.s_clinicalReportFormat.ReportHeading, 1) + 1 + 1);
														Array.Resize(ref Globals.s_clinicalReportFormat.ReportHeadingFont, Information.UBound(Globals.s_clinicalReportFormat.ReportHeadingFont, 1) + 1 + 1);
														Array.Resize(ref Globals.s_clinicalReportFormat.ReportHeadingAlignment, Information.UBound(Globals.s_clinicalReportFormat.ReportHeadingAlignment, 1) + 1 + 1);
														// Unquote is applied to the heading text before it
														// is stored.
														workString1 = TorroTec.String_Ext.Unquote(workString1);
														curPos = 0;
														// The qualifier is read as alignment, font name,
														// size and style in elements 1 to 4. Resizing to 5
														// guarantees that those indexes exist even when the
														// qualifier has fewer parts; missing parts are left
														// null.
														TorroTec.Misc.ParseDelimitedLine(keyQualifier, ",", true, ref curPos, ref tempArray, 0, true);
														Array.Resize(ref tempArray, 5);
														
														int headingIndex = Information.UBound(Globals.s_clinicalReportFormat.ReportHeading, 1);
														// A value equal to BlankLine is stored as an empty
														// heading line.
														if ((workString1 ?? "") == BlankLine)
														{
															Globals.s_clinicalReportFormat.ReportHeading[headingIndex] = string.Empty;
														}
														else
														{
															Globals.s_clinicalReportFormat.ReportHeading[headingIndex] = workString1;
														}
														
														Globals.s_clinicalReportFormat.ReportHeadingFont[headingIndex].TheFontName = tempArray[2];
														Globals.s_clinicalReportFormat.ReportHeadingFont[headingIndex].TheFontSize = Convert.ToSingle(Conversion.Val(tempArray[3]));
														// The style part is searched for BOLD, ITALICS and
														// UNDERLINE independently, so 'Bold Italics' sets
														// both.
														Globals.s_clinicalReportFormat.ReportHeadingFont[headingIndex].TheFontBold = Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[4]), "BOLD", CompareMethod.Binary) > 0;
														Globals.s_clinicalReportFormat.ReportHeadingFont[headingIndex].TheFontItalic = Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[4]), "ITALICS", CompareMethod.Binary) > 0;
														Globals.s_clinicalReportFormat.ReportHeadingFont[headingIndex].TheFontUnderline = Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[4]), "UNDERLINE", CompareMethod.Binary) > 0;
														
														// LEFT gives 0, CENTER 1 and RIGHT 2, and a missing
														// alignment also gives 1. Any other word leaves the
														// 0 that the resize put in place.
														switch (TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[1]) ?? "")
														{
															case "LEFT":
																Globals.s_clinicalReportFormat.ReportHeadingAlignment[headingIndex] = 0;
																break;
															case "RIGHT":
																Globals.s_clinicalReportFormat.ReportHeadingAlignment[headingIndex] = 2;
																break;
															case "CENTER":
																Globals.s_clinicalReportFormat.ReportHeadingAlignment[headingIndex] = 1;
																break;
															case "":
																Globals.s_clinicalReportFormat.ReportHeadingAlignment[headingIndex] = 1;
																break;
														}
														break;
													case "INCLUDE FOOTER":
														Globals.s_clinicalReportFormat.ReportFooterInclude = TorroTec.String_Ext.NullSafeUpperInvariant(workString1) == "YES";
														
														ifDoingStandardReportHeadingFooter = true;
														break;
													case "FOOTER TEXT":
														// Handled like HEADING TEXT with two differences: a
														// missing alignment gives 0, and the text is stored
														// without the BlankLine check.
														Array.Resize(ref Globals.s_clinicalReportFormat.ReportFooter, Information.UBound(Globals.s_clinicalReportFormat.ReportFooter, 1) + 1 + 1);
														Array.Resize(ref Globals.s_clinicalReportFormat.ReportFooterFont, Information.UBound(Globals.s_clinicalReportFormat.ReportFooterFont, 1) + 1 + 1);
														Array.Resize(ref Globals.s_clinicalReportFormat.ReportFooterAlignment, Information.UBound(Globals.s_clinicalReportFormat.ReportFooterAlignment, 1) + 1 + 1);
														workString1 = TorroTec.String_Ext.Unquote(workString1);
														curPos = 0;
														TorroTec.Misc.ParseDelimitedLine(keyQualifier, ",", true, ref curPos, ref tempArray, 0, true);
														Array.Resize(ref tempArray, 5);
														int footerIndex = Information.UBound(Globals.s_clinicalReportFormat.ReportFooter, 1);
														Globals.s_clinicalReportFormat.ReportFooter[footerIndex] = workString1;
														Globals.s_clinicalReportFormat.ReportFooterFont[footerIndex].TheFontName = tempArray[2];
														Globals.s_clinicalReportFormat.ReportFooterFont[footerIndex].TheFontSize = Convert.ToSingle(Conversion.Val(tempArray[3]));
														Globals.s_clinicalReportFormat.ReportFooterFont[footerIndex].TheFontBold = Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[4]), "BOLD", CompareMethod.Binary) > 0;
														Globals.s_clinicalReportFormat.ReportFooterFont[footerIndex].TheFontItalic = Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[4]), "ITALICS", CompareMethod.Binary) > 0;
														Globals.s_clinicalReportFormat.ReportFooterFont[footerIndex].TheFontUnderline = Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[4]), "UNDERLINE", CompareMethod.Binary) > 0;
														switch (TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[1]) ?? "")
														{
															case "LEFT":
																Globals.s_clinicalReportFormat.ReportFooterAlignment[footerIndex] = 0;
																break;
															case "RIGHT":
																Globals.s_clinicalReportFormat.ReportFooterAlignment[footerIndex] = 2;
																break;
															case "CENTER":
																Globals.s_clinicalReportFormat.ReportFooterAlignment[footerIndex] = 1;
																break;
															case "":
																Globals.s_clinicalReportFormat.ReportFooterAlignment[footerIndex] = 0;
																break;
														}
														break;
													case "DATA FIELDS FONT":
														curPos = 0;
														// The value, not the qualifier, is split here:
														// element 2 is the font name, 3 the size and 4 the
														// style. Element 1 is not used.
														TorroTec.Misc.ParseDelimitedLine(workString1, ",", true, ref curPos, ref tempArray, 0, true);
														Array.Resize(ref tempArray, 5);
														
														Globals.s_clinicalReportFormat.DataFieldsFont.TheFontName = tempArray[2];
														Globals.s_clinicalReportFormat.DataFieldsFont.TheFontSize = Convert.ToSingle(Conversion.Val(tempArray[3]));
														
														// The style flags change only when a style part is
														// present; otherwise they keep their earlier values.
														if (!string.IsNullOrEmpty(tempArray[4]))
														{
															Globals.s_clinicalReportFormat.DataFieldsFont.TheFontBold = Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[4]), "BOLD", CompareMethod.Binary) > 0;
															Globals.s_clinicalReportFormat.DataFieldsFont.TheFontItalic = Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[4]), "ITALICS", CompareMethod.Binary) > 0;
															Globals.s_clinicalReportFormat.DataFieldsFont.TheFontUnderline = Strings.InStr(TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[4]), "UNDERLINE", CompareMethod.Binary) > 0;
														}
														break;
													case "DATA FIELDS TOP LEFT":
														// The value is a data field name resolved against
														// the fields read so far, so these keys take effect
														// only when they come after the matching [DATA
														// FIELDS] lines. A name that is not found (0) is
														// skipped, and found fields are appended in file
														// order.
														int thisNum = GetFieldNumberFromFieldName(ref Globals.s_labDataFields, workString1);
														
														if (thisNum > 0)
														{
															Array.Resize(ref Globals.s_clinicalReportFormat.DataFieldsClinical1, Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical1, 1) + 1 + 1);
															Globals.s_clinicalReportFormat.DataFieldsClinical1[Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical1, 1)] = thisNum;
														}
														break;
													case "DATA FIELDS TOP RIGHT":
														
														thisNum = GetFieldNumberFromFieldName(ref Globals.s_labDataFields, workString1);
														
														if (thisNum > 0)
														{
															
															Array.Resize(ref Globals.s_clinicalReportFormat.DataFieldsClinical2, Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical2, 1) + 1 + 1);
															Globals.s_clinicalReportFormat.DataFieldsClinical2[Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical2, 1)] = thisNum;
															
														}
														break;
													case "DATA FIELDS RESULTS":
														
														thisNum = GetFieldNumberFromFieldName(ref Globals.s_labDataFields, workString1);
														
														if (thisNum > 0)
														{
															
															Array.Resize(ref Globals.s_clinicalReportFormat.DataFieldsResults, Information.UBound(Globals.s_clinicalReportFormat.DataFieldsResults, 1) + 1 + 1);
															Globals.s_clinicalReportFormat.DataFieldsResults[Information.UBound(Globals.s_clinicalReportFormat.DataFieldsResults, 1)] = thisNum;
															
														}
														break;
													case "MEASUREMENTS AND INTERPRETATIONS":
														// Only YES or TRUE change this setting, and only to
														// true; any other value leaves the earlier setting
														// unchanged.
														switch (TorroTec.String_Ext.NullSafeUpperInvariant(workString1) ?? "")
														{
															case "YES":
															case "TRUE":
																Globals.s_clinicalReportFormat.MeasurementsAndInterpretations = true;
																break;
															default:
																break;
														}
														break;
													case "CONDITIONAL ANTIBIOTIC REPORTING":
														switch (TorroTec.String_Ext.NullSafeUpperInvariant(workString1) ?? "")
														{
															case "YES":
															case "TRUE":
																Globals.s_clinicalReportFormat.ConditionalAntibioticReporting = true;
																break;
															default:
																Globals.s_clinicalReportFormat.ConditionalAntibioticReporting = false;
																break;
														}
														break;
													case "PRINT CLINICAL MESSAGE":
														switch (TorroTec.String_Ext.NullSafeUpperInvariant(workString1) ?? "")
														{
															case "YES":
															case "TRUE":
																Globals.s_clinicalReportFormat.PrintClinicalMessage = true;
																break;
															default:
																Globals.s_clinicalReportFormat.PrintClinicalMessage = false;
																break;
														}
														break;
													
													case "EXPERT RULE DISABLED":
														// Only CALNEVIO and ELRETIA qualifiers, in any
														// letter case, are recorded. The qualifier is stored
														// as written, together with the short rule
														// description taken from the value.
														switch (TorroTec.String_Ext.NullSafeUpperInvariant(keyQualifier) ?? "")
														{
															case "CALNEVIO":
															case "ELRETIA":
																Array.Resize(ref Globals.s_disabledPredefinedExpertRulesSource, Information.UBound(Globals.s_disabledPredefinedExpertRulesSource, 1) + 1 + 1);
																Array.Resize(ref Globals.s_disabledPredefinedExpertRulesDescriptionShort, Information.UBound(Globals.s_disabledPredefinedExpertRulesDescriptionShort, 1) + 1 + 1);
																Globals.s_disabledPredefinedExpertRulesSource[Information.UBound(Globals.s_disabledPredefinedExpertRulesSource, 1)] = keyQualifier;
																Globals.s_disabledPredefinedExpertRulesDescriptionShort[Information.UBound(Globals.s_disabledPredefinedExpertRulesDescriptionShort, 1)] = workString1;
																break;
														}
														break;
													
													case "LEGACY BREAKPOINTS NOTIFICATION YEAR":
														Globals.Laboratory.LegacyBreakpointsNotificationYear = TorroTec.NumericExtensions.ToInvariantInt(workString1);
														break;
													
													case "LEGACY BREAKPOINTS NOTIFICATION REVISION NUMBER":
														Globals.Laboratory.LegacyBreakpointsNotificationRevisionNumber = TorroTec.NumericExtensions.ToInvariantInt(workString1);
														break;
													
													case "LEGACY BREAKPOINTS NOTIFICATION DATE":
														// The date must match MacroDateFormat exactly under
														// the invariant culture.
														Globals.Laboratory.LegacyBreakpointsNotificationDate = System.DateTime.ParseExact(workString1, TorroTec.DateFormatStrings.MacroDateFormat, System.Globalization.CultureInfo.InvariantCulture);
														break;
													
													case "USE DYNAMIC BREAKPOINTS":
														Globals.Laboratory.UseDynamicBreakpoints = bool.Parse(workString1);
														break;
													
													case "DYNAMIC BREAKPOINTS NOTIFICATION YEAR":
														Globals.Laboratory.DynamicBreakpointsNotificationYear = TorroTec.NumericExtensions.ToInvariantInt(workString1);
														break;
													
													case "DYNAMIC BREAKPOINTS NOTIFICATION DATE":
														Globals.Laboratory.DynamicBreakpointsNotificationDate = System.DateTime.ParseExact(workString1, TorroTec.DateFormatStrings.MacroDateFormat, System.Globalization.CultureInfo.InvariantCulture);
														break;
													
													case "DYNAMIC BREAKPOINTS RECOMMENDATION YEAR":
														Globals.Laboratory.DynamicBreakpointsRecommendationYear = TorroTec.NumericExtensions.ToInvariantInt(workString1);
														break;
													
													case "DYNAMIC BREAKPOINTS RECOMMENDATION DATE":
														Globals.Laboratory.DynamicBreakpointsRecommendationDate = System.DateTime.ParseExact(workString1, TorroTec.DateFormatStrings.MacroDateFormat, System.Globalization.CultureInfo.InvariantCulture);
														break;
													
													case "ROUND HALF DILUTIONS":
														// The engine configuration is created on first use
														// by any of these keys, so it exists whenever at
														// least one of them appears; otherwise the defaults
														// after parsing supply it.
														if (ReferenceEquals(Globals.Laboratory.AMR_EngineConfig, null))
															Globals.Laboratory.AMR_EngineConfig = new AMRIE.Library.InterpretationConfiguration();
														Globals.Laboratory.AMR_EngineConfig.RoundHalfDilutions = bool.Parse(workString1);
														break;
													
													case "USE INTRINSIC RESISTANCE RULES":
														if (ReferenceEquals(Globals.Laboratory.AMR_EngineConfig, null))
															Globals.Laboratory.AMR_EngineConfig = new AMRIE.Library.InterpretationConfiguration();
														Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = bool.Parse(workString1);
														break;
													
													case "GUIDELINE YEAR":
														if (ReferenceEquals(Globals.Laboratory.AMR_EngineConfig, null))
															Globals.Laboratory.AMR_EngineConfig = new AMRIE.Library.InterpretationConfiguration();
														Globals.Laboratory.AMR_EngineConfig.GuidelineYear = TorroTec.NumericExtensions.ToInvariantInt(workString1);
														break;
													
													case "BREAKPOINT TYPES":
														if (ReferenceEquals(Globals.Laboratory.AMR_EngineConfig, null))
															Globals.Laboratory.AMR_EngineConfig = new AMRIE.Library.InterpretationConfiguration();
														// The value is a '|' separated list kept in file
														// order, with each item trimmed; for example 'A | B'
														// becomes the list A, B.
														Globals.Laboratory.AMR_EngineConfig.PrioritizedBreakpointTypes = workString1.Split('|').Select(item => item.Trim()).ToList();
														break;
													
													case "SITES OF INFECTION":
														if (ReferenceEquals(Globals.Laboratory.AMR_EngineConfig, null))
															Globals.Laboratory.AMR_EngineConfig = new AMRIE.Library.InterpretationConfiguration();
														Globals.Laboratory.AMR_EngineConfig.PrioritizedSitesOfInfection = workString1.Split('|').Select(item => item.Trim()).ToList();
														break;
													
													case "DISABLED SITES OF INFECTION":
														if (ReferenceEquals(Globals.Laboratory.AMR_EngineConfig, null))
															Globals.Laboratory.AMR_EngineConfig = new AMRIE.Library.InterpretationConfiguration();
														Globals.Laboratory.AMR_EngineConfig.DisabledSitesOfInfection = workString1.Split('|').Select(item => item.Trim()).ToList();
														break;
													
													case "USER-DEFINED BREAKPOINTS FILE":
														if (ReferenceEquals(Globals.Laboratory.AMR_EngineConfig, null))
															Globals.Laboratory.AMR_EngineConfig = new AMRIE.Library.InterpretationConfiguration();
														Globals.Laboratory.AMR_EngineConfig.UserDefinedBreakpointsFile = workString1.Trim();
														// Breakpoints are loaded only when the named file
														// exists; otherwise only the path is kept. The path
														// is used as written, so a relative path resolves
														// against the current working directory.
														if (!string.IsNullOrEmpty(Globals.Laboratory.AMR_EngineConfig.UserDefinedBreakpointsFile) && System.IO.File.Exists(Globals.Laboratory.AMR_EngineConfig.UserDefinedBreakpointsFile))
															Globals.Laboratory.AMR_EngineConfig.UserDefinedBreakpoints = AMRIE.Library.Breakpoint.LoadBreakpoints(Globals.Laboratory.AMR_EngineConfig.UserDefinedBreakpointsFile, false);
														break;
													default:
														// Unknown keys fall through to the section handler
														// below with keyName and workString1 still set.
														ifLineHandled = false;
														break;
												}
											}
										}
										
										if (!ifLineHandled)
										{
											switch (TorroTec.String_Ext.NullSafeUpperInvariant(currentSection) ?? "")
											{
												case "[WARDS]":
													// Ward lines need at least six comma-separated
													// columns: code, name, type, an unread fourth
													// column, department and institution. With the check
													// on locationCount + 1, at most 9999 wards are kept.
													if (locationCount + 1 >= 10000)
														break;
													
													TorroTec.Misc.ParseDelimitedLine(workString, ",", true, ref fieldCount, ref tempArray, 6, true);
													
													if (fieldCount < 6)
														break;
													
													locationCount = locationCount + 1;
													// The array grows by one for each accepted line, and
													// the new element is initialized before its fields
													// are set.
													Array.Resize(ref Globals.s_locations, locationCount + 1);
													Globals.s_locations[locationCount].Initialize();
													Globals.s_locations[locationCount].LocationCode = TorroTec.String_Ext.DecodeCommaDelimited(tempArray[1]);
													Globals.s_locations[locationCount].LocationName = TorroTec.String_Ext.DecodeCommaDelimited(tempArray[2]);
													Globals.s_locations[locationCount].LocationType = TorroTec.String_Ext.DecodeCommaDelimited(tempArray[3]);
													Globals.s_locations[locationCount].PatientDepartment = TorroTec.String_Ext.DecodeCommaDelimited(tempArray[5]);
													Globals.s_locations[locationCount].LocationInstitution = TorroTec.String_Ext.DecodeCommaDelimited(tempArray[6]);
													
													break;
												case "[INSTITUTIONS]":
													// Institution lines need a code and a text, and at
													// most 10000 are kept.
													if (institutionCount + 1 > 10000)
														break;
													
													TorroTec.Misc.ParseDelimitedLine(workString, ",", true, ref fieldCount, ref tempArray, 2, true);
													
													if (fieldCount < 2)
														break;
													
													institutionCount = institutionCount + 1;
													Array.Resize(ref Globals.s_institutions, institutionCount + 1);
													Globals.s_institutions[institutionCount].Code = TorroTec.String_Ext.DecodeCommaDelimited(tempArray[1]);
													Globals.s_institutions[institutionCount].Text = TorroTec.String_Ext.DecodeCommaDelimited(tempArray[2]);
													
													break;
												// Department and service lines share one list.
												// TextDisplay starts as a copy of Text.
												case "[DEPARTMENTS]":
												case "[SERVICES]":
													if (departmentCount >= 10000)
														break;
													
													TorroTec.Misc.ParseDelimitedLine(workString, ",", true, ref fieldCount, ref tempArray, 2, true);
													
													if (fieldCount < 2)
														break;
													
													departmentCount = departmentCount + 1;
													Array.Resize(ref Globals.s_departments, departmentCount + 1);
													Globals.s_departments[departmentCount].Code = TorroTec.String_Ext.DecodeCommaDelimited(tempArray[1]);
													Globals.s_departments[departmentCount].Text = TorroTec.String_Ext.DecodeCommaDelimited(tempArray[2]);
													Globals.s_departments[departmentCount].TextDisplay = Globals.s_departments[departmentCount].Text;
													
													break;
												case "[ANTIBIOTICS]":
													// Each antibiotic line adds one lab drug and widens
													// every drug-indexed table by one column, so the
													// panel and profile tables always have exactly one
													// column per drug.
													drugCount = drugCount + 1;
													
													Array.Resize(ref Globals.s_labDrugs, drugCount + 1);
													Globals.s_labDrugs[drugCount].Initialize();
													
													var tempDrugPanels = Globals.s_drugPanels;
													Globals.s_drugPanels = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
													if (!ReferenceEquals(tempDrugPanels, null))
													{
														// Array.Copy treats a two-dimensional array as one
														// flat row-major run, so each row is copied
														// separately to its new offset. For example, going
														// from 3 to 4 columns, row 2 copies 3 values from
														// offset 6 to offset 8, and the new last column
														// stays 0.
														for (int copyIndex = 0; copyIndex <= tempDrugPanels.Length / tempDrugPanels.GetLength(1) - 1; copyIndex++)
														{
															Array.Copy(tempDrugPanels, copyIndex * tempDrugPanels.GetLength(1), Globals.s_drugPanels, copyIndex * Globals.s_drugPanels.GetLength(1), Math.Min(tempDrugPanels.GetLength(1), Globals.s_drugPanels.GetLength(1)));
														}
													}
													
													var temppanels = panels;
													panels = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
													if (!ReferenceEquals(temppanels, null))
													{
														for (int copyIndex = 0; copyIndex <= temppanels.Length / temppanels.GetLength(1) - 1; copyIndex++)
														{
															Array.Copy(temppanels, copyIndex * temppanels.GetLength(1), panels, copyIndex * panels.GetLength(1), Math.Min(temppanels.GetLength(1), panels.GetLength(1)));
														}
													}
													
													var tempPanelSelective = Globals.s_drugPanelsSelective;
													Globals.s_drugPanelsSelective = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
													if (!ReferenceEquals(tempPanelSelective, null))
													{
														for (int copyIndex = 0; copyIndex <= tempPanelSelective.Length / tempPanelSelective.GetLength(1) - 1; copyIndex++)
														{
															Array.Copy(tempPanelSelective, copyIndex * tempPanelSelective.GetLength(1), Globals.s_drugPanelsSelective, copyIndex * Globals.s_drugPanelsSelective.GetLength(1), Math.Min(tempPanelSelective.GetLength(1), Globals.s_drugPanelsSelective.GetLength(1)));
														}
													}
													
													// The expert rule panel array always has 21 entries,
													// one per panel index 0 to 20.
													Array.Resize(ref Globals.s_expertRulesAbxPanels, 21);
													
													var tempprofileDrugs = Globals.s_profileDrugs;
													// Profile rows 0 to 30 cover the all-drugs profile
													// 0, the fixed groups 1 to 20 and custom profiles
													// from 21 upward.
													Globals.s_profileDrugs = new int[31, Information.UBound(Globals.s_labDrugs, 1) + 1];
													if (!ReferenceEquals(tempprofileDrugs, null))
													{
														for (int copyIndex = 0; copyIndex <= tempprofileDrugs.Length / tempprofileDrugs.GetLength(1) - 1; copyIndex++)
														{
															Array.Copy(tempprofileDrugs, copyIndex * tempprofileDrugs.GetLength(1), Globals.s_profileDrugs, copyIndex * Globals.s_profileDrugs.GetLength(1), Math.Min(tempprofileDrugs.GetLength(1), Globals.s_profileDrugs.GetLength(1)));
														}
													}
													
													Array.Resize(ref numProfileDrugs, 31);
													Array.Resize(ref labDrugNames, Information.UBound(Globals.s_labDrugs, 1) + 1);
													
													// Columns are: 1 drug code, 2 test method, 3 low
													// value, 4 high value, 5 standard high value.
													TorroTec.Misc.ParseDelimitedLine(workString, ",", true, ref fieldCount, ref tempArray, 5, true);
													
													labDrugNames[Information.UBound(Globals.s_labDrugs, 1)] = modDatabaseTools.ValidateDBaseFieldName(TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[1]));
													
													string testMethod = tempArray[2];
													
													float thisHigh = 0f;
													float stdLow = 0f;
													float stdHigh = 0f;
													
													// Breakpoint columns that are absent stay 0.
													if (fieldCount >= 3)
													{
														stdLow = Convert.ToSingle(Conversion.Val(tempArray[3]));
														if (fieldCount >= 4)
														{
															thisHigh = Convert.ToSingle(Conversion.Val(tempArray[4]));
															if (fieldCount >= 5)
															{
																stdHigh = Convert.ToSingle(Conversion.Val(tempArray[5]));
															}
														}
													}
													
													// The whole drug record is replaced by what
													// ParseDrugCodeComplete returns for the code and
													// method, and the default breakpoints are set after
													// that.
													Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)] = TorroTec.Drug.ParseDrugCodeComplete(labDrugNames[Information.UBound(Globals.s_labDrugs, 1)], testMethod);
													
													// For disk diffusion, columns 3 and 5 are used and
													// each non-zero value moves one unit inward. For
													// example, 14 and 21 give a low default of 15 and a
													// high default of 20, while 0 stays 0.
													if (Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].TestMethod == TorroTec.Drug.TestCodes.DiskDiffusion)
													{
														if (stdLow == 0f)
														{
															Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].LowBreakpointDefault = 0f;
														}
														else
														{
															Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].LowBreakpointDefault = stdLow + 1;
														}
														
														if (stdHigh == 0f)
														{
															Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].HighBreakpointDefault = 0f;
														}
														else
														{
															Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].HighBreakpointDefault = stdHigh - 1;
														}
													}
													else
													{
														// For other test methods, columns 3 and 4 are stored
														// unchanged.
														Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].LowBreakpointDefault = stdLow;
														Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].HighBreakpointDefault = thisHigh;
													}
													break;
												case "[ANTIBIOTIC SPECIES-SPECIFIC BREAKPOINTS]":
													
													// Columns are: organism code, drug code, low, high,
													// then optional site of infection, host and
													// breakpoint type. Lines whose drug column is not an
													// antibiotic field are dropped, and at most 10000
													// are kept.
													TorroTec.Misc.ParseDelimitedLine(workString, ",", true, ref fieldCount, ref tempArray, 7, true);
													
													if (!TorroTec.Misc.IsAntibioticField(modDatabaseTools.ValidateDBaseFieldName(tempArray[2])))
														break;
													
													if (specialBreakpointCount >= 10000)
														break;
													
													specialBreakpointCount = specialBreakpointCount + 1;
													Array.Resize(ref Globals.s_configFileSpeciesSpecificBreakpoints, specialBreakpointCount + 1);
													
													// A '|' inside a column becomes a comma, since
													// commas separate the columns.
													Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].OrganismCode = TorroTec.DatabaseHelper.NullSafeString(tempArray[1]).Replace("|", ",");
													Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].DrugCodeComplete = modDatabaseTools.ValidateDBaseFieldName(TorroTec.DatabaseHelper.NullSafeString(tempArray[2]).Replace("|", ","));
													Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].LowSpecial = Convert.ToSingle(Conversion.Val(TorroTec.DatabaseHelper.NullSafeString(tempArray[3]).Replace("|", ",")));
													Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].HighSpecial = Convert.ToSingle(Conversion.Val(TorroTec.DatabaseHelper.NullSafeString(tempArray[4]).Replace("|", ",")));
													if (fieldCount >= 5)
													{
														Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].SiteOfInfection = TorroTec.DatabaseHelper.NullSafeString(tempArray[5]).Replace("|", ",");
													}
													else
													{
														Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].SiteOfInfection = string.Empty;
													}
													// The sixth character of the complete drug code
													// decides the clamping. With D, a low value of 5 or
													// less and a high value of 4 or less become 0; for
													// example 6 and 3 become 6 and 0. With M or E, only
													// negative values become 0.
													switch (TorroTec.String_Ext.NullSafeUpperInvariant(Strings.Mid(Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].DrugCodeComplete, 6, 1)) ?? "")
													{
														case "D":
															if (Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].LowSpecial <= 5f)
															{
																Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].LowSpecial = 0f;
															}
															if (Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].HighSpecial <= 4f)
															{
																Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].HighSpecial = 0f;
															}
															break;
														case "M":
														case "E":
															if (Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].LowSpecial < 0f)
															{
																Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].LowSpecial = 0f;
															}
															if (Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].HighSpecial < 0f)
															{
																Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].HighSpecial = 0f;
															}
															break;
													}
													// Without a host column, the host is empty. The
													// breakpoint type is Human unless a seventh column
													// gives one.
													if (fieldCount >= 6)
													{
														Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].Host = TorroTec.DatabaseHelper.NullSafeString(tempArray[6]).Replace("|", ",");
														if (fieldCount >= 7)
														{
															Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].BreakpointType = TorroTec.DatabaseHelper.NullSafeString(tempArray[7]).Replace("|", ",");
														}
														else
														{
															Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].BreakpointType = "Human";
														}
													}
													else
													{
														Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].Host = string.Empty;
														Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointCount].BreakpointType = "Human";
													}
													
													break;
													
												case "[ANTIBIOTIC PANELS]":
													
													// The key names the organism group and the value
													// lists one entry per lab drug in drug order. Only
													// drugs defined before this line are covered, so
													// panels must come after the [ANTIBIOTICS] section.
													string panelName = keyName;
													TorroTec.Misc.ParseDelimitedLine(workString1, ",", true, ref fieldCount, ref tempArray, Information.UBound(Globals.s_labDrugs, 1), true);
													ifTestingAvailability = true;
													// ' sp.' is removed before matching, so
													// 'Staphylococcus sp.' selects group 1. Names not
													// listed below skip the whole line.
													panelName = panelName.Replace(" sp.", string.Empty);
													switch (TorroTec.String_Ext.NullSafeUpperInvariant(panelName) ?? "")
													{
														case "STAPHYLOCOCCUS":
														case "GRAM POSITIVE":
														case "GRAM POSITIVE ORGANISMS":
															panelIndex = 1;
															break;
														case "STREPTOCOCCUS":
															panelIndex = 2;
															break;
														case "STREPTOCOCCUS PNEUMONIAE":
															panelIndex = 3;
															break;
														case "STREPTOCOCCUS VIRIDANS":
															panelIndex = 4;
															break;
														case "ENTEROCOCCUS":
														case "ENTEROCOCCI":
															panelIndex = 5;
															break;
														case "GRAM POSITIVE URINE":
															panelIndex = 6;
															break;
														case "GRAM NEGATIVE":
														case "GRAM NEGATIVE ORGANISMS":
															panelIndex = 7;
															break;
														case "GRAM NEGATIVE URINE":
															panelIndex = 8;
															break;
														case "SALMONELLA":
															panelIndex = 9;
															break;
														case "SHIGELLA":
															panelIndex = 10;
															break;
														case "PSEUDOMONAS":
															panelIndex = 11;
															break;
														case "NON-FERMENTERS":
															panelIndex = 12;
															break;
														case "HAEMOPHILUS":
															panelIndex = 13;
															break;
														case "CAMPYLOBACTER":
															panelIndex = 14;
															break;
														case "NEISSERIA GONORRHOEAE":
															panelIndex = 15;
															break;
														case "NEISSERIA MENINGITIDIS":
															panelIndex = 16;
															break;
														case "ANAEROBES":
															panelIndex = 17;
															break;
														case "MYCOBACTERIA":
															panelIndex = 18;
															break;
														case "FUNGI":
															panelIndex = 19;
															break;
														case "PARASITES":
															panelIndex = 20;
															break;
														default:
															ifTestingAvailability = false;
															break;
													}
													
													if (ifTestingAvailability)
													{
														int loopTo = Information.UBound(Globals.s_labDrugs, 1);
														for (int drugCounter = 1; drugCounter <= loopTo; drugCounter++)
														{
															if (tempArray.Length - 1 >= drugCounter)
															{
																int selectiveFlag = 0;
																// An entry in parentheses marks selective flag 1 and
																// one in square brackets flag 2; the brackets are
																// stripped before the value is read. For example,
																// '1,(2),,X' gives values 1, 2, 0, -1 and selective
																// flags 0, 1, 0, 0.
																if (Strings.Left(tempArray[drugCounter], 1) == "(" && Strings.Right(tempArray[drugCounter], 1) == ")")
																{
																	selectiveFlag = 1;
																	tempArray[drugCounter] = Strings.Mid(tempArray[drugCounter], 2, Strings.Len(tempArray[drugCounter]) - 2);
																}
																else if (Strings.Left(tempArray[drugCounter], 1) == "[" && Strings.Right(tempArray[drugCounter], 1) == "]")
																{
																	selectiveFlag = 2;
																	tempArray[drugCounter] = Strings.Mid(tempArray[drugCounter], 2, Strings.Len(tempArray[drugCounter]) - 2);
																}
																Globals.s_drugPanelsSelective[panelIndex, drugCounter] = selectiveFlag;
																
																if (string.IsNullOrWhiteSpace(tempArray[drugCounter]))
																{
																	panels[panelIndex, drugCounter] = 0;
																}
																else
																{
																	var stringTemp = tempArray[drugCounter].Trim().ToUpperInvariant();
																	switch (stringTemp ?? "")
																	{
																		// X, in either case, becomes -1 (listed without a
																		// rank); any other text goes through Conversion.Val,
																		// so non-numeric text becomes 0.
																		case var @case when @case == "X".ToUpperInvariant():
																			panels[panelIndex, drugCounter] = -1;
																			break;
																		default:
																			panels[panelIndex, drugCounter] = Convert.ToInt32(Conversion.Val(tempArray[drugCounter]));
																			break;
																	}
																}
															}
															else
															{
																// Drugs beyond the end of the list are not on this
																// panel.
																panels[panelIndex, drugCounter] = 0;
															}
															
														}
													}
													
													break;
												case "[ANTIBIOTIC PROFILES]":
													string profileName = keyName;
													// Names are mapped like the panel names, with fewer
													// aliases. An unlisted name becomes a custom profile
													// instead of being skipped.
													profileName = profileName.Replace(" sp.", string.Empty);
													bool ifStandardProfile = true;
													switch (TorroTec.String_Ext.NullSafeUpperInvariant(profileName) ?? "")
													{
														case "STAPHYLOCOCCUS":
														case "GRAM POSITIVE":
															profileIndex = 1;
															break;
														case "STREPTOCOCCUS":
															profileIndex = 2;
															break;
														case "STREPTOCOCCUS PNEUMONIAE":
															profileIndex = 3;
															break;
														case "STREPTOCOCCUS VIRIDANS":
															profileIndex = 4;
															break;
														case "ENTEROCOCCUS":
														case "ENTEROCOCCI":
															profileIndex = 5;
															break;
														case "GRAM POSITIVE URINE":
															profileIndex = 6;
															break;
														case "GRAM NEGATIVE":
															profileIndex = 7;
															break;
														case "GRAM NEGATIVE URINE":
															profileIndex = 8;
															break;
														case "SALMONELLA":
															profileIndex = 9;
															break;
														case "SHIGELLA":
															profileIndex = 10;
															break;
														case "PSEUDOMONAS":
															profileIndex = 11;
															break;
														case "NON-FERMENTERS":
															profileIndex = 12;
															break;
														case "HAEMOPHILUS":
															profileIndex = 13;
															break;
														case "CAMPYLOBACTER":
															profileIndex = 14;
															break;
														case "NEISSERIA GONORRHOEAE":
															profileIndex = 15;
															break;
														case "NEISSERIA MENINGITIDIS":
															profileIndex = 16;
															break;
														case "ANAEROBES":
															profileIndex = 17;
															break;
														case "MYCOBACTERIA":
															profileIndex = 18;
															break;
														case "FUNGI":
															profileIndex = 19;
															break;
														case "PARASITES":
															profileIndex = 20;
															break;
														default:
															ifStandardProfile = false;
															break;
													}
													if (!ifStandardProfile)
													{
														// Custom profiles take indexes 21 to 29 in order of
														// appearance and their names are stored at that
														// index.
														if (21 + profileCount < 30)
														{
															profileCount = profileCount + 1;
															profileIndex = 20 + profileCount;
															Globals.s_profileNames[profileIndex] = profileName;
														}
													}
													
													string primaryDrugs;
													string secondaryDrugs;
													string allDrugs;
													// Drugs before the first '(' are primary and those
													// inside the parentheses are secondary. For example,
													// 'AMP,GEN (CIP,SXT)' gives the primary list
													// 'AMP,GEN' and the full list 'AMP,GEN,CIP,SXT'.
													int openParenthesis = Strings.InStr(workString1, "(");
													if (openParenthesis != 0)
													{
														int closeParenthesis = Strings.InStr(openParenthesis, workString1, ")");
														primaryDrugs = Strings.Left(workString1, openParenthesis - 1).Trim();
														secondaryDrugs = Strings.Mid(workString1, openParenthesis + 1, closeParenthesis - openParenthesis - 1).Trim();
														allDrugs = primaryDrugs + "," + secondaryDrugs;
													}
													else
													{
														primaryDrugs = workString1;
														secondaryDrugs = string.Empty;
														allDrugs = primaryDrugs;
													}
													
													TorroTec.Misc.ParseDelimitedLine(primaryDrugs, ",", false, ref fieldCount, ref tempArray, 0, true);
													
													// Blank items are dropped and the rest trimmed; the
													// count is taken before an empty element is
													// prepended to make the list 1-based again.
													tempArray = tempArray.Where(item => !string.IsNullOrWhiteSpace(item)).Select(item => item.Trim()).ToArray();
													fieldCount = tempArray.Count();
													
													tempArray = new string[1].Concat(tempArray).ToArray();
													Globals.s_numProfileDrugsPrimary[profileIndex] = fieldCount;
													
													TorroTec.Misc.ParseDelimitedLine(allDrugs, ",", false, ref fieldCount, ref tempArray, 0, true);
													
													tempArray = tempArray.Where(item => !string.IsNullOrWhiteSpace(item)).Select(item => item.Trim()).ToArray();
													fieldCount = tempArray.Count();
													
													tempArray = new string[1].Concat(tempArray).ToArray();
													// The totals count every listed name, including
													// names that match no lab drug, so they can exceed
													// the matched count kept in numProfileDrugs.
													Globals.s_numProfileDrugsTotal[profileIndex] = fieldCount;
													
													var loopTo1 = fieldCount;
													// Each name must equal a validated upper-case lab
													// drug code exactly. Matches are appended to the
													// profile row in list order, and unmatched names are
													// skipped. For example, with AMP and GEN defined but
													// not XYZ, 'AMP,XYZ,GEN' stores drugs 1 and 2 at
													// positions 1 and 2.
													for (int profileDrugCounter = 1; profileDrugCounter <= loopTo1; profileDrugCounter++)
													{
														bool found = false;
														
														int drugNumber;
														var loopTo2 = Information.UBound(Globals.s_labDrugs, 1);
														for (drugNumber = 1; drugNumber <= loopTo2; drugNumber++)
														{
															if (tempArray[profileDrugCounter] == labDrugNames[drugNumber])
															{
																found = true;
																break;
															}
														}
														
														if (found)
														{
															numProfileDrugs[profileIndex] = numProfileDrugs[profileIndex] + 1;
															Globals.s_profileDrugs[profileIndex, numProfileDrugs[profileIndex]] = drugNumber;
														}
													}
													break;
													
												case "[DATA FIELDS]":
													// Columns are: description, database name, length,
													// type, category, then an optional organism
													// application column (6) and an optional isolate
													// listing column (7).
													TorroTec.Misc.ParseDelimitedLine(workString, ",", true, ref fieldCount, ref tempArray, 7, true);
													
													Globals.s_numLabDataFieldsWithoutAbx = Globals.s_numLabDataFieldsWithoutAbx + 1;
													Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Description = tempArray[1];
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].dbName = TorroTec.String_Ext.NullSafeUpperInvariant(modDatabaseTools.ValidateDBaseFieldName(tempArray[2]));
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].dbLength = Convert.ToInt32(Conversion.Val(tempArray[3]));
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].dbType = TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[4]);
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Category = TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[5]);
													
													// Fields in ForceHiddenFields are always placed in
													// the Hidden category, whatever the file says.
													if (ForceHiddenFields.Contains(Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].dbName))
													{
														if (Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Category != TorroTec.DataFieldSections.Hidden)
															Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Category = TorroTec.DataFieldSections.Hidden;
													}
													
													// The code list details of every new field start
													// empty; ReadValidCodes fills them from the
													// temporary file later.
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].CodeList.DictListType = string.Empty;
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].CodeList.DictFileFormat = string.Empty;
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].CodeList.DictFieldNameDescription = string.Empty;
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].CodeList.DictFieldName = string.Empty;
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].CodeList.DictFilePath = string.Empty;
													Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].CodeList.DictFieldNameCalnevioCode = string.Empty;
													
													// With a sixth column, each organism type is enabled
													// only when named there; without it the field
													// applies to all four.
													ifTestingAvailability = fieldCount >= 6;
													if (ifTestingAvailability)
													{
														var organismApplicationText = TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[6]);
														Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Human = organismApplicationText.Contains("HUMAN");
														Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Animal = organismApplicationText.Contains("ANIMAL");
														Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Food = organismApplicationText.Contains("FOOD");
														Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Environment = organismApplicationText.Contains("ENVIRONMENT");
													}
													else
													{
														Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Human = true;
														Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Animal = true;
														Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Food = true;
														Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Environment = true;
													}
													
													// A seventh column decides the isolate listing only
													// when it reads INCLUDE. When the last data field
													// line has no seventh column, default listing fields
													// are chosen after parsing.
													ifIsolateListingDefined = fieldCount >= 7;
													if (ifIsolateListingDefined)
													{
														Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].IsolateListing = TorroTec.String_Ext.NullSafeUpperInvariant(tempArray[7]) == "INCLUDE";
													}
													
													// These exact descriptions are replaced with their
													// current wording; matching is case-sensitive.
													switch (Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Description ?? "")
													{
														case "Patient ID":
														case "Patient number":
															Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Description = "Identification number";
															break;
														case "Data dntry date":
															Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Description = "Date of data entry";
															break;
														case "Specimen code":
														case "Specimen type number":
															Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Description = "Specimen type (Numeric)";
															break;
														case "Ward":
															Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Description = "Location";
															break;
														case "Patient type":
															Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Description = "Age category";
															break;
														case "Reason for specimen":
															Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Description = "Reason";
															break;
													}
													
													// Lines without the sixth column may use the
													// category names listed here, which are mapped to
													// DataFieldSections values. Location fields and the
													// comment field are then reassigned regardless of
													// the category written.
													if (!ifTestingAvailability)
													{
														switch (Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Category ?? "")
														{
															case "PATIENT INFO":
																Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Category = TorroTec.DataFieldSections.Origin;
																break;
															case "SPECIMEN INFO":
																Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Category = TorroTec.DataFieldSections.Specimen;
																break;
															case "RESULT INFO":
																Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Category = TorroTec.DataFieldSections.Microbiology;
																break;
															case "OTHER INFO":
																Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Category = TorroTec.DataFieldSections.Other;
																break;
														}
														
														string dataFieldName = Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].dbName ?? "";
														if (dataFieldName == TorroTec.CommonFields.Location.Ward || dataFieldName == TorroTec.CommonFields.Location.Department || dataFieldName == TorroTec.CommonFields.Location.Institution || dataFieldName == TorroTec.CommonFields.Location.WardType)
														{
															Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Category = TorroTec.DataFieldSections.Location;
														}
														else if (dataFieldName == TorroTec.CommonFields.Other.Comment)
														{
															Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx].Category = TorroTec.DataFieldSections.Other;
														}
													}
													break;
												case "[CODE LIST]":
													// Every non-key line in a code list section is
													// copied unchanged to the temporary file. Keyed
													// lines reach this point only when no key in the
													// table above claims them.
													outputFile.WriteLine(workString);
													break;
												case "[ADDITIONAL CLUSTER FIELDS]":
													// Unknown keys in this section are ignored;
													// ISOLATEIDVARIESONREFINALIZATION uses bool.Parse.
													switch (TorroTec.String_Ext.NullSafeUpperInvariant(keyName) ?? "")
													{
														case "WARD2DAYSPRIOR":
															Globals.Laboratory.ClusterWard2DaysPriorField = workString1;
															break;
														case "SECONDARYPATIENTID":
															Globals.Laboratory.ClusterSecondaryPatientIDField = workString1;
															break;
														case "ISOLATEID":
															Globals.Laboratory.ClusterIsolateIDField = workString1;
															break;
														case "ISOLATEIDVARIESONREFINALIZATION":
															Globals.Laboratory.ClusterIsolateIDVariesOnRefinalization = bool.Parse(workString1);
															break;
														case "ENCOUNTERID":
															Globals.Laboratory.ClusterEncounterIDField = workString1;
															break;
														case "ORIGINALINSTITUTIONCODE":
															Globals.Laboratory.ClusterOriginalInstitutionCode = workString1;
															break;
													}
													break;
												case "[ENCRYPTION SETTINGS]":
													switch (TorroTec.String_Ext.NullSafeUpperInvariant(keyName) ?? "")
													{
														case "ENCRYPTED FIELDS":
															// The value is split at commas without trimming, and
															// each name passes through EncryptDecryptFieldName
															// before it is stored in a set, so duplicates
															// collapse.
															Globals.Laboratory.EncryptionSettings.EncryptedFields = new HashSet<string>(workString1.Split(',').Select(item => Globals.Laboratory.EncryptDecryptFieldName(item)));
															break;
														case "DELETED FIELDS":
															Globals.Laboratory.EncryptionSettings.DeletedFields = new HashSet<string>(workString1.Split(',').Select(item => Globals.Laboratory.EncryptDecryptFieldName(item)));
															break;
														case "ENCRYPTED SECRET WORD CIPHERTEXT":
															// The cipher text is trimmed and passed to
															// SecretWordProtection.DecryptSecretWord; only the
															// returned value is kept.
															Globals.Laboratory.EncryptionSettings.SecretWord = SecretWordProtection.DecryptSecretWord(workString1.Trim());
															break;
														case "ENCRYPTED FIELD LENGTH":
															Globals.Laboratory.EncryptionSettings.EncryptedFieldLength = int.Parse(workString1);
															break;
														case "INCLUDE UNDERSCORES":
															Globals.Laboratory.EncryptionSettings.IncludeUnderscoresInProtectedValue = bool.Parse(workString1);
															break;
														case "HEXADECIMAL PROTECTED VALUE":
															Globals.Laboratory.EncryptionSettings.HexadecimalProtectedValue = bool.Parse(workString1);
															break;
														case "AGE PROTECTION":
															Globals.Laboratory.EncryptionSettings.AgeProtection = workString1.Trim();
															break;
														case "DATE OF BIRTH PROTECTION":
															Globals.Laboratory.EncryptionSettings.DateOfBirthProtection = workString1.Trim();
															break;
														case "OTHER DATE PROTECTION":
															Globals.Laboratory.EncryptionSettings.OtherDateProtection = workString1.Trim();
															break;
														case "ADD OR SUBTRACT DAYS":
															Globals.Laboratory.EncryptionSettings.AddOrSubtractDays = bool.Parse(workString1);
															break;
														case "ADD DAYS":
															Globals.Laboratory.EncryptionSettings.AddDays = bool.Parse(workString1);
															break;
														case "SHIFT DAYS":
															Globals.Laboratory.EncryptionSettings.ShiftDays = int.Parse(workString1);
															break;
													}
													break;
												case "[CODE LIST SETTINGS]":
													switch (TorroTec.String_Ext.NullSafeUpperInvariant(keyName) ?? "")
													{
														case "FILE ORIGIN":
															// FILE ORIGIN and CODE PAGE, when present, stop the
															// code page guess made after parsing.
															Globals.Laboratory.CodeListFileOrigin = workString1.Trim();
															break;
														case "CODE PAGE":
															Globals.Laboratory.CodeListCodePage = TorroTec.NumericExtensions.ToInvariantInt(workString1.Trim());
															break;
													}
													break;
											}
										}
									}
									else
									{
										switch (TorroTec.String_Ext.NullSafeUpperInvariant(currentSection) ?? "")
										{
											// Blank lines inside a code list are copied too, so
											// the temporary file keeps the list's line layout.
											case "[CODE LIST]":
												outputFile.WriteLine(workString);
												break;
										}
									}
								}
							}
						}
					}
				}
				
				// When no engine key was read, the default configuration is used as a whole. When
				// some keys were read but no guideline year, only the default year is taken.
				var standardBreakpoints = AMRIE.Library.InterpretationConfiguration.DefaultConfiguration();
				if (ReferenceEquals(Globals.Laboratory.AMR_EngineConfig, null))
					Globals.Laboratory.AMR_EngineConfig = standardBreakpoints;
				else if (Globals.Laboratory.AMR_EngineConfig.GuidelineYear == 0)
					Globals.Laboratory.AMR_EngineConfig.GuidelineYear = standardBreakpoints.GuidelineYear;
				
				Globals.Laboratory.AMR_EngineConfig.UpdateSitesOfInfection();
				
				// Called after all antibiotic lines are read, with s_labDrugs passed by reference.
				GetDrugInformation(ref Globals.s_labDrugs);
				
				// Outside modifyLab, a subgroup panel with no drugs inherits its parent's raw
				// values. Index x uses case x - 1, so groups 2 to 6 copy group 1, groups 8, 9, 10,
				// 13 and 14 copy group 7, and group 12 copies group 11. Groups 1, 7 and 11 are
				// themselves never filled this way, and the parent must already have been read.
				if (!modifyLab)
				{
					for (x = 1; x <= 20; x++)
					{
						switch (x - 1)
						{
							case 0:
								ifDoingOptions = false;
								break;
							case 1:
							case 2:
							case 3:
							case 4:
							case 5:
								ifDoingOptions = true;
								sourcePanel = 1;
								break;
							case 6:
								ifDoingOptions = false;
								break;
							case 7:
							case 8:
							case 9:
							case 12:
							case 13:
								ifDoingOptions = true;
								sourcePanel = 7;
								break;
							case 10:
								ifDoingOptions = false;
								break;
							case 11:
								ifDoingOptions = true;
								sourcePanel = 11;
								break;
							default:
								ifDoingOptions = false;
								break;
						}
						
						if (ifDoingOptions)
						{
							ifDrugsAvailable = false;
							
							var loopTo3 = Information.UBound(Globals.s_labDrugs, 1);
							for (int w = 1; w <= loopTo3; w++)
							{
								// Any non-zero value, including -1 for X, counts as a defined
								// panel.
								if (panels[x, w] != 0)
								{
									ifDrugsAvailable = true;
									break;
								}
							}
							
							if (ifDrugsAvailable == false)
							{
								var loopTo4 = Information.UBound(Globals.s_labDrugs, 1);
								for (int w = 1; w <= loopTo4; w++)
								{
									panels[x, w] = panels[sourcePanel, w];
								}
							}
						}
					}
				}
				
				int configurationMaximumNumberOfPanels = Globals.s_numPanels;
				
				// Each raw panel row becomes display positions. When no value exceeds 1, the drugs
				// are numbered in drug order; otherwise the values act as ranks.
				for (x = 1; x <= configurationMaximumNumberOfPanels; x++)
				{
					
					ifDrugsAvailable = false;
					int panelPosition = 0;
					var loopTo5 = Information.UBound(Globals.s_labDrugs, 1);
					for (int w = 1; w <= loopTo5; w++)
					{
						if (panels[x, w] > 1)
						{
							ifDrugsAvailable = true;
							break;
						}
					}
					
					if (ifDrugsAvailable == false)
					{
						// Sequential mode: every drug with a non-zero value, including X, gets the
						// next position. For example, the values 1, 0, X, 1 give positions 1, 0,
						// 2, 3.
						var loopTo6 = Information.UBound(Globals.s_labDrugs, 1);
						for (int w = 1; w <= loopTo6; w++)
						{
							int panelValue = panels[x, w];
							if (panelValue == 0)
							{
								Globals.s_drugPanels[x, w] = 0;
							}
							else
							{
								panelPosition = panelPosition + 1;
								Globals.s_drugPanels[x, w] = panelPosition;
							}
						}
					}
					else
					{
						// Ranked mode: for each rank from 1 up, the first drug holding that rank
						// gets the next position. For example, the values 3, 0, 1, 2 give
						// positions 3, 0, 1, 2.
						var loopTo7 = Information.UBound(Globals.s_labDrugs, 1);
						for (int rank = 1; rank <= loopTo7; rank++)
						{
							
							var loopTo8 = Information.UBound(Globals.s_labDrugs, 1);
							for (int w = 1; w <= loopTo8; w++)
							{
								
								if (panels[x, w] == rank)
								{
									panelPosition = panelPosition + 1;
									Globals.s_drugPanels[x, w] = panelPosition;
									break;
								}
							}
						}
						
						var loopTo9 = Information.UBound(Globals.s_labDrugs, 1);
						for (int w = 1; w <= loopTo9; w++)
						{
							
							// A drug whose rank repeats an earlier one is placed after all ranked
							// drugs, in drug order. X entries (-1) are not positive, so in ranked
							// mode they receive no position.
							if (panels[x, w] > 0 && Globals.s_drugPanels[x, w] == 0)
							{
								panelPosition = panelPosition + 1;
								Globals.s_drugPanels[x, w] = panelPosition;
							}
						}
					}
				}
				
				// Profile 0 lists every lab drug in drug order, with at most the first 8 as
				// primary; for example 12 drugs give 8 primary out of 12, and 5 drugs give 5 out
				// of 5.
				if (Information.UBound(Globals.s_labDrugs, 1) >= 8)
				{
					Globals.s_numProfileDrugsPrimary[0] = 8;
				}
				else
				{
					Globals.s_numProfileDrugsPrimary[0] = Information.UBound(Globals.s_labDrugs, 1);
				}
				
				Globals.s_numProfileDrugsTotal[0] = Information.UBound(Globals.s_labDrugs, 1);
				
				int profileDrugTotal = Globals.s_numProfileDrugsTotal[0];
				for (int w = 1; w <= profileDrugTotal; w++)
				{
					Globals.s_profileDrugs[0, w] = w;
				}
				
				workString = string.Empty;
				
				// Each species-specific breakpoint is linked to the lab drug whose validated code
				// matches exactly, by setting its DrugNumber. Codes without a match are collected
				// into a comma-separated list.
				for (int breakpointCounter = 1; breakpointCounter <= Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints, 1); breakpointCounter++)
				{
					ifDrugsAvailable = false;
					ref SpecialBreakpoint specialBreakpoint = ref Globals.s_configFileSpeciesSpecificBreakpoints[breakpointCounter];
					var loopTo10 = Information.UBound(Globals.s_labDrugs, 1);
					for (int thisAbx = 1; thisAbx <= loopTo10; thisAbx++)
					{
						if (specialBreakpoint.DrugCodeComplete == labDrugNames[thisAbx])
						{
							ifDrugsAvailable = true;
							specialBreakpoint.DrugNumber = thisAbx;
							break;
						}
					}
					
					if (!ifDrugsAvailable)
					{
						if (string.IsNullOrEmpty(workString))
						{
							workString = specialBreakpoint.DrugCodeComplete;
						}
						else
						{
							workString = workString + ", " + specialBreakpoint.DrugCodeComplete;
						}
					}
				}
				
				// The unmatched codes are shown in one message box between two resource texts,
				// except in batch mode, where they are only collected.
				if (!string.IsNullOrEmpty(workString))
				{
					string unavailableAntibiotics = TorroTec.TorroTec_Resources.Resources.TheFollowingAntibioticsWereNotFoundInTheLocalAntibioticList;
					unavailableAntibiotics = unavailableAntibiotics + "\r\n\r\n" + workString;
					unavailableAntibiotics = unavailableAntibiotics + "\r\n\r\n" + TorroTec.TorroTec_Resources.Resources.ReviewTheAntibioticListAndBreakpoints;
					if (!Globals.s_batchMode)
					{
						Interaction.MsgBox(unavailableAntibiotics, MsgBoxStyle.OkOnly, null);
					}
				}
				
				Globals.s_ifUseExpertRulesDataEntry = true;
				
				// ReadExpertRules takes every argument by reference, so the configuration file
				// name is passed through workString1 and copied back after each call, and the
				// local arguments are reset before each of the three rule categories.
				workString1 = Globals.Laboratory.ConfigurationFile;
				string dataFileFormat = TorroTec.DataFileFormats.Text;
				string ruleCategory = "SELECTIVE ANTIBIOTIC REPORTING RULES";
				string errorMessageText = string.Empty;
				bool isID_VS_Interpretation = true;
				modAnalysisRoutines.ExpertRules.ReadExpertRules(ref Globals.s_applicationConfigPath, ref workString1, ref dataFileFormat, ref ruleCategory, ref Globals.s_expertRulesAbxReporting, ref errorMessageText, ref isID_VS_Interpretation);
				Globals.Laboratory.ConfigurationFile = workString1;
				
				workString1 = Globals.Laboratory.ConfigurationFile;
				dataFileFormat = TorroTec.DataFileFormats.Text;
				ruleCategory = "MODIFY ANTIBIOTIC INTERPRETATIONS";
				errorMessageText = string.Empty;
				isID_VS_Interpretation = true;
				modAnalysisRoutines.ExpertRules.ReadExpertRules(ref Globals.s_applicationConfigPath, ref workString1, ref dataFileFormat, ref ruleCategory, ref Globals.s_expertRulesAbxInterpretation, ref errorMessageText, ref isID_VS_Interpretation);
				Globals.Laboratory.ConfigurationFile = workString1;
				
				// On configuration load, turn on interpretation rules as needed
				
				if (Globals.Laboratory.UseDynamicBreakpoints)
				{
					// Only with dynamic breakpoints, rules 1 to 5 of the interpretation rules are
					// checked; enabled rules with a known description are passed to the engine by
					// code. INDUC_CLI is the one rule whose code differs, becoming ICR.
					Globals.Laboratory.AMR_EngineConfig.EnabledExpertInterpretationRules = new List<string>();
					
					for (int expertRuleCounter = 1; expertRuleCounter <= 5; expertRuleCounter++)
					{
						if (Globals.s_expertRulesAbxInterpretation[expertRuleCounter].RuleEnabled)
						{
							string expertRuleCode = string.Empty;
							switch (Globals.s_expertRulesAbxInterpretation[expertRuleCounter].RuleDescriptionEnglish ?? "")
							{
								case "MRS":
									expertRuleCode = "MRS";
									break;
								case "ESBL-CONFIRMED":
									expertRuleCode = "ESBL-CONFIRMED";
									break;
								case "ESBL-AMPC-PROBABLE":
									expertRuleCode = "ESBL-AMPC-PROBABLE";
									break;
								case "BLNAR-HFLU":
									expertRuleCode = "BLNAR-HFLU";
									break;
								case "INDUC_CLI":
									expertRuleCode = "ICR";
									break;
							}
							
							if (!string.IsNullOrEmpty(expertRuleCode))
								Globals.Laboratory.AMR_EngineConfig.EnabledExpertInterpretationRules.Add(expertRuleCode);
						}
					}
					
					// An empty list is replaced by null.
					if (Globals.Laboratory.AMR_EngineConfig.EnabledExpertInterpretationRules.Count == 0)
						Globals.Laboratory.AMR_EngineConfig.EnabledExpertInterpretationRules = null;
				}
				
				workString1 = Globals.Laboratory.ConfigurationFile;
				dataFileFormat = TorroTec.DataFileFormats.Text;
				ruleCategory = "USER-DEFINED ALERTS";
				errorMessageText = string.Empty;
				isID_VS_Interpretation = true;
				modAnalysisRoutines.ExpertRules.ReadExpertRules(ref Globals.s_applicationConfigPath, ref workString1, ref dataFileFormat, ref ruleCategory, ref Globals.s_expertRulesUserDefined, ref errorMessageText, ref isID_VS_Interpretation);
				Globals.Laboratory.ConfigurationFile = workString1;
				ReadPredefinedExpertRules();
				
				// The antibiotic fields are defined before the standard field positions are
				// located, so those positions are looked up in the full field list.
				DefineAntibioticFields();
				CoreFieldPositions fieldIDs = new CoreFieldPositions();
				fieldIDs.FindStandardFields(Globals.s_labDataFields, 1);
				
				var loopTo11 = Information.UBound(Globals.s_labDataFields, 1);
				for (int w = 1; w <= loopTo11; w++)
				{
					ref TorroTec.DataField dataField = ref Globals.s_labDataFields[w];
					// A length of 0 becomes 10.
					if (dataField.dbLength == 0)
					{
						dataField.dbLength = 10;
					}
					
					string dataFieldType = dataField.dbType ?? "";
					// Any type other than text, date or antibiotic is treated as text.
					if (!(dataFieldType == TorroTec.FieldTypes.Text || dataFieldType == TorroTec.FieldTypes.Date_ || dataFieldType == TorroTec.FieldTypes.Antibiotic))
					{
						dataField.dbType = TorroTec.FieldTypes.Text;
					}
					
					string dataFieldCategory = Globals.s_labDataFields[w].Category ?? "";
					// A category outside the known sections, including an empty one, becomes
					// Other.
					if (!(dataFieldCategory == TorroTec.DataFieldSections.Hidden ||
						dataFieldCategory == TorroTec.DataFieldSections.Origin ||
						dataFieldCategory == TorroTec.DataFieldSections.Location ||
						dataFieldCategory == TorroTec.DataFieldSections.Specimen ||
						dataFieldCategory == TorroTec.DataFieldSections.Microscopy ||
						dataFieldCategory == TorroTec.DataFieldSections.Microbiology ||
						dataFieldCategory == TorroTec.DataFieldSections.Other ||
						dataFieldCategory == TorroTec.DataFieldSections.Disease ||
						dataFieldCategory == TorroTec.DataFieldSections.Farm ||
						dataFieldCategory == TorroTec.DataFieldSections.Treatment ||
						dataFieldCategory == TorroTec.DataFieldSections.RiskFactors))
					{
						dataField.Category = TorroTec.DataFieldSections.Other;
					}
					
				}
				
				int loopTo12 = Information.UBound(Globals.s_locations, 1);
				for (int w = 1; w <= loopTo12; w++)
				{
					// Location values are cut to the database length of their matching data
					// fields, and names to 100 characters, so the stored lists fit the fields they
					// fill.
					Globals.s_locations[w].LocationCode = Strings.Left(Globals.s_locations[w].LocationCode, Globals.s_labDataFields[fieldIDs.Location].dbLength).Trim();
					Globals.s_locations[w].LocationName = Strings.Left(Globals.s_locations[w].LocationName, 100).Trim();
					Globals.s_locations[w].LocationType = Strings.Left(Globals.s_locations[w].LocationType, Globals.s_labDataFields[fieldIDs.LocationType].dbLength).Trim();
					Globals.s_locations[w].PatientDepartment = Strings.Left(Globals.s_locations[w].PatientDepartment, Globals.s_labDataFields[fieldIDs.Department].dbLength).Trim();
					Globals.s_locations[w].LocationInstitution = Strings.Left(Globals.s_locations[w].LocationInstitution, Globals.s_labDataFields[fieldIDs.Institution].dbLength).Trim();
				}
				
				// With no institutions in the file, two are created: the laboratory itself, with
				// its code lower-cased, and an Other entry with code oth.
				if (Information.UBound(Globals.s_institutions, 1) == 0)
				{
					Globals.s_institutions = new TorroTec.CodeText[3];
					Globals.s_institutions[1].Code = TorroTec.String_Ext.NullSafeLowerInvariant(Globals.Laboratory.LaboratoryCode);
					Globals.s_institutions[1].Text = Globals.Laboratory.LaboratoryName;
					Globals.s_institutions[2].Code = "oth";
					Globals.s_institutions[2].Text = "Other";
				}
				int loopTo13 = Information.UBound(Globals.s_institutions, 1);
				for (int w = 1; w <= loopTo13; w++)
				{
					// Institution and department codes are cut to their field lengths and texts to
					// 100 characters; TextDisplay is refreshed after the cut.
					Globals.s_institutions[w].Code = Strings.Left(Globals.s_institutions[w].Code, Globals.s_labDataFields[fieldIDs.Institution].dbLength).Trim();
					Globals.s_institutions[w].Text = Strings.Left(Globals.s_institutions[w].Text, 100).Trim();
				}
				
				int loopTo14 = Information.UBound(Globals.s_departments, 1);
				for (int w = 1; w <= loopTo14; w++)
				{
					Globals.s_departments[w].Code = Strings.Left(Globals.s_departments[w].Code, Globals.s_labDataFields[fieldIDs.Department].dbLength).Trim();
					Globals.s_departments[w].Text = Strings.Left(Globals.s_departments[w].Text, 100).Trim();
					Globals.s_departments[w].TextDisplay = Globals.s_departments[w].Text;
				}
				
				string lf_FilePath = Globals.TemporaryFilesPath;
				string lf_FileName = Globals.TempFileValidEntriesSession;
				// The temporary code list file was closed when the reader block ended, so it is
				// complete when ReadValidCodes reads it here.
				ReadValidCodes(ref lf_FilePath, ref lf_FileName);
				
				// A file without BEGIN REPORT gets the whole default report layout.
				if (!ifConfigLocationDefined)
				{
					DefineDefaultClinicalReportFormat();
				}
				
				if (!ifNotUsingExistingReportTitle)
				{
					// Element 0 stays unused; the four heading lines are centred, the first is the
					// laboratory name and the fonts are default values.
					Globals.s_clinicalReportFormat.ReportHeading = new string[5];
					Globals.s_clinicalReportFormat.ReportHeading[1] = Globals.Laboratory.LaboratoryName;
					Globals.s_clinicalReportFormat.ReportHeading[2] = string.Empty;
					Globals.s_clinicalReportFormat.ReportHeading[3] = string.Empty;
					Globals.s_clinicalReportFormat.ReportHeading[4] = string.Empty;
					Globals.s_clinicalReportFormat.ReportHeadingAlignment = new int[5];
					Globals.s_clinicalReportFormat.ReportHeadingAlignment[1] = 1;
					Globals.s_clinicalReportFormat.ReportHeadingAlignment[2] = 1;
					Globals.s_clinicalReportFormat.ReportHeadingAlignment[3] = 1;
					Globals.s_clinicalReportFormat.ReportHeadingAlignment[4] = 1;
					Globals.s_clinicalReportFormat.ReportHeadingFont = new TorroTec.FontInfo[5];
					Globals.s_clinicalReportFormat.ReportHeadingFont[1] = default;
					Globals.s_clinicalReportFormat.ReportHeadingFont[2] = default;
					Globals.s_clinicalReportFormat.ReportHeadingFont[3] = default;
					Globals.s_clinicalReportFormat.ReportHeadingFont[4] = default;
				}
				
				if (!ifDoingStandardReportHeadingFooter)
				{
					Globals.s_clinicalReportFormat.ReportFooterInclude = true;
				}
				
				if (!ifIsolateListingDefined)
				{
					// With no isolate listing column, only these core fields appear in the isolate
					// listing; every other field is explicitly turned off.
					int loopTo15 = Information.UBound(Globals.s_labDataFields, 1);
					for (int w = 1; w <= loopTo15; w++)
					{
						ref TorroTec.DataField listingField = ref Globals.s_labDataFields[w];
						string listingFieldName = listingField.dbName ?? "";
						if (listingFieldName == TorroTec.CommonFields.Origin.PatientID ||
							listingFieldName == TorroTec.CommonFields.Location.Ward ||
							listingFieldName == TorroTec.CommonFields.Specimen.SpecimenNumber ||
							listingFieldName == TorroTec.CommonFields.Specimen.SpecimenDate ||
							listingFieldName == TorroTec.CommonFields.Specimen.SpecimenType ||
							listingFieldName == TorroTec.CommonFields.Microbiology.Organism ||
							listingFieldName == TorroTec.CommonFields.Hidden.OrganismType)
						{
							listingField.IsolateListing = true;
						}
						else
						{
							listingField.IsolateListing = false;
						}
					}
				}
				
				CALNEVIO_Main.LoadSpecimenList();
				
				// With no FILE ORIGIN setting, code lists are treated as ANSI. Code page 950 is
				// chosen for Big5 countries and 936 for simplified Chinese countries, but only
				// when messages use the default culture; otherwise the system default ANSI code
				// page for the country is used.
				if (string.IsNullOrEmpty(Globals.Laboratory.CodeListFileOrigin))
				{
					Globals.Laboratory.CodeListFileOrigin = TorroTec.EncodingHelper.FileTypes.ANSI;
					
					bool suspectedAppropriateCodePageIsFound = false;
					
					if (CALNEVIO.Properties.Settings.Default.MessagesCultureCode == TorroTec.StaticTranslations.DefaultCultureCode)
					{
						if (TorroTec.EncodingHelper.Big5Countries.Contains(Globals.Laboratory.CountryCode.ToUpperInvariant()))
						{
							Globals.Laboratory.CodeListCodePage = 950;
							suspectedAppropriateCodePageIsFound = true;
						}
						else if (TorroTec.EncodingHelper.SimplifiedChineseCountries.Contains(Globals.Laboratory.CountryCode.ToUpperInvariant()))
						{
							Globals.Laboratory.CodeListCodePage = 936;
							suspectedAppropriateCodePageIsFound = true;
						}
					}
					
					if (!suspectedAppropriateCodePageIsFound)
					{
						Globals.Laboratory.CodeListCodePage = CALNEVIO_Main.WindowsSystemDefaultAnsiEncoding(Globals.Laboratory.CountryCode).CodePage;
					}
				}
				
				// Breakpoint dialogs are shown only interactively and only when the caller does
				// not suppress them.
				if (!Globals.s_batchMode && !_LoadBreakpointsFromFile)
				{
					if (Globals.Laboratory.UseDynamicBreakpoints)
					{
						// Using dynamic breakpoints
						if (Globals.Laboratory.AMR_EngineConfig.GuidelineYear < AMRIE.Library.Constants.BreakpointTableRevisionYear && (Globals.Laboratory.DynamicBreakpointsNotificationYear < AMRIE.Library.Constants.BreakpointTableRevisionYear || Globals.Laboratory.DynamicBreakpointsNotificationDate <= System.DateTime.Now.Date))
						{
							using (var dynamicBreakpointsNotificationForm = new DynamicBreakpointsNotification(modifyLab))
							{
								dynamicBreakpointsNotificationForm.StartPosition = FormStartPosition.CenterScreen;
								dynamicBreakpointsNotificationForm.ShowDialog();
							}
						}
					}
					else
					{
						// Using static breakpoints
						bool checkLegacyTableRevisions = true;
						
						// With static breakpoints, the recommendation to switch is shown when its
						// year is older than the revision year or its date has been reached.
						// Answering Yes skips the legacy table check.
						if (Globals.Laboratory.DynamicBreakpointsRecommendationYear < AMRIE.Library.Constants.BreakpointTableRevisionYear || Globals.Laboratory.DynamicBreakpointsRecommendationDate <= System.DateTime.Now.Date)
						{
							using (var dynamicBreakpointsRecommendationForm = new DynamicBreakpointsRecommendation(modifyLab))
							{
								dynamicBreakpointsRecommendationForm.StartPosition = FormStartPosition.CenterScreen;
								if (dynamicBreakpointsRecommendationForm.ShowDialog() == DialogResult.Yes)
								{
									checkLegacyTableRevisions = false;
								}
							}
						}
						
						if (checkLegacyTableRevisions)
						{
							// The legacy notice is skipped only when the year and the revision
							// number are both current and the notice date still lies in the
							// future; failing any one of the three shows it.
							if (!(Globals.Laboratory.LegacyBreakpointsNotificationYear >= AMRIE.Library.Constants.BreakpointTableRevisionYear && Globals.Laboratory.LegacyBreakpointsNotificationRevisionNumber >= AMRIE.Library.Constants.BreakpointTableRevisionMinorChangeNumber && Globals.Laboratory.LegacyBreakpointsNotificationDate > System.DateTime.Now.Date))
							{
								using (var legacyBreakpointsNotificationForm = new LegacyBreakpointsNotification(modifyLab))
								{
									legacyBreakpointsNotificationForm.StartPosition = FormStartPosition.CenterScreen;
									legacyBreakpointsNotificationForm.ShowDialog();
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				bool errorHandled = false;
				// Any exception from parsing, loading or the dialogs is passed to the error
				// handler, and the method reports failure.
				modMiscellaneous.SystemErrorHandler(ex, "ReadConfigurationFile", ModuleName, false, ref errorHandled, false);
				return false;
			}
			
			return true;
		}
		
	}
	
}
