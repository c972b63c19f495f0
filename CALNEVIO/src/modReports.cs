/*
 * Builds the printed header block and footer of a clinical report into a PrintDataContainer.
 * PrintTopOfReportFromDataReader adds the optional logo, leading blank lines and heading lines. It
 * then walks two configured field lists row by row, taking each raw value either from the
 * on-screen text boxes or from the current IDataReader row. Each raw value passes through
 * ClinicalReportAdjustFieldValues, which turns codes into printable text using location, specimen,
 * organism, positive/negative, date or configuration-file lookups, and is printed as "description
 * = value". ClinicalReportPrintNewFooter prints the footer lines, substituting a default legend
 * line when none are configured and filling in the current date and time. The configured arrays
 * are read from index 1 upward, and index 0 is never read.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Collections.Generic;
using TorroTec;
using static TorroTec.DatabaseHelper;
using TorroTec.TorroTec_Resources;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace CALNEVIO
{

	/// <summary>
	/// Report-printing helpers, all static, reading shared settings such as fonts, specimen lists
	/// and laboratory configuration from Globals.
	/// </summary>
	internal static class modReports
	{
		/// <summary>
		/// Each non-empty footer line is written between two NewLine calls, in its own configured
		/// alignment and font.
		/// </summary>
		private static void ClinicalReportPrintNewFooter(PrintDataContainer printerData, ClinicalReportFormat theClinicalReportFormat)
		{

      // This code checks to see if any of the lines of the report's footer contain data. If they don't then we add a default footer.

      bool usePageFooter = false;
      // The footer counts as configured if any line from index 1 to the upper bound is non-empty;
      // index 0 is skipped, as with every configured array here.
      for ( int lineNumber = 1 ; lineNumber <= Information.UBound( theClinicalReportFormat.ReportFooter, 1 ) ; lineNumber++ )
      {
        if ( !string.IsNullOrEmpty( theClinicalReportFormat.ReportFooter[ lineNumber ] ) )
        {
          usePageFooter = true;
          break;
        }
      }

      if (!usePageFooter)
      {
        // Arrays of length 2 have an upper bound of 1, so the print loop below emits exactly the
        // one default line at index 1.
        theClinicalReportFormat.ReportFooter = new string[2];
        theClinicalReportFormat.ReportFooterFont = new FontInfo[2];
        theClinicalReportFormat.ReportFooterAlignment = new int[2];

        // The [DATE] and [TIME] placeholders in this legend line are filled in at print time by
        // the loop below.
        theClinicalReportFormat.ReportFooter[ 1 ] = "[DATE]  [TIME]       " + Resources.R + " = " + Resources.Resistant
                    + "     " + Resources.I + " = " + Resources.Intermediate + "     " + Resources.S + " = " + Resources.Susceptible
                    + "     NS = " + Resources.NonSusceptible;

        theClinicalReportFormat.ReportFooterFont[ 1 ] = Globals.s_clinicalReportsFont;
        theClinicalReportFormat.ReportFooterAlignment[ 1 ] = 0;
      }

      // now print each line in theClinicalReportFormat.ReportFooter in the appropriate font
      for ( int lineNumber = 1 ; lineNumber <= Information.UBound( theClinicalReportFormat.ReportFooter, 1 ) ; lineNumber++ )
			{
				string parsedFooter = theClinicalReportFormat.ReportFooter[ lineNumber ];
				// Each placeholder reads the clock separately; the date prints as day, abbreviated
				// month name and four-digit year, and the time as 24-hour hours and minutes.
				parsedFooter = parsedFooter.Replace( "[DATE]", DateAndTime.Now.ToString( "d-MMM-yyyy" ) );
				parsedFooter = parsedFooter.Replace( "[TIME]", DateAndTime.Now.ToString( "HH:mm" ) );
				// A line that is still empty after substitution is skipped entirely and adds no
				// blank lines.
				if ( !string.IsNullOrEmpty( parsedFooter ) )
				{
					printerData.NewLine();
					printerData.AddString( parsedFooter, (PrintDataContainer.Justification)theClinicalReportFormat.ReportFooterAlignment[ lineNumber ], theClinicalReportFormat.ReportFooterFont[ lineNumber ].Font, -1f );
					printerData.NewLine();
				}
			}
		}

    // ***************************************************************************
    // Adjust field value with conversion (for example organism code to organism name)
    private static void ClinicalReportAdjustFieldValues(
      IDataReader reader,
      string fieldValue,
      ref string printValue,
      Organism organism,
      int fieldNumber,
      DataField[] theClinicalReportFields,
      Drug[] theClinicalReportDrugs,
      CurrentDrug[] theClinicalReportCurrentDrugs,
      SpecialBreakpoint[] theClinicalReportSpeciesBreakpoints,
      CurrentDrug[] theClinicalReportAdditionalBreakpoints,
      bool thePrintFromScreen
      )
    {

      // This routine translates some database entries to their full text equivalent for printing

      int specimenTypeNumber;
      string specimenTypeNumberString = string.Empty;
      // printValue is cleared first, so a branch that assigns nothing prints an empty value.
      // Examples are the hidden numeric specimen type or an unrecognised test result.
      printValue = string.Empty;
      ref var report = ref Globals.s_clinicalReportFormat;
      // The field's database name selects the conversion; a null name becomes "" and falls through
      // to the generic date or configuration-code handling.
      var fieldDef = theClinicalReportFields[ fieldNumber ].dbName ?? "";

      if ( fieldDef == CommonFields.Location.Ward )
      {

          var error = "";
          var res = "";
          var warn = "";

          // MatchLocationCode receives the ward code and writes the readable location into
          // printValue; its error, result and warning outputs are discarded here.
          modDatabaseTools.MatchLocationCode( ref fieldValue, ref printValue, ref error, ref res, ref warn );
      }
      else if ( fieldDef == CommonFields.Specimen.SpecimenType )
      {

          // Specimen names are looked up by number only when the hidden numeric specimen type
          // field is in the field list (a field number above 0); otherwise the code prints as is.
          bool include = modConfigurationRoutines.GetFieldNumberFromFieldName( ref theClinicalReportFields, CommonFields.Hidden.SpecimenTypeNumeric ) > 0;

          if ( include )
          {
            // get the database value for the specimen type code
            if ( thePrintFromScreen )
            {
              var sTemp = "";
              // When printing from the screen, the specimen code shown there is matched to obtain
              // its number as text.
              modDatabaseTools.MatchSpecTypeCode( fieldValue, ref sTemp, ref specimenTypeNumberString );
              // Val reads the leading number of the string and yields 0 when there is none. For
              // example, "12" gives 12 and "" gives 0, which the range check below treats as
              // having no number.
              specimenTypeNumber = (int)Math.Round( Microsoft.VisualBasic.Conversion.Val( specimenTypeNumberString ) );
            }
            else
            {
              // When printing from the database, the number is read from the hidden numeric column
              // of the current row.
              specimenTypeNumber = (int)Math.Round( Microsoft.VisualBasic.Conversion.Val( NullSafeString( reader[ CommonFields.Hidden.SpecimenTypeNumeric ] ) ) );
            }

            // if there is no numeric value in the database yet, don't display anything
            if ( specimenTypeNumber > 0 && specimenTypeNumber <= Information.UBound( Globals.s_specimens, 1 ) )
            {
              printValue = Globals.s_specimens[ Globals.s_specimenTypeNumberListPositions[ specimenTypeNumber ] ].SpecimenName;
            }
            else
            {
              printValue = fieldValue;
            }
          }
          else
          {
            printValue = fieldValue;
          }
      }
      else if ( fieldDef == CommonFields.Hidden.SpecimenTypeNumeric )
      {

          // don't print out the numeric value of the specimen type
      }
      else if ( fieldDef == CommonFields.Microbiology.Organism )
      {

          // get all info about the species
          organism.Code = fieldValue;
          // MatchOrganism fills the organism from the current organisms table using the code just
          // set. Its type value and string are then copied to locals, passed to GetOrganismType by
          // ref and written back.
          TorroTec.CodeLookup.MatchOrganism( ref organism, Globals.s_currentOrganismsTable );
          var organismTypeValue = organism.TypeValue;
          string tempOrganismTypeString = organism.TypeString;
          TorroTec.CodeLookup.GetOrganismType( ref organismTypeValue, ref tempOrganismTypeString );
          organism.TypeValue = organismTypeValue;
          organism.TypeString = tempOrganismTypeString;

          // Get the translated organism name
          printValue = DynamicTranslator.Organism( organism.Name );

          int organismType = organism.TypeValue;
          string organismTypeString = organism.TypeString;
          TorroTec.CodeLookup.GetOrganismType( ref organismType, ref organismTypeString );
          organism.TypeValue = organismType;
          organism.TypeString = organismTypeString;

          // which drug are going to be displayed
          var currentDrugs = modDatabaseTools.ResetCurrentDrugs( organism, theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig );
          modDatabaseTools.ExceptionLoop( organism, theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, theClinicalReportSpeciesBreakpoints, ref theClinicalReportAdditionalBreakpoints, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig, currentDrugs );
      }
      else if ( fieldDef == CommonFields.Microbiology.BetaLactamase
             || fieldDef == CommonFields.Microbiology.ESBL
             || fieldDef == CommonFields.Microbiology.InducibleClindamycinResistance
             || fieldDef == CommonFields.Microbiology.MrsaScreeningTest
             || fieldDef == "OXA_SCREEN"
             || fieldDef == "MLS_DTEST"
             || fieldDef == "DTEST_ERY"
             || fieldDef == CommonFields.Microbiology.MRSA
             || fieldDef == CommonFields.Microbiology.VRE
             || fieldDef == CommonFields.Microbiology.MecA_PCR
             || fieldDef == "PBP2A_AGGL"
             || fieldDef == CommonFields.Microbiology.MecC_PCR
             || fieldDef == CommonFields.Microbiology.CarbapenemResistance
             || fieldDef == CommonFields.Microbiology.AmpC )
      {

          // Only "+" and "-" are translated; any other value, blank included, leaves printValue
          // empty.
          switch ( fieldValue )
          {
            case "+" :
              printValue = Resources.Positive;

              break;

            case "-" :
              printValue = Resources.Negative;

              break;
          }
      }
      else
      {

          // Date fields print in d-MMM-yyyy form when the text parses as a date; text that does
          // not parse prints as empty rather than as the raw value.
          if ( theClinicalReportFields[ fieldNumber ].dbType == FieldTypes.Date_ )
          {

              if ( Information.IsDate( fieldValue ) )
              {
                printValue = Conversions.ToDate( fieldValue ).ToInvarientString( "d-MMM-yyyy" );
              }
              else
              {
                printValue = string.Empty;
              }
          }
          else
          {

              // try to match anything in the laboratory configuration file
              MatchOtherCodes( ref theClinicalReportFields, ref fieldNumber, ref fieldValue, ref printValue );
          }
      }
    } // ClinicalReportAdjustFieldValues

    // ***************************************************************************
    // Print body of report from a database query rather then a selection of 
    // records shown on screen
    private static void PrintTopOfReportFromDataReader(
      ClinicalReportFormat theClinicalReportFormat,
      PrintDataContainer printerData,
      int theFirstAntibioticTextBoxNumber,
      Drug[] theClinicalReportDrugs,
      string[] theTextBoxContents,
      IDataReader reader,
      DataField[] theClinicalReportFields,
      List<TextBox> textBoxes,
      bool thePrintFromScreen,
      string printValue,
      Organism organism,
      CurrentDrug[] theClinicalReportCurrentDrugs,
      SpecialBreakpoint[] theClinicalReportSpeciesBreakpoints,
      CurrentDrug[] theClinicalReportAdditionalBreakpoints
    )
    {

      // insert logo graphic at top of report if defined in configuration
      if ( !string.IsNullOrWhiteSpace( theClinicalReportFormat.LogoFile ) && File.Exists( theClinicalReportFormat.LogoFile ) )
      {
        // The logo is added only when a logo path is configured and that file exists; otherwise it
        // is left out without any message.
        printerData.AddLogo();
      }

      // The loop counts from 1, so it adds BeginReport minus 1 blank lines. For example, 4 gives
      // three lines, and 0 or 1 gives none.
      for ( int i = 1; i < theClinicalReportFormat.BeginReport; i++ )
        printerData.NewLine();

      // print name of clinical report
      bool printAnything = false;
      // Heading lines are trimmed and printed only when non-empty, each in its configured
      // alignment and font.
      for ( int reportHeadingLine = 1; reportHeadingLine <= Information.UBound( theClinicalReportFormat.ReportHeading, 1 ); reportHeadingLine++ )
        if ( !string.IsNullOrEmpty( theClinicalReportFormat.ReportHeading[ reportHeadingLine ].Trim() ) )
        {
          printAnything = true;
          printerData.AddString( theClinicalReportFormat.ReportHeading[ reportHeadingLine ].Trim(), (PrintDataContainer.Justification)theClinicalReportFormat.ReportHeadingAlignment[ reportHeadingLine ], theClinicalReportFormat.ReportHeadingFont[ reportHeadingLine ].Font, -1f );
          printerData.NewLine();
        }

      // One spacer line separates the heading from the fields, but only when some heading line was
      // printed.
      if ( printAnything ) 
        printerData.NewLine();

      // get the larger number of fields defined to print for left and right side of the report
      int lastPossibleField = Information.UBound( theClinicalReportFormat.DataFieldsClinical1, 1 );
      // Rows run to the longer of the two column lists; the shorter list is bounds-checked on each
      // row, so its missing slots print nothing.
      if ( Information.UBound( theClinicalReportFormat.DataFieldsClinical2, 1 ) > lastPossibleField ) lastPossibleField = Information.UBound( theClinicalReportFormat.DataFieldsClinical2, 1 );

      // print left and right side of report allow 45% per row
      // but allow a margin between left and right column of text
      float pageWidth = printerData.PageSize.Width - printerData.LeftMargin - printerData.RightMargin;
      // Each column may take 45% of the printable width. For example, an 850-unit page with
      // 100-unit margins on each side leaves 650 units, so each column gets 292.5.
      float colWidth = pageWidth * .45F;

      // loop over all fields to be printed
      for ( int fieldNumber = 1; fieldNumber <= lastPossibleField; fieldNumber++ )
      {
        // Tracks whether either column printed on this row, so a row whose two slots are both 0
        // takes up no line.
        bool lastFieldIsNotEmpty = false;
        if ( fieldNumber <= Information.UBound( theClinicalReportFormat.DataFieldsClinical1, 1 ) )
        {
          // get the value for the field from the database | from the textboxes on the screen
          int currentFieldNumber = theClinicalReportFormat.DataFieldsClinical1[ fieldNumber ];
          string fieldValue = string.Empty;
          if ( thePrintFromScreen )
          {

            // The drug array's upper bound is used as the number of antibiotic text boxes to skip
            // when mapping a field to its text contents.
            int numAntibiotics = Information.UBound( theClinicalReportDrugs, 1 );
            int textBoxNumber = GetTextBoxNumberFromFieldNumber( currentFieldNumber, textBoxes, theFirstAntibioticTextBoxNumber, numAntibiotics );
            // A negative box number means no usable text box was found, so the value stays empty.
            if ( textBoxNumber >= 0 )
            {
              fieldValue = theTextBoxContents[ textBoxNumber ];
            }
          }
          else
          {
            // When printing from the database, DataFieldContentsText reads the raw value of the
            // field from the current reader row.
            fieldValue = DataFieldContentsText( currentFieldNumber, reader, theClinicalReportFields );
          }

          // print output in left column
          if ( currentFieldNumber > 0 )
          {
            string fieldDescription =  DynamicTranslator.DataField( theClinicalReportFields[ currentFieldNumber ].Description );

            // printValue is passed by ref and overwritten on every call, so the same variable
            // carries the converted value for both columns.
            ClinicalReportAdjustFieldValues( reader, fieldValue, ref printValue, organism, currentFieldNumber, theClinicalReportFields, theClinicalReportDrugs, theClinicalReportCurrentDrugs, theClinicalReportSpeciesBreakpoints, theClinicalReportAdditionalBreakpoints, thePrintFromScreen );

            string stringToPrint = $"{fieldDescription} = {printValue}";
            printerData.AddString( stringToPrint, PrintDataContainer.Justification.Left, Globals.s_clinicalReportFormat.DataFieldsFont.Font, colWidth );
            lastFieldIsNotEmpty = true;
          }
        }

        // print output in right column
        if ( fieldNumber <= Information.UBound( theClinicalReportFormat.DataFieldsClinical2, 1 ) )
        {
          // get the value for the field from the database | from the textboxes on the screen
          int currentFieldNumber2 = theClinicalReportFormat.DataFieldsClinical2[ fieldNumber ];
          string fieldValue2 = string.Empty;
          if ( thePrintFromScreen )
          {
            int numAntibiotics = Information.UBound( theClinicalReportDrugs, 1 );
            int textBoxNumber = GetTextBoxNumberFromFieldNumber( theClinicalReportFormat.DataFieldsClinical2[ fieldNumber ], textBoxes, theFirstAntibioticTextBoxNumber, numAntibiotics );
            if ( textBoxNumber >= 0 )
            {
              fieldValue2 = theTextBoxContents[ textBoxNumber ];
            }
          }
          else
          {
            fieldValue2 = DataFieldContentsText( currentFieldNumber2, reader, theClinicalReportFields );
          }

          // print output in right column

          if ( currentFieldNumber2 > 0 )
          {
            string fieldDescription = DynamicTranslator.DataField(theClinicalReportFields[ currentFieldNumber2 ].Description);

            ClinicalReportAdjustFieldValues( reader, fieldValue2, ref printValue, organism, currentFieldNumber2, theClinicalReportFields, theClinicalReportDrugs, theClinicalReportCurrentDrugs, theClinicalReportSpeciesBreakpoints, theClinicalReportAdditionalBreakpoints, thePrintFromScreen );
            string stringToPrint2 = $"{fieldDescription} = {printValue}";
            // The right column starts at 55% of the page width, with the same width limit as the
            // left column.
            printerData.AddStringAtPercentPageWidth(stringToPrint2, 55f, Globals.s_clinicalReportFormat.DataFieldsFont.Font, colWidth );
            lastFieldIsNotEmpty = true;
          }
        }

        // move to next line only if printed output
        if ( lastFieldIsNotEmpty ) printerData.NewLine();
      }

      // The page break ends the header block, so whatever is added next begins on a new page.
      printerData.AddPageBreak();
    } // PrintTopOfReportFromDataReader

    // ***************************************************************************
    private static int GetTextBoxNumberFromFieldNumber( int theFieldNumber, List<TextBox> textBoxes, int theFirstAntibioticTextBoxNumber, int theNumAntibiotics )
    {

      // Stays -1 unless a text box tagged with the field number is found outside the antibiotic
      // block.
      int returnNumber = -1;
      int count = textBoxes.Count;
      // Boxes are counted from 1. The first box whose Tag reads numerically as the field number
      // decides the result and ends the search.
      for ( int textBoxNumber = 1; textBoxNumber <= count; textBoxNumber++ )
      {
        if ( Microsoft.VisualBasic.Conversion.Val( textBoxes[ textBoxNumber - 1 ].Tag ) == theFieldNumber )
        {
          // Boxes before the first antibiotic box map to their zero-based index; for example, box
          // 5 gives 4.
          if ( textBoxNumber >= 1 && textBoxNumber <= theFirstAntibioticTextBoxNumber - 1 )
          {
            returnNumber = textBoxNumber - 1;
            break;
          }
          else if ( textBoxNumber >= theFirstAntibioticTextBoxNumber && textBoxNumber <= theFirstAntibioticTextBoxNumber + theNumAntibiotics - 1 )
          {

            // A match inside the antibiotic block leaves -1, so antibiotic boxes are never read as
            // header field values.
            break;
          }
          else if ( textBoxNumber >= theFirstAntibioticTextBoxNumber + theNumAntibiotics && textBoxNumber <= textBoxes.Count )
          {
            // Boxes after the antibiotic block are shifted down past it. For example, with the
            // first antibiotic box at 10 and 20 antibiotics, box 35 gives 35 - 20 - 1 = 14,
            // indexing as if the antibiotic boxes were absent.
            returnNumber = textBoxNumber - theNumAntibiotics - 1;
            break;
          }
          else
          {
            break;
          }
        }
      }

      return returnNumber;
    } // GetTextBoxNumberFromFieldNumber

    // *******************************************************************************
    // Translate code using laboratory configuration file
    // returns code's description if matched, otherwise returns the code
    public static bool MatchOtherCodes( ref DataField[] TheClinicalReportFields, ref int TheFieldNumber, ref string TheCode, ref string TheDescription )
    {

      var matching = false;

      // go to end if no code passes
      if ( string.IsNullOrEmpty( TheCode ) )
      {
        // An empty or null code prints as empty and counts as matched, without reading the
        // configuration.
        TheDescription = string.Empty;
        return true;
      }

      // get field text and compare to configured user-defined codes
      var DictEntries = new DictionaryEntry[ 1 ];

      // get the user-defined codes for this field
      string configurationFile = Globals.Laboratory.ConfigurationFile;
      bool useNational = true;
      bool importConfigValues = false;

      // RetrieveUserCodes fills DictEntries with the user-defined codes for this field, read from
      // index 1 upward. The configuration file name goes in by ref and may come back changed.
      modConfigurationRoutines.RetrieveUserCodes( ref TheFieldNumber, ref TheClinicalReportFields,
                                                  ref Globals.s_applicationConfigPath, ref configurationFile,
                                                  ref DictEntries, ref useNational, ref importConfigValues );

      // restore the original value of configuration file, now that we've done this procedure
      Globals.Laboratory.ConfigurationFile = configurationFile;

      // check if the code is listed in the configuration file, if not print out the code as found in the database
      for ( int rowNumber = 1; rowNumber <= Information.UBound( DictEntries, 1 ); rowNumber++ )
      {
        // Codes are compared after SmartUpperCase on both sides. The loop does not stop at a
        // match, so when several entries match, the last one's full text wins.
        if ( ( modDatabaseTools.SmartUpperCase( TheCode ) ?? "" ) == ( modDatabaseTools.SmartUpperCase( DictEntries[ rowNumber ].DictCalnevioCode ) ?? "" ) )
        {
          TheDescription = DictEntries[ rowNumber ].DictFullText;
          matching = true;
        }
      }

      // An unmatched code prints unchanged and the method returns false; the caller in this class
      // ignores the result.
      if ( !matching )
      {
        TheDescription = TheCode;
      }

      return matching;
    } // MatchOtherCodes

    // ***************************************************************************
    // Content of a database field as text
    private static string DataFieldContentsText( int fieldNumber, IDataReader reader, DataField[] dataFieldInfo )
    {

      // Field numbers of 0 or below, and field types other than text, antibiotic or date, yield an
      // empty string.
      if ( fieldNumber > 0 )
      {
        string fieldType = dataFieldInfo[ fieldNumber ].dbType ?? "";

        if ( fieldType == FieldTypes.Text || fieldType == FieldTypes.Antibiotic )
        {
            // Text and antibiotic fields read the column named by dbName through NullSafeString.
            return NullSafeString( reader[ dataFieldInfo[ fieldNumber ].dbName ] );
        }
        else if ( fieldType == FieldTypes.Date_ )
        {
            DateTime fieldDate = NullSafeDate( reader[ dataFieldInfo[ fieldNumber ].dbName ] );
            // DateTime.MinValue from NullSafeDate counts as no date and prints empty; other dates
            // use the same d-MMM-yyyy form used elsewhere in this class.
            if ( fieldDate != DateTime.MinValue ) return string.Format( fieldDate.ToString( "d-MMM-yyyy" ) );
        }
      }

      return string.Empty;
    } // DataFieldContentsText
  } // modReports
} // CALNEVIO
