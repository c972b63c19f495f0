/*
 * Renames the column headings of a MicroScan LabPro heading line to English by text replacement on
 * the caller's string, which is changed in place. The Spanish names always go first. Then one of
 * two Japanese sets runs, chosen by Globals.DoubleByteSystem, which SetupDefaults sets when the
 * current culture's ANSI code page is not single-byte. In the single-byte set the names are
 * literals replaced with Strings.Replace; in the other, each name is the string
 * MakeDoubleByteString returns for a list of numbers. Every pattern is a name between two copies
 * of the configured field delimiter, so a column not enclosed by delimiters is left as it is.
 */
using System;
using Microsoft.VisualBasic;

namespace BacLink
{
    static partial class ImportRoutines
    {
        /// <summary>
        /// Rewrites the heading of a MicroScan LabPro export in place: Spanish and Japanese column
        /// names become the English ones. Each name matches only whole, with a delimiter on both
        /// sides, and case-sensitively (FixMicroscanLabProHeader of the VB module).
        /// </summary>
        private static void FixMicroscanLabProHeader(ref string TheHeading)
        {

            // Read once from the configuration and wrapped around every pattern and replacement
            // below, so the English name keeps the delimiters that surrounded the local one. A
            // first or last column matches only when the heading itself starts or ends with the
            // delimiter.
            string FieldDelimiter = Globals.BaclinkConfig.ImportFile.FieldDelimiter;
            // Empty and never filled here; the same array is passed to every MakeDoubleByteString
            // call in the double-byte branch.
            int[] ByteArray = Array.Empty<int>();
            // Reused for every name in the double-byte branch and rebuilt just before each
            // Replace.
            string TempString;

            // Replace works left to right on non-overlapping matches, so when one name fills two
            // adjacent columns the shared delimiter is consumed by the first match and the second
            // copy stays untranslated, e.g. with ";" as delimiter ";Apellido;Apellido;" gives
            // ";Last Name;Apellido;".
            TheHeading = TheHeading.Replace(FieldDelimiter + "Apellido" + FieldDelimiter, FieldDelimiter + "Last Name" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "Nombre" + FieldDelimiter, FieldDelimiter + "First Name" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "ID del paciente" + FieldDelimiter, FieldDelimiter + "Patient ID" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "Fecha de muestra" + FieldDelimiter, FieldDelimiter + "Collect Date" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "Muestra" + FieldDelimiter, FieldDelimiter + "Source" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "Sexo" + FieldDelimiter, FieldDelimiter + "Gender" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "Fecha de nacimiento" + FieldDelimiter, FieldDelimiter + "Date of Birth" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "Institución" + FieldDelimiter, FieldDelimiter + "Institution" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "Servicio del aislamiento" + FieldDelimiter, FieldDelimiter + "Service" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "Origen" + FieldDelimiter, FieldDelimiter + "Specimen" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "Microorganismo" + FieldDelimiter, FieldDelimiter + "Organism" + FieldDelimiter);
            // This longer name is a pattern of its own, delimiters included, so it never overlaps
            // the Beta-lactamasa pattern on the next line, whose case also differs. None of the
            // English names produced here matches any later pattern, so the order of these lines
            // does not change the result.
            TheHeading = TheHeading.Replace(FieldDelimiter + "Beta-Lactamasa Espectro Ampliado" + FieldDelimiter, FieldDelimiter + "Extended Spectrum Beta-Lactamase" + FieldDelimiter);
            TheHeading = TheHeading.Replace(FieldDelimiter + "Beta-lactamasa" + FieldDelimiter, FieldDelimiter + "Beta-Lactamase" + FieldDelimiter);
            // Both branches rename to the same English headings; only the way the local names are
            // obtained differs. The Spanish replacements above have already run, so a heading that
            // mixes Spanish and Japanese names is converted in one call.
            if (!Globals.DoubleByteSystem)
            {
            //Last Name
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "ﾉｬ" + FieldDelimiter, FieldDelimiter + "Last Name" + FieldDelimiter);
            //First Name
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "・" + FieldDelimiter, FieldDelimiter + "First Name" + FieldDelimiter);
            //Patient ID
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "隕ﾄ-ID" + FieldDelimiter, FieldDelimiter + "Patient ID" + FieldDelimiter);
            //Source
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "・・" + FieldDelimiter, FieldDelimiter + "Source" + FieldDelimiter);
            //Gender
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "ﾉｽ・" + FieldDelimiter, FieldDelimiter + "Gender" + FieldDelimiter);
            //Date of Birth
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "ﾉｦ" + "\uE476" + "鍗" + "\uE366" + FieldDelimiter, FieldDelimiter + "Date of Birth" + FieldDelimiter);
            //Service
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "・" + "\uE743" + "鈐" + FieldDelimiter, FieldDelimiter + "Service" + FieldDelimiter);
            //Collect Date
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "・" + "\uE743" + "\uE366" + FieldDelimiter, FieldDelimiter + "Collect Date" + FieldDelimiter);
            //Specimen
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "蘒讎" + FieldDelimiter, FieldDelimiter + "Specimen" + FieldDelimiter);
            //Organism
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "・・" + FieldDelimiter, FieldDelimiter + "Organism" + FieldDelimiter);
            //Beta-Lactamase
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "・-粱祚秧竈・禺" + FieldDelimiter, FieldDelimiter + "Beta-Lactamase" + FieldDelimiter);
            //ESBL
                TheHeading = Strings.Replace(TheHeading, FieldDelimiter + "ESBL" + FieldDelimiter, FieldDelimiter + "Extended Spectrum Beta-Lactamase" + FieldDelimiter);
            }
            else
            {
            //last name
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 211, 89 });
                // Each pair of lines builds the name into TempString and then replaces it between
                // delimiters. No replacement depends on an earlier value of TempString, so one
                // pair can be removed or reordered without affecting the others.
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Last Name" + FieldDelimiter);
            //first name
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 13, 84 });
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "First Name" + FieldDelimiter);
            //Patient ID
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 163, 96, 5, 128, 73, 0, 68, 0 });
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Patient ID" + FieldDelimiter);
            //Source
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 80, 103, 153, 101 });
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Source" + FieldDelimiter);
            //Gender
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 39, 96, 37, 82 });
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Gender" + FieldDelimiter);
            //Date of Birth
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 31, 117, 116, 94, 8, 103, 229, 101 });
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Date of Birth" + FieldDelimiter);
            //Service
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 157, 79, 60, 152, 67, 81 });
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Service" + FieldDelimiter);
            //Collect Date
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 161, 99, 214, 83, 229, 101 });
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Collect Date" + FieldDelimiter);
            //Specimen
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 28, 105, 83, 79 });
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Specimen" + FieldDelimiter);
            //Organism
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 204, 131, 13, 84 });
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Organism" + FieldDelimiter);
            //Beta-Lactamase
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 178, 3, 45, 0, 233, 48, 175, 48, 191, 48, 222, 48, 252, 48, 188, 48 });
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Beta-Lactamase" + FieldDelimiter);
            //ESBL
                TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, new int[] { 0, 69, 0, 83, 0, 66, 0, 76, 0 });
                // Last step: TheHeading now holds the renamed heading, with its delimiters and any
                // unmatched columns exactly as they were read.
                TheHeading = TheHeading.Replace(FieldDelimiter + TempString + FieldDelimiter, FieldDelimiter + "Extended Spectrum Beta-Lactamase" + FieldDelimiter);
            }
        }
    }
}
