/*
 * Resolves an entered organism code into an Organism entry with a readable name and type, and
 * appends it to the caller's analysis array, writing the final code and name back through the ref
 * parameters. The code is checked first against Globals.s_organismTypes, then against a fixed set
 * of group codes, and last against the full organism table, where the user may be asked whether an
 * unknown code is correct. ExpandOrganisms takes such an Organism array, skips index 0, and turns
 * each entry into species codes with CodeLookup.FindSpecies, picking the search mode from the
 * code. It returns one list without blanks or duplicates. GetDrugResultValue rewrites a typed
 * result in place into one standard form and returns either a negative interpretation code, a
 * numeric value, or 0 with an emptied string.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using AMRIE.Library;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
  static partial class modAnalysisRoutines
  {
    /// <summary>
    /// Modifies an organism name and code from the PRM dictionary file into something more understandable.  It is checked against the CALNEVIO organism file, and modired to be formatted correctly, if necessary.
    /// It adds it to the list of organisms for which to analyze.
    /// </summary>
    /// <param name="TheOrganisms"></param>
    /// <param name="TheOrganismCode"></param>
    /// <param name="TheOrganismName"></param>
    /// <param name="IfUserMessage"></param>
    public static void AddOrganismToAnalysisList(ref TorroTec.Organism[] TheOrganisms, ref string TheOrganismCode, ref string TheOrganismName, ref bool IfUserMessage)
    {
      // A fresh organism is initialized before any field is set, so fields that no branch below
      // assigns keep their initial values.
      Organism theOrganism = new Organism();
      theOrganism.Initialize();

      string orgTempUpper = string.Empty;

      // An empty or null code returns at once; the array and the ref parameters are left
      // untouched.
      if (string.IsNullOrEmpty(TheOrganismCode))
        return;

      theOrganism.Code = TheOrganismCode;
      theOrganism.Name = TheOrganismName;
      // orgTempUpper is only the lookup key. Listed lower-case codes keep their case, so "eco" is
      // looked up as "eco" and only matches a type entry or later case spelled that way. "ebc" is
      // upper-cased both in the key and in the code itself. Every other code is upper-cased only
      // in the key, so "Abc" is looked up as "ABC" but keeps "Abc" as its code.
      switch (theOrganism.Code)
      {
        case "ana":
        case "gm+":
        case "gm-":
        case "par":
        case "gra":
        case "grb":
        case "grc":
        case "grd":
        case "eco":
        case "bcx":
          orgTempUpper = theOrganism.Code;
          break;
        case "scn":
        case "myc":
        case "fun":
        case "nfr":
        case "bs-":
        case "svi":
          orgTempUpper = theOrganism.Code;
          break;
        case "ebc":
          theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
          orgTempUpper = theOrganism.Code;
          break;
        default:
          orgTempUpper = theOrganism.Code.NullSafeUpperInvariant();
          break;
      }

      bool isOrgFound = false;
      // First can't fail here because Any has just confirmed a match; with duplicate codes the
      // earliest entry wins.
      if (Globals.s_organismTypes.Any(o => o.Code == orgTempUpper))
      {
        var theOrg = Globals.s_organismTypes.First(o => o.Code == orgTempUpper);
        theOrganism.Code = theOrg.Code;
        theOrganism.Name = theOrg.Name;
        // TypeValue becomes the position of the match in s_organismTypes, so it depends on the
        // order of that collection.
        theOrganism.TypeValue = Globals.s_organismTypes.ToList().IndexOf(theOrg);
        theOrganism.TypeString = theOrg.TypeString;
        isOrgFound = true;
      }
      if (isOrgFound == false)
      {
        // Fixed group codes get a name from Resources or DynamicTranslator and a TypeValue from
        // OrganismGroups; ALL and CMS get -1 instead of a group value.
        switch (orgTempUpper)
        {
          case "ALL":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.AllOrganisms;
            theOrganism.TypeValue = -1;
            break;
          case "EBC":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.Enterobacterales;
            theOrganism.TypeValue = OrganismGroups.GramNegativeOrganisms.TypeValue;
            break;
          case "NFR":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.NonfermentingGramNegativeRods;
            theOrganism.TypeValue = OrganismGroups.GramNegativeOrganisms.TypeValue;
            break;
          case "BS-":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.StreptococcusBetaHemolytic;
            theOrganism.TypeValue = OrganismGroups.GramPositiveOrganisms.TypeValue;
            break;
          case "SVI":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.StreptococcusViridans;
            theOrganism.TypeValue = OrganismGroups.GramPositiveOrganisms.TypeValue;
            break;
          case "SCN":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.StaphylococcusCoagulaseNegative;
            theOrganism.TypeValue = OrganismGroups.GramPositiveOrganisms.TypeValue;
            break;
          case "COF":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.CoryneformBacteria;
            theOrganism.TypeValue = OrganismGroups.GramPositiveOrganisms.TypeValue;
            break;
          case "GRA":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.SalmonellaSpGroupA;
            theOrganism.TypeValue = OrganismGroups.GramNegativeOrganisms.TypeValue;
            break;
          case "GRB":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.SalmonellaSpGroupB;
            theOrganism.TypeValue = OrganismGroups.GramNegativeOrganisms.TypeValue;
            break;
          case "GRC":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.SalmonellaSpGroupC;
            theOrganism.TypeValue = OrganismGroups.GramNegativeOrganisms.TypeValue;
            break;
          case "GRD":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.SalmonellaSpGroupD;
            theOrganism.TypeValue = OrganismGroups.GramNegativeOrganisms.TypeValue;
            break;
          case "MAX":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = DynamicTranslator.Organism("Mycobacterium avium complex");
            theOrganism.TypeValue = OrganismGroups.Mycobacteria.TypeValue;
            break;
          case "MTX":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = DynamicTranslator.Organism("Mycobacterium tuberculosis complex");
            theOrganism.TypeValue = OrganismGroups.Mycobacteria.TypeValue;
            break;
          case "SGM":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = DynamicTranslator.Organism("Other slow-growing Mycobacteria");
            theOrganism.TypeValue = OrganismGroups.Mycobacteria.TypeValue;
            break;
          case "RGM":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = DynamicTranslator.Organism("Other rapidly-growing Mycobacteria");
            theOrganism.TypeValue = OrganismGroups.Mycobacteria.TypeValue;
            break;
          case "ECO":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.AllEscherichiaColi;
            theOrganism.TypeValue = OrganismGroups.GramNegativeOrganisms.TypeValue;
            break;
          case "XXX":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.NoGrowthAndNegativeResults;
            theOrganism.TypeValue = OrganismGroups.OtherOrganisms.TypeValue;
            break;
          case "BCX":
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = DynamicTranslator.Organism("Burkholderia cepacia complex");
            theOrganism.TypeValue = OrganismGroups.GramNegativeOrganisms.TypeValue;
            break;
          case "CMS":
            // This is the code for "Common Commensal"
            theOrganism.Code = theOrganism.Code.NullSafeUpperInvariant();
            theOrganism.Name = Resources.CommonCommensals;
            theOrganism.TypeValue = -1;
            break;
          default:
            // MatchOrganism fills theOrganism by ref from s_allOrganismsTable and reports whether
            // it matched. The name is translated whether or not a match was found.
            bool isFound = CodeLookup.MatchOrganism(ref theOrganism, Globals.s_allOrganismsTable);
            theOrganism.Name = DynamicTranslator.Organism(theOrganism.Name);
            if (isFound)
            {
              // The type fields are copied into locals and back because C# can't pass a property
              // as a ref argument.
              int orgTypeValue = theOrganism.TypeValue;
              string orgTypeString = theOrganism.TypeString;
              CodeLookup.GetOrganismType(ref orgTypeValue, ref orgTypeString);
              theOrganism.TypeValue = orgTypeValue;
              theOrganism.TypeString = orgTypeString;
              // A code equal to its genus code keeps its entered case. A species code is
              // lower-cased, and ExpandOrganisms relies on this: it adds lower-case codes as they
              // stand and expands any other code as a genus.
              if (theOrganism.Code == theOrganism.GenusCode)
              {
                theOrganism.Name = DynamicTranslator.Organism(theOrganism.Name);
                break;
              }
              else
              {
                theOrganism.Code = theOrganism.Code.NullSafeLowerInvariant();
                TheOrganismCode = theOrganism.Code;
              }
            }
            else if (IfUserMessage)
            {
              string UserQuestion = theOrganism.Code + " -- " + Resources.ThisCodeIsNotInTheCALNEVIOOrganismList + "\r\n";
              UserQuestion += Resources.IsTheCodeCorrect;
              if (Interaction.MsgBox(UserQuestion, (MsgBoxStyle.YesNo | MsgBoxStyle.Critical | MsgBoxStyle.Question | MsgBoxStyle.DefaultButton2)) == MsgBoxResult.No)
              {
                TheOrganismCode = string.Empty; //no analyze this one
                return;
              }
            }
            break;
        }
      }

      // Whatever code the branches settled on, in whatever case, is written back to the caller.
      TheOrganismCode = theOrganism.Code;

      // GetUpperBound(0) + 2 equals the current length plus one, so an array of length 3 (upper
      // bound 2) grows to 4 and the new slot is index 3. TheOrganisms must not be null, or
      // GetUpperBound throws.
      Array.Resize(ref TheOrganisms, TheOrganisms.GetUpperBound(0) + 2);
  
      // The new slot is initialized before its fields are filled. Its name is passed through the
      // translator once more, and that final name is what TheOrganismName receives.
      TheOrganisms[TheOrganisms.GetUpperBound(0)].Initialize();
      TheOrganisms[TheOrganisms.GetUpperBound(0)].Code = theOrganism.Code;
      TheOrganisms[TheOrganisms.GetUpperBound(0)].Name = DynamicTranslator.Organism(theOrganism.Name);
      TheOrganismName = TheOrganisms[TheOrganisms.GetUpperBound(0)].Name;
      TheOrganisms[TheOrganisms.GetUpperBound(0)].GenusCode = theOrganism.GenusCode;
      TheOrganisms[TheOrganisms.GetUpperBound(0)].TypeValue = theOrganism.TypeValue;
      TheOrganisms[TheOrganisms.GetUpperBound(0)].TypeString = theOrganism.TypeString;
      TheOrganisms[TheOrganisms.GetUpperBound(0)].SetGroups(theOrganism.Groups);

    }

    /// <summary>
    /// Expand the org codes to include the species they cover.
    /// ALL will expand to all available organisms.
    /// </summary>
    /// <param name="organisms"></param>
    public static List<string> ExpandOrganisms(Organism[] organisms)
    {
      // Codes from every entry collect here, possibly repeated or blank; the list is cleaned just
      // before it is returned.
      List<string> listOf = new List<string>();
      // The loop starts at 1, so the entry at index 0 is never expanded.
      for (int ctr = 1, loopTo = organisms.Count() - 1; ctr <= loopTo; ctr++)
      {
        switch (organisms[ctr].Code ?? "")
        {
          case "ALL":
            {
              string left = "";
              string findString = "ALL";
              // ALL asks FindSpecies for every organism in s_currentOrganismsTable. The
              // tab-separated result is split into single codes.
              listOf.AddRange(CodeLookup.FindSpecies(ref left, ref findString, Globals.s_currentOrganismsTable, Globals.s_narmsLab).Split(Conversions.ToChar("\t")));
              break;
            }

          // Case guards compare against the OrganismGroups codes, with null turned into "" on both
          // sides. A matching entry is expanded by its TypeString in ORGTYPE mode.
          case var gramPositiveCode when gramPositiveCode == (OrganismGroups.GramPositiveOrganisms.Code ?? ""):
          case var gramNegativeCode when gramNegativeCode == (OrganismGroups.GramNegativeOrganisms.Code ?? ""):
          case var anaerobesCode when anaerobesCode == (OrganismGroups.Anaerobes.Code ?? ""):
          case var mycobacteriaCode when mycobacteriaCode == (OrganismGroups.Mycobacteria.Code ?? ""):
          case var fungiCode when fungiCode == (OrganismGroups.Fungi.Code ?? ""):
          case var parasitesCode when parasitesCode == (OrganismGroups.Parasites.Code ?? ""):
          case var otherBacteriaCode when otherBacteriaCode == (OrganismGroups.OtherBacteria.Code ?? ""):
          case var otherOrganismsCode when otherOrganismsCode == (OrganismGroups.OtherOrganisms.Code ?? ""):
            {
              listOf.AddRange(findSpecies().Split(Conversions.ToChar("\t")));
              break;
            }

          // Named groups are expanded in GROUP mode, using the entry's own code.
          case "EBC":
          case "NFR":
          case "BS-":
          case "SVI":
          case "SCN":
          case "BCX":
          case "COF":
          case "MAX":
          case "MTX":
          case "SGM":
          case "RGM":
          case "XXX":
            {
              listOf.AddRange(findSpecies1().Split(Conversions.ToChar("\t")));
              break;
            }

          // E. coli and the Salmonella group codes are expanded in SUB_GROUP mode.
          case "ECO":
          case "GRA":
          case "GRB":
          case "GRC":
          case "GRD":
            {
              listOf.AddRange(findSpecies2().Split(Conversions.ToChar("\t")));
              break;
            }

          // These codes are expanded in SPECIES mode rather than added as they stand.
          case "BSB":
          case "BSA":
          case "NME":
          case "HIN":
          case "CDF":
            {
              listOf.AddRange(findSpecies3().Split(Conversions.ToChar("\t")));
              break;
            }

          // CMS is expanded in COMMON_COMMENSAL mode.
          case "CMS":
            {
              listOf.AddRange(findSpecies4().Split(Conversions.ToChar("\t")));
              break;
            }

          default:
            {
              // A code that changes when lower-cased, such as "Abc", is treated as a genus and
              // expanded in GENUS mode. An all-lower-case code such as "abc" is added as it is.
              if ((organisms[ctr].Code.NullSafeLowerInvariant() ?? "") != (organisms[ctr].Code ?? ""))
              {
                listOf.AddRange(findSpecies5().Split(Conversions.ToChar("\t")));
              }
              else
              {
                listOf.Add(organisms[ctr].Code);
              }

              break;
            }
        }

        // Each local function captures organisms and ctr and passes one field plus a mode string
        // to FindSpecies. Whatever FindSpecies leaves in the first ref argument is copied back
        // into the current entry.
        string findSpecies()
        {
          string gpcServing = organisms[ctr].TypeString;
          string orgServing = "ORGTYPE";
          string returnVar = CodeLookup.FindSpecies(ref gpcServing, ref orgServing, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
          organisms[ctr].TypeString = gpcServing;
          return returnVar;
        }

        string findSpecies1()
        {
          string gpcServing = organisms[ctr].Code;
          string orgServing = "GROUP";
          string returnVar = CodeLookup.FindSpecies(ref gpcServing, ref orgServing, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
          organisms[ctr].Code = gpcServing;
          return returnVar;
        }

        string findSpecies2()
        {
          string gpcServing = organisms[ctr].Code;
          string orgServing = "SUB_GROUP";
          string returnVar = CodeLookup.FindSpecies(ref gpcServing, ref orgServing, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
          organisms[ctr].Code = gpcServing;
          return returnVar;
        }

        string findSpecies3()
        {
          string gpcServing = organisms[ctr].Code;
          string orgServing = "SPECIES";
          string returnVar = CodeLookup.FindSpecies(ref gpcServing, ref orgServing, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
          organisms[ctr].Code = gpcServing;
          return returnVar;
        }

        string findSpecies4()
        {
          string gpcServing = organisms[ctr].Code;
          string orgServing = "COMMON_COMMENSAL";
          string returnVar = CodeLookup.FindSpecies(ref gpcServing, ref orgServing, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
          organisms[ctr].Code = gpcServing;
          return returnVar;
        }

        string findSpecies5()
        {
          string gpcServing = organisms[ctr].Code;
          string orgServing = "GENUS";
          string returnVar = CodeLookup.FindSpecies(ref gpcServing, ref orgServing, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
          organisms[ctr].Code = gpcServing;
          return returnVar;
        }
      }

      // Blank pieces, such as those left by empty split segments, and repeated codes are removed
      // before the list is returned.
      listOf = listOf.Where(orgCode => !string.IsNullOrWhiteSpace(orgCode)).Distinct().ToList();
      return listOf;
    }

    /// <summary>
    /// Modifies the string value the user entered so it is consistent throughout the analysis, and returns the value of the result.
    /// Interpretations (S, I, R, SDD, NS and their "?" forms) are returned as negative codes.
    /// </summary>
    /// <param name="DrugResultString"></param>
    /// <param name="TestMethod"></param>
    /// <returns>The numeric value of the result, a negative code for an interpretation, or 0 if the result is not valid</returns>
    public static float GetDrugResultValue(ref string DrugResultString, Drug.TestCodes TestMethod)
    {
      // The input must not be null, or Trim throws. Surrounding spaces are dropped, text is
      // upper-cased, and a comma decimal becomes a dot, so " 0,5 " becomes "0.5".
      DrugResultString = DrugResultString.Trim().NullSafeUpperInvariant().Replace(",", ".");
      
      // Handle equivalent expressions of ≤≥ to <=>=
      DrugResultString = DrugResultString.Replace("=>", ">=").Replace("=<", "<=");
      // After this point only the ASCII forms "<=" and ">=" remain for the checks below.
      DrugResultString = DrugResultString.Replace("≤", "<=").Replace("≥", ">=");

      // An empty string yields '\0', which matches no case and fails the numeric test, so it ends
      // as "" with 0.
      char firstChar = (char)DrugResultString.FirstOrDefault();

      // Interpretation codes: S -1, I -2, R -3, ? -4, NS -5, R? -6, S? -7, I? -8, SDD -9, SDD?
      // -10, NS? -11.
      switch (firstChar)
      {
        // Any text starting with "?" collapses to "?".
        case '?':
          DrugResultString = "?";
          return -4;
        // Only exact "NS" or "NS?" is accepted. Other N text breaks out, fails the numeric test,
        // and is cleared with 0.
        case 'N': // NS or NS?
          if (DrugResultString == "NS")
          {
            DrugResultString = "NS";
            return -5;
          }
          else if (DrugResultString == "NS?")
          {
            DrugResultString = "NS?";
            return -11;
          }
          break;
        // Anything starting with R other than "R?" becomes "R", so "RES" returns -3.
        case 'R': // R or R?
          if (DrugResultString == "R?")
          {
            return -6;
          }
          DrugResultString = "R";
          return -3;
        case 'I': // I or I?
          if (DrugResultString == "I")
          {
            DrugResultString = "I";
            return -2;
          }
          else if (DrugResultString == "I?")
          {
            DrugResultString = "I?";
            return -8;
          }
          break;
        // S text that isn't exactly "S?", "SDD" or "SDD?" becomes "S", so "SD" returns -1.
        case 'S': // S or S? or SDD or SDD?
          if (DrugResultString == "S?")
          {
            DrugResultString = "S?";
            return -7;
          }
          else if (DrugResultString == "SDD")
          {
            DrugResultString = "SDD";
            return -9;
          }
          else if (DrugResultString == "SDD?")
          {
            DrugResultString = "SDD?";
            return -10;
          }
          DrugResultString = "S";
          return -1;
      }

      // Assume it's a numeric result if it begins with 0-9 or an expected symbol: . < = >
      if (('0' <= firstChar && firstChar <= '9') || firstChar == '.' || firstChar == '<' || firstChar == '=' || firstChar == '>')
      {
        // s_mic, indexed by the test method, picks the parsing rule: 0 for a diameter and 1 for an
        // MIC. Any other value falls through to the cleared result.
        switch (Globals.s_mic[(int)TestMethod])
        {
          case 0: // Diameter
            float dilution = 0;
            // A parsed value of 0 is raised to 6. Only values from 6 to 80 inclusive are kept, so
            // "25" returns 25 while "90" is cleared and returns 0.
            if (oz(ref DrugResultString, ref dilution) == true)
            {
              if (dilution == 0)
              {
                dilution = 6;
              }
              if ((6 <= dilution) && (dilution <= 80))
              {
                DrugResultString = dilution.ToInvariant();
                return dilution;
              }
            }
            break;

          case 1: // MIC two fold or one fold - allow <= or >= also
            float InterpretiveValue;
            string tempStr;
            // Strings.Mid is 1-based, so this takes the second character, which tells "<=" and
            // ">=" apart from "<" and ">".
            string NumericValue = Strings.Mid(DrugResultString, 2, 1);

            switch (firstChar)
            {
              // "<=0.5" gives 0.5. "<0.5" is halved to 0.25 and rewritten as "<=.25", because the
              // "#.###" format drops the leading zero and rounds to three decimals.
              case '<':
                {
                  float ResultValue;
                  if (NumericValue == "=")
                  {
                    tempStr = Strings.Mid(DrugResultString, 3); 
                    ResultValue = (float)Conversion.Val(tempStr); 
                    InterpretiveValue = (float)(Conversion.Val(tempStr)); 
                  }
                  else
                  {
                    tempStr = Strings.Mid(DrugResultString, 2); 
                    InterpretiveValue = (float)(Conversion.Val(tempStr) / 2.0); 
                    ResultValue = (float)(Conversion.Val(tempStr) / 2.0);
                  }
                  DrugResultString = string.Format(CultureInfo.InvariantCulture, "<={0:#.###}", ResultValue);
                  break;
                }

              // ">=8" keeps 8 as the returned value but writes ">4". ">8" returns 16 and writes
              // ">8". ">0.12" doubles to 0.24, which is then set to 0.25.
              case '>':
                {
                  float ResultValue;
                  if (NumericValue == "=")
                  {
                    tempStr = Strings.Mid(DrugResultString, 3); 
                    InterpretiveValue = (float)(Conversion.Val(tempStr)); 
                    ResultValue = (float)(Conversion.Val(tempStr) / 2.0);
                  }
                  else
                  {
                    tempStr = Strings.Mid(DrugResultString, 2); 
                    InterpretiveValue = (float)(Conversion.Val(tempStr) * 2.0); 
                    if (InterpretiveValue == 0.24f)
                      InterpretiveValue = 0.25f;
                    ResultValue = (float)(Conversion.Val(tempStr));
                  }
                  DrugResultString = string.Format(CultureInfo.InvariantCulture, ">{0:#.###}", ResultValue);
                  break;
                }

              // A leading "=" is dropped, so "=2" gives 2 and the string "2".
              case '=':
                tempStr = Strings.Mid(DrugResultString, 2); 
                InterpretiveValue = (float)(Conversion.Val(tempStr)); 
                DrugResultString = ((float)InterpretiveValue).ToInvariant();
                break;

              // The text starts with a digit or a dot. Val reads the leading number and stops at
              // the first character it can't use, so "2MG" gives 2.
              default:
                tempStr = DrugResultString; 
                InterpretiveValue = (float)(Conversion.Val(tempStr)); 
                DrugResultString = ((float)InterpretiveValue).ToInvariant();
                break;
            }

            // Only a positive number is returned. Val yields 0 when no number can be read, so
            // "<=X" or "0" falls through and the rewritten string is cleared below.
            if (Conversion.Val(tempStr) > 0)
            {
              return InterpretiveValue;
            }
            break;
        }
      }
      // Every path that returns no value ends here with an empty string and 0.
      DrugResultString = string.Empty;
      return 0f;
    }
  }
}
