using System;

namespace TorroTec.Properties.Resources
{
    /// <summary>
    /// Texts that are the same in every language: program, product, format and method names,
    /// addresses and links. The cluster-method and analysis-type texts are also written to and
    /// read from macro files, so they must not change.
    /// </summary>
    public static class NonTranslatedResources
    {
        public const string CALNEVIO = "CALNEVIO";
        public const string CALNEVIO_SoftwareTitle = "CALNEVIO";
        public const string BacLink_SoftwareTitle = "BacLink";
        public const string CALNEVIO_SQLite = "CALNEVIO SQLite";
        public const string CALNEVIOWebSite = "software.example";
        public const string HelpEmail = "help@software.example";
        public const string DrJalvetra = "Dr. Jalvetra";
        public const string DrJalvetraEmail = "jdoe@software.example";
        public const string SelvovexAndWomensHospital = "Selvovex and Women's Hospital";
        public const string SelvovexAddress = "100 Example Street";
        public const string BostonMa = "Boston, MA";
        public const string WHOAddress = "1211 Geneva 27";
        public const string WHONETSQLitePageLink = "https://software.example";

        /// <summary>Build date of this version, yyyy/MM/dd (read by Misc.GetBuildDate).</summary>
        public const string BuildDate = "2026/12/15";

        // file formats and programs
        public const string Access = "Access";
        public const string Excel = "Excel";
        public const string SQLite = "SQLite";
        public const string dBASE = "dBASE";
        public const string SaTScan = "SaTScan";
        public const string DHIS2 = "DHIS2";

        // surveillance networks and projects
        public const string AMASS = "AMASS";
        public const string AMRIS = "AMRIS";
        public const string CAPTURA = "CAPTURA";
        public const string CYRETIX = "CYRETIX";
        public const string DalmeRix = "DalmeRix";
        public const string EARSNet_CAESAR = "EARS-Net/CAESAR";
        public const string EARSVet = "EARS-Vet";
        public const string EGASP = "EGASP";
        public const string FlemingFund = "Fleming Fund";
        public const string GLASS = "GLASS";
        public const string HIPAA = "HIPAA";
        public const string INFECT_AMR = "INFECT-AMR";
        public const string PAHO_ReLAVRAPlus = "PAHO ReLAVRA+";
        public const string PrilaLia = "PrilaLia";
        public const string QUARIVAN = "QUARIVAN";
        public const string WHO_AWaRe = "WHO AWaRe";

        // test methods and units
        public const string DiskDiffusion = "Disk diffusion";
        public const string MIC = "MIC";
        public const string GradientDiffusion = "Gradient diffusion";
        public const string Millimeter = "mm";
        public const string MicrogramsPerMilliliter = "\u00B5g/mL";

        // cluster detection methods (same texts as the VB list g_ClusterDetectionAlgorithms)
        public const string SpaceTimePermutation = "Space-Time Permutation";
        public const string SpaceTimePoisson = "Space-Time Poisson";
        public const string TemporalPoisson = "Temporal Poisson";
        public const string SpaceTimeUniform = "Space-Time Uniform";
        public const string TemporalUniform = "Temporal Uniform";
        public const string SpatialMultinomial = "Spatial Multinomial";
        public const string TemporalMultinomial = "Temporal Multinomial";
        public const string SpaceTimeMultinomial = "Space-Time Multinomial";
        public const string CusumMild = "CUSUM-Mild";
        public const string CusumMedium = "CUSUM-Medium";
        public const string CusumUltra = "CUSUM-Ultra";
        public const string MovingAverage = "Moving average";
        public const string ExponentialWeightedMovingAverage = "Exponential weighted moving average";

        // cluster analysis types (the macro reader compares them in upper case)
        public const string Retrospective = "Retrospective";
        public const string Prospective = "Prospective";
        public const string SimulatedProspective = "Simulated prospective";

        /// <summary>
        /// An empty Microsoft Access database to copy for a new Access file. The template is
        /// Microsoft's file and is not shipped here; Access files cannot be made on this platform.
        /// </summary>
        public static byte[] EmptyAccessTemplate
        {
            get { throw new NotSupportedException("The empty Microsoft Access template is not available."); }
        }
    }
}
