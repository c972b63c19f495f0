using System.Collections.Generic;
using System.IO;
using TorroTec;

namespace CALNEVIO.DataManipulationExtension
{
    static partial class ManipulationLibraryExtension
    {
        /// <summary>
        /// Merges the files into one output file, as ExportCALNEVIO_Data combines them, with the laboratory's data
        /// protection settings: patient information is protected only when encryptPatientInfo is set; the CAPTURA
        /// combination (combineCaptureAndPass2) protects fields by the CALNEVIO-CAPTURA convention. With emptyOutputTable
        /// an output file already there is replaced.
        /// </summary>
        /// <returns>Number of rows merged (or 0 when there was a problem)</returns>
        public static int MergeMultiple(this List<FileNameInfo> inputFiles, FileNameInfo outputFile, bool emptyOutputTable, bool encryptPatientInfo,
            string secretWord, HashSet<string> encryptedFields, HashSet<string> deletedFields, int encryptedFieldLength,
            bool includeUnderscoresInProtectedValue, bool hexadecimalProtectedValue, string ageProtection, string dateOfBirthProtection,
            string otherDateProtection, bool addOrSubtractDays, bool addDays, int shiftDays, bool combineCaptureAndPass2)
        {
            if (emptyOutputTable && File.Exists(outputFile.FullPath))
                File.Delete(outputFile.FullPath);
            return MergeMultiple(inputFiles, outputFile, null, null, false, encryptPatientInfo, secretWord, encryptedFields, deletedFields, encryptedFieldLength,
                includeUnderscoresInProtectedValue, hexadecimalProtectedValue, ageProtection, dateOfBirthProtection, otherDateProtection,
                addOrSubtractDays, addDays, shiftDays, combineCaptureAndPass2);
        }
    }
}
