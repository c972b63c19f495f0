/*
 * Writes one parameter file for an external cluster-detection program. The file is a run of
 * bracketed sections, with semicolon comment lines and key=value lines in a fixed order. One
 * StreamWriter, opened in the temporary files folder, takes every line, and the finally block
 * releases it even when a write throws. Most values are constants. The rest come from the shared
 * Globals.s_analysisClusterDetectionOptions (method, analysis type, time unit, spatial size,
 * purely temporal flag, minimum cases) and from the arguments, which give file names, study dates,
 * the geography type, the meta-locations flag and the replication count. Only paths are written
 * here, so the case, coordinates, neighbors, meta location and population files they name are
 * produced elsewhere.
 */
using System;
using System.IO;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modSatScanRoutines
    {
        /// <summary>
        /// Writes the full parameter file for the external cluster-detection tool, overwriting any
        /// existing file of that name in the temporary files folder. Every section is always
        /// written; only a few keys depend on the analysis method, the analysis type or
        /// localGeoFileType, and the rest are fixed defaults.
        /// </summary>
        private static void SaTScanCreateParameterFileVersion_9_7_0(string theParameterFileName, string theCaseFileName,
            bool ifMetaLocations, int localGeoFileType, string theGeoFilePath,
            string theGeoFileName, string theGeoNeighborFilePath, string theGeoNeighborFileName,
            string theGeoMetaLocationFilePath, string theGeoMetaLocationFileName, string theOutputFileName,
            DateTime theStartDate, DateTime theEndDate, int theMaxTemporalSize, int theNumberOfIterations,
            string populationFilePath, string populationFileName)
        {
            // Receives the aggregation unit code chosen by the switch on AnalysisTimeUnit. Every
            // branch of that switch, default included, assigns it, so the compiler accepts its use
            // in TimeAggregationUnits.
            string stringTemp;
            // A local flag, not an argument. Its only use is to gate the PValueReportType key in
            // the Inference section.
            bool ifRiskEstimates;
            // Filled in just before the Run Options section from Environment.ProcessorCount. Its
            // value is written only to NumberParallelProcesses.
            int numParallelProcesses;
            // Declared outside the try so the finally block can reach it. Because it is assigned
            // before the try, a constructor failure such as a missing folder or a locked file
            // throws before the try starts, and nothing is left to dispose.
            StreamWriter parameterFileStream;

            ifRiskEstimates = true;

            // Passing false as the second argument truncates any existing file. The path is the
            // plain concatenation of the temporary files folder and the file name, so the folder
            // value must end with a separator.
            parameterFileStream = new StreamWriter(Globals.TemporaryFilesPath + theParameterFileName, false);
            // Every write from the header down to the System section sits inside this try. An
            // exception from any WriteLine leaves a partly written file on disk, but the file
            // handle is still released.
            try {
                // This header line records the build date and the macro file that drove the run,
                // so an output can be traced back to its settings.
                parameterFileStream.WriteLine(string.Format("; Parameter file generated with CALNEVIO (Build Date: {0}): {1}{2}", TorroTec.Misc.GetBuildDate().ToInvarientString("yyyy-MM-dd"), Globals.Analysis.MacroFilePath, Globals.Analysis.MacroFileName));

                // Each key below follows the same pattern: a semicolon comment line describing the
                // key, then the key itself. Blank lines separate the bracketed sections.
                parameterFileStream.WriteLine("[Input]");
                parameterFileStream.WriteLine(";case data filename");
                // Only a bare case file name is passed in. It gets the same folder prefix as the
                // parameter file, joined without an added separator, so the case file must sit in
                // that same temporary folder.
                parameterFileStream.WriteLine("CaseFile=" + Globals.TemporaryFilesPath + theCaseFileName);
                parameterFileStream.WriteLine(";control data filename");
                // No control file is used, but the key is still written with an empty value so the
                // section layout stays the same for every run.
                parameterFileStream.WriteLine("ControlFile=");
                parameterFileStream.WriteLine(";time precision (0=None, 1=Year, 2=Month, 3=Day, 4=Generic)");
                // Day precision is fixed for every run, so the dates in the case file are read at
                // day level. The aggregation unit chosen later can still be coarser, such as month
                // or year.
                parameterFileStream.WriteLine("PrecisionCaseTimes=3");
                parameterFileStream.WriteLine(";study period start date (YYYY/MM/DD)");
                // The dates must be in the tool's YYYY/MM/DD form, and ToSaTScanString produces
                // that format.
                parameterFileStream.WriteLine(string.Format("StartDate={0}", theStartDate.ToSaTScanString()));
                parameterFileStream.WriteLine(";study period end date (YYYY/MM/DD)");
                // The same end date is written again as ProspectiveStartDate in the Inference
                // section, so any change to how it is formatted affects both keys.
                parameterFileStream.WriteLine(string.Format("EndDate={0}", theEndDate.ToSaTScanString()));
                parameterFileStream.WriteLine(";population data filename");
                // Only the space-time Poisson method needs population data. For every other method
                // the key is written empty.
                if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson) {
                        // Path and name are joined exactly as given. populationFilePath must
                        // therefore end with its own separator: "data" plus "pop.pop" would become
                        // "datapop.pop".
                        parameterFileStream.WriteLine(string.Format("PopulationFile={0}{1}", populationFilePath, populationFileName));
                } else {
                    // The empty value keeps the key in place for the permutation, uniform,
                    // multinomial and temporal Poisson methods.
                    parameterFileStream.WriteLine("PopulationFile=");
                }
                parameterFileStream.WriteLine(";coordinate data filename");
                // Every method that has a spatial component points at the coordinates file. Purely
                // temporal methods reach the default branch and write an empty entry.
                switch (Globals.s_analysisClusterDetectionOptions.AnalysisMethod) {
                    // The five listed methods each write the same line. A new spatial method would
                    // need a case here and also in the matching method tests for location output,
                    // coordinate checking and the distance option further down.
                    case ClusterAnalysisMethod.SpaceTimePermutation:
                        parameterFileStream.WriteLine(string.Format("CoordinatesFile={0}{1}", theGeoFilePath, theGeoFileName));
                        break;
                    case ClusterAnalysisMethod.SpaceTimePoisson:
                        parameterFileStream.WriteLine(string.Format("CoordinatesFile={0}{1}", theGeoFilePath, theGeoFileName));
                        break;
                    case ClusterAnalysisMethod.SpaceTimeUniform:
                        parameterFileStream.WriteLine(string.Format("CoordinatesFile={0}{1}", theGeoFilePath, theGeoFileName));
                        break;
                    case ClusterAnalysisMethod.SpaceTimeMultinomial:
                        parameterFileStream.WriteLine(string.Format("CoordinatesFile={0}{1}", theGeoFilePath, theGeoFileName));
                        break;
                    case ClusterAnalysisMethod.SpatialMultinomial:
                        parameterFileStream.WriteLine(string.Format("CoordinatesFile={0}{1}", theGeoFilePath, theGeoFileName));
                        break;
                    default:
                        parameterFileStream.WriteLine("CoordinatesFile=");
                        break;
                }

                parameterFileStream.WriteLine(";use grid file? (y/n)");
                parameterFileStream.WriteLine("UseGridFile=n");
                parameterFileStream.WriteLine(";grid data filename");
                parameterFileStream.WriteLine("GridFile=");

                // Types 0 and 2 are written as Cartesian coordinates and type 1 as
                // latitude/longitude. Any other value leaves CoordinatesType out, so the tool
                // applies its own default.
                switch (localGeoFileType) {
                    // Worked case for type 2: this writes CoordinatesType=0, and later code writes
                    // UseNeighborsFile=y, UseMetaLocationsFile=y, OutputGoogleEarthKML=n and a
                    // distance limit of 1.
                    case 0:
                    case 2:
                        parameterFileStream.WriteLine(";coordinate type (0=Cartesian, 1=latitude/longitude)");
                        parameterFileStream.WriteLine("CoordinatesType=0");
                        break;
                    // Type 1 is the only value that also turns on KML output in the Output section
                    // and takes the distance limit of 200 in the Spatial Window section.
                    case 1:
                        parameterFileStream.WriteLine(";coordinate type (0=Cartesian, 1=latitude/longitude)");
                        parameterFileStream.WriteLine("CoordinatesType=1");
                        break;
                }
                // A blank line closes the Input section before the Analysis header. The same
                // pattern is repeated before each later section.
                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Analysis]");
                parameterFileStream.WriteLine(
                    ";analysis type (1=Purely Spatial, 2=Purely Temporal, 3=Retrospective Space-Time, 4=Prospective Space-Time, 5=Spatial Variation in Temporal Trends, 6=Prospective Purely Temporal)");
                // The analysis type number comes from the type and the method together. A purely
                // spatial or retrospective choice (windows anywhere in the study period) maps to 3
                // for space-time methods, 2 for temporal methods and 1 for the spatial multinomial
                // method. Prospective and simulated prospective (a prospective run per day) map to 4
                // for space-time methods and 6 for temporal ones. Any pairing not listed writes no
                // AnalysisType line at all.
                switch (Globals.s_analysisClusterDetectionOptions.AnalysisType) {
                    case ClusterAnalysisType.PurelySpatial:
                    case ClusterAnalysisType.Retrospective:
                        // The type number is picked from the method, not from the PurelySpatial
                        // choice itself. PurelySpatial with SpaceTimePoisson still writes 3, and
                        // PurelySpatial with TemporalUniform writes 2.
                        if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial) {
                            parameterFileStream.WriteLine("AnalysisType=3");
                        } else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalPoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial) {
                            // The three temporal methods reach this branch, and none of them is
                            // listed in the CoordinatesFile switch, so their runs also have an
                            // empty CoordinatesFile.
                            parameterFileStream.WriteLine("AnalysisType=2");
                        } else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial) {
                            parameterFileStream.WriteLine("AnalysisType=1");
                        }

                        break;
                    // Worked case: Prospective with TemporalMultinomial writes AnalysisType=6.
                    // Prospective with SpatialMultinomial matches neither inner test, so no
                    // AnalysisType line appears and the tool falls back on its own setting.
                    case ClusterAnalysisType.Prospective:
                    case ClusterAnalysisType.SimulatedProspective:
                        if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial) {
                            parameterFileStream.WriteLine("AnalysisType=4");
                        } else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalPoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial) {
                            parameterFileStream.WriteLine("AnalysisType=6");
                        }

                        break;
                }

                parameterFileStream.WriteLine(";model type (0=Discrete Poisson, 1=Bernoulli, 2=Space-Time Permutation, 3=Ordinal, 4=Exponential, 5=Normal, 6=Continuous Poisson, 7=Multinomial, 8=Rank, 9=UniformType)");
                // The model number must agree with the method: permutation uses 2, Poisson uses 0,
                // uniform uses 9, and all three multinomial methods use 7. Any other method writes
                // no ModelType line.
                if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation) {
                    // The permutation model uses no population data, which matches the empty
                    // PopulationFile written for this method in the Input section.
                    parameterFileStream.WriteLine("ModelType=2");
                } else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalPoisson) {
                    // Both Poisson methods share model 0. Only space-time Poisson also gets a
                    // population file, coordinates and spatial adjustment; temporal Poisson gets
                    // none of these.
                    parameterFileStream.WriteLine("ModelType=0");
                } else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalUniform) {
                    // Both uniform methods, space-time and temporal, share the last model number
                    // in the key's list.
                    parameterFileStream.WriteLine("ModelType=9");
                } else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial) {
                    parameterFileStream.WriteLine("ModelType=7");
                }

                parameterFileStream.WriteLine(
                    ";scan areas (1=High Rates(Poison,Bernoulli,STP); High Values(Ordinal,Normal); Short Survival(Exponential); Higher Trend(Poisson-SVTT), 2=Low Rates(Poison,Bernoulli,STP); Low Values(Ordinal,Normal); Long Survival(Exponential); Lower Trend(Poisson-SVTT), 3=Both Areas)");
                // The same scan direction is written for every method, so only high-rate or
                // high-value clusters are searched whatever model was chosen above.
                parameterFileStream.WriteLine("ScanAreas=1");

                parameterFileStream.WriteLine(";time aggregation units (0=None, 1=Year, 2=Month, 3=Day, 4=Generic)");

                // The unit codes "d", "m" and "yyyy" map to day 3, month 2 and year 1. Any other
                // value, including an empty one, falls back to day aggregation.
                switch ((string)Globals.s_analysisClusterDetectionOptions.AnalysisTimeUnit) {
                    case "d":
                        {
                            stringTemp = "3";
                            break;
                        }

                    case "m":
                        {
                            stringTemp = "2";
                            break;
                        }

                    case "yyyy":
                        {
                            stringTemp = "1";
                            break;
                        }

                    // Worked case: an unrecognised code such as "ww" lands here and writes
                    // TimeAggregationUnits=3. No error is raised for it.
                    default:
                        {
                            stringTemp = "3";
                            break;
                        }
                }

                parameterFileStream.WriteLine("TimeAggregationUnits=" + stringTemp);
                parameterFileStream.WriteLine(";time aggregation length (Positive Integer)");
                // With length fixed at 1, each interval is exactly one unit of the chosen type.
                // For example, "m" gives one-month intervals, and MaxTemporalSize is then counted
                // in months.
                parameterFileStream.WriteLine("TimeAggregationLength=1");
                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Output]");
                parameterFileStream.WriteLine(";analysis results output filename");
                // The results file goes into the same temporary folder as this parameter file.
                // Anything that later reads the results must combine the same folder prefix with
                // theOutputFileName.
                parameterFileStream.WriteLine("ResultsFile=" + Globals.TemporaryFilesPath + theOutputFileName);
                parameterFileStream.WriteLine(";output Google Earth KML file (y/n)");
                // Write instead of WriteLine leaves the line open, so the branch below appends y
                // or n and ends it. The same open-key pattern is used for several keys further
                // down.
                parameterFileStream.Write("OutputGoogleEarthKML=");
                // A KML file is requested only for latitude/longitude input, i.e. type 1, since
                // that is the only case that maps onto a globe view.
                if (localGeoFileType == 1) {
                    parameterFileStream.WriteLine("y");
                } else {
                    parameterFileStream.WriteLine("n");
                }

                parameterFileStream.WriteLine(";output shapefiles (y/n)");
                parameterFileStream.WriteLine("OutputShapefiles=n");
                parameterFileStream.WriteLine(";output cluster information in ASCII format? (y/n)");
                // Cluster information for each centroid is always requested in ASCII. The dBase
                // version is always off.
                parameterFileStream.WriteLine("MostLikelyClusterEachCentroidASCII=y");
                parameterFileStream.WriteLine(";output cluster information in dBase format? (y/n)");
                parameterFileStream.WriteLine("MostLikelyClusterEachCentroidDBase=n");
                parameterFileStream.WriteLine(";output cluster case information in ASCII format? (y/n)");
                parameterFileStream.Write("MostLikelyClusterCaseInfoEachCentroidASCII=");
                // Case detail output per cluster is turned on only for the multinomial methods.
                if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial) {
                    parameterFileStream.WriteLine("y");
                } else {
                    parameterFileStream.WriteLine("n");
                }

                parameterFileStream.WriteLine(";output cluster case information in dBase format? (y/n)");
                // The dBase version of case information is off for every method, including the
                // multinomial ones that turn on the ASCII version above.
                parameterFileStream.WriteLine("MostLikelyClusterCaseInfoEachCentroidDBase=n");

                parameterFileStream.WriteLine(";output location information in ASCII format? (y/n)");
                // Location reports and relaxed coordinate checking apply only to methods that have
                // a spatial component. Purely temporal methods turn both off.
                if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial) {
                    parameterFileStream.WriteLine("CensusAreasReportedClustersASCII=y");
                } else {
                    parameterFileStream.WriteLine("CensusAreasReportedClustersASCII=n");
                }

                parameterFileStream.WriteLine(";output location information in dBase format? (y/n)");
                // Location information is never requested in dBase form, whatever the method.
                parameterFileStream.WriteLine("CensusAreasReportedClustersDBase=n");
                // Relative risk output is off in both formats. The local ifRiskEstimates flag
                // plays no part here; it only controls the PValueReportType key.
                parameterFileStream.WriteLine(";output risk estimates in ASCII format? (y/n)");
                parameterFileStream.WriteLine("IncludeRelativeRisksCensusAreasASCII=n");
                parameterFileStream.WriteLine(";output risk estimates in dBase format? (y/n)");
                parameterFileStream.WriteLine("IncludeRelativeRisksCensusAreasDBase=n");

                parameterFileStream.WriteLine(";output simulated log likelihoods ratios in ASCII format? (y/n)");
                // Simulated log likelihood ratios are not saved in either format.
                parameterFileStream.WriteLine("SaveSimLLRsASCII=n");
                parameterFileStream.WriteLine(";output simulated log likelihoods ratios in dBase format? (y/n)");
                parameterFileStream.WriteLine("SaveSimLLRsDBase=n");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Multiple Data Sets]");
                parameterFileStream.WriteLine("; multiple data sets purpose type (0=Multivariate, 1=Adjustment)");
                // The purpose type is fixed at 0 for every method, and only one case file is named
                // in the Input section.
                parameterFileStream.WriteLine("MultipleDataSetsPurposeType=0");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Data Checking]");
                parameterFileStream.WriteLine(";study period data check (0=Strict Bounds, 1=Relaxed Bounds)");
                // Relaxed study period bounds are written for every method. The coordinate check
                // below, by contrast, depends on the method.
                parameterFileStream.WriteLine("StudyPeriodCheckType=1");
                parameterFileStream.WriteLine(";geographical coordinates data check (0=Strict Coordinates, 1=Relaxed Coordinates)");
                if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial) {
                    parameterFileStream.WriteLine("GeographicalCoordinatesCheckType=1");
                } else {
                    // The temporal methods get the strict setting, which goes with the empty
                    // CoordinatesFile written for them in the Input section.
                    parameterFileStream.WriteLine("GeographicalCoordinatesCheckType=0");
                }

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Spatial Neighbors]");
                parameterFileStream.WriteLine(";use neighbors file (y/n)");
                // Type 2 is the neighbors-based geography. It turns on both the neighbors file and
                // the meta locations file, and this must match the check further down. The file
                // names are written for every type, but the tool reads them only when the matching
                // flag is y.
                if (localGeoFileType != 2) {
                    parameterFileStream.WriteLine("UseNeighborsFile=n");
                } else {
                    parameterFileStream.WriteLine("UseNeighborsFile=y");
                }

                parameterFileStream.WriteLine(";neighbors file");
                // When the path and name arguments are empty strings, the key is written with an
                // empty value.
                parameterFileStream.WriteLine("NeighborsFilename=" + theGeoNeighborFilePath + theGeoNeighborFileName);
                parameterFileStream.WriteLine(";use meta locations file (y/n)");
                if (localGeoFileType != 2) {
                    parameterFileStream.WriteLine("UseMetaLocationsFile=n");
                } else {
                    parameterFileStream.WriteLine("UseMetaLocationsFile=y");
                }

                parameterFileStream.WriteLine(";meta locations file");
                parameterFileStream.WriteLine("MetaLocationsFilename=" + theGeoMetaLocationFilePath + theGeoMetaLocationFileName);
                parameterFileStream.WriteLine(";multiple coordinates type (0=OnePerLocation, 1=AtLeastOneLocation, 2=AllLocations)");
                // One coordinate per location is fixed for every geography type, including the
                // meta-locations type 2.
                parameterFileStream.WriteLine("MultipleCoordinatesType=0");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Spatial Window]");
                parameterFileStream.WriteLine(";maximum spatial size in population at risk (<=50%)");
                // The option value goes through string.Format unchanged and under the current
                // culture, so a non-integer value takes that culture's decimal separator. The
                // <=50% limit in the key comment is not applied here.
                parameterFileStream.WriteLine(string.Format("MaxSpatialSizeInPopulationAtRisk={0}", Globals.s_analysisClusterDetectionOptions.MaxSpatialSizeInPopulationAtRisk));
                parameterFileStream.WriteLine(";restrict maximum spatial size - max circle file? (y/n)");
                // The max circle option is off, so the size of 50 and the empty file name that
                // follow are fixed values, and no circle file is supplied.
                parameterFileStream.WriteLine("UseMaxCirclePopulationFileOption=n");
                parameterFileStream.WriteLine(";maximum spatial size in max circle population file (<=50%)");
                parameterFileStream.WriteLine("MaxSpatialSizeInMaxCirclePopulationFile=50");
                parameterFileStream.WriteLine(";maximum circle size filename");
                parameterFileStream.WriteLine("MaxCirclePopulationFile=");
                parameterFileStream.WriteLine(";restrict maximum spatial size - distance? (y/n)");

                // ifMetaLocations and localGeoFileType are separate inputs. Type 2 turns on the
                // meta locations file in the Spatial Neighbors section, but only ifMetaLocations
                // keeps the distance option off, so the caller has to keep the two consistent.
                parameterFileStream.Write("UseDistanceFromCenterOption=");
                // The non-short-circuit & evaluates both sides. The distance restriction applies
                // only to spatial methods, and only when meta locations are not in use, because
                // distance from a centre is not defined for meta locations.
                if (ifMetaLocations == false & (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial)) {
                    // Worked case: SpaceTimePoisson with ifMetaLocations false writes y. The same
                    // method with ifMetaLocations true, or TemporalPoisson with either value,
                    // writes n.
                    parameterFileStream.WriteLine("y");
                } else {
                    parameterFileStream.WriteLine("n");
                }

                parameterFileStream.WriteLine(";maximum spatial size in distance from center (positive integer)");
                // The distance is 1 in Cartesian units and 200 for latitude/longitude, where the
                // tool measures in kilometres. Any other type value writes no line.
                switch (localGeoFileType) {
                    case 0:
                    case 2:
                        parameterFileStream.WriteLine("MaxSpatialSizeInDistanceFromCenter=1");
                        break;
                    // Worked case: type 1, no meta locations and SpaceTimeUniform give
                    // UseDistanceFromCenterOption=y together with this limit of 200.
                    case 1:
                        parameterFileStream.WriteLine("MaxSpatialSizeInDistanceFromCenter=200");
                        break;
                }

                parameterFileStream.WriteLine(";include purely temporal clusters? (y/n)");
                parameterFileStream.Write("IncludePurelyTemporal=");
                // This key follows the options flag directly for every method. The matching
                // IncludePurelySpatial key in the Temporal Window section is fixed at n.
                if (Globals.s_analysisClusterDetectionOptions.IncludePurelyTemporal) {
                    parameterFileStream.WriteLine("y");
                } else {
                    parameterFileStream.WriteLine("n");
                }

                parameterFileStream.WriteLine(";window shape (0=Circular, 1=Elliptic)");
                // The window is always circular, yet the elliptic penalty below and the Elliptic
                // Scan section later are still written with fixed values.
                parameterFileStream.WriteLine("SpatialWindowShapeType=0");
                parameterFileStream.WriteLine(";elliptic non-compactness penalty (0=NoPenalty, 1=MediumPenalty, 2=StrongPenalty)");
                parameterFileStream.WriteLine("NonCompactnessPenalty=1");
                parameterFileStream.WriteLine(";isotonic scan (0=Standard, 1=Monotone)");
                parameterFileStream.WriteLine("IsotonicScan=0");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Temporal Window]");
                parameterFileStream.WriteLine(";minimum temporal cluster size (in time aggregation units)");
                // The minimum is one aggregation unit, so with day units a cluster as short as a
                // single day is allowed.
                parameterFileStream.WriteLine("MinimumTemporalClusterSize=1");
                parameterFileStream.WriteLine(";how max temporal size should be interpretted (0=Percentage, 1=Time)");
                // With interpretation 1, theMaxTemporalSize is counted in time aggregation units
                // rather than as a percentage. For example, 7 with day units caps a cluster at 7
                // days.
                parameterFileStream.WriteLine("MaxTemporalSizeInterpretation=1"); // 1 Time
                parameterFileStream.WriteLine(";maximum temporal cluster size.");
                // theMaxTemporalSize is written as the integer it was passed, with no lower or
                // upper bound applied here.
                parameterFileStream.WriteLine(string.Format("MaxTemporalSize={0}", theMaxTemporalSize));
                parameterFileStream.WriteLine(";include purely spatial clusters? (y/n)");
                // Purely spatial clusters are excluded for every method, SpatialMultinomial
                // included.
                parameterFileStream.WriteLine("IncludePurelySpatial=n");
                parameterFileStream.WriteLine(";temporal clusters evaluated (0=All, 1=Alive, 2=Flexible Window)");
                parameterFileStream.WriteLine("IncludeClusters=0");
                parameterFileStream.WriteLine(";flexible temporal window start range (YYYY/MM/DD,YYYY/MM/DD)");
                // These flexible-window ranges are placeholders only. IncludeClusters=0 means the
                // tool does not read them.
                parameterFileStream.WriteLine("IntervalStartRange=2000/1/1,2000/12/31");
                parameterFileStream.WriteLine(";flexible temporal window end range (YYYY/MM/DD,YYYY/MM/DD)");
                parameterFileStream.WriteLine("IntervalEndRange=2000/1/1,2000/12/31");

                // WriteLine() with no argument and WriteLine("") both write only a line
                // terminator, so the two forms used between sections give the same output.
                parameterFileStream.WriteLine();
                parameterFileStream.WriteLine("[Space And Time Adjustments]");
                parameterFileStream.WriteLine(";time trend adjustment type (0=None, 1=Nonparametric, 2=LogLinearPercentage, 3=CalculatedLogLinearPercentage, 4=TimeStratifiedRandomization, 5=CalculatedQuadraticPercentage)");
                // No time trend adjustment is requested. The percentage and trend type keys that
                // follow are written as 0.
                parameterFileStream.WriteLine("TimeTrendAdjustmentType=0");
                parameterFileStream.WriteLine(";time trend adjustment percentage (>-100)");
                parameterFileStream.WriteLine("TimeTrendPercentage=0");
                parameterFileStream.WriteLine(";time trend type - SVTT only (Linear=0, Quadratic=1)");
                parameterFileStream.WriteLine("TimeTrendType=0");
                parameterFileStream.WriteLine(";adjust for weekly trends, nonparametric");
                // Adjustment for weekly trends is off for every method.
                parameterFileStream.WriteLine("AdjustForWeeklyTrends=n");
                parameterFileStream.WriteLine(";spatial adjustments type (0=No Spatial Adjustment, 1=Spatially Stratified Randomization)");
                parameterFileStream.Write("SpatialAdjustmentType=");
                // Spatially stratified randomization is switched on only for space-time Poisson,
                // the one method here that loads a population file.
                if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson) {
                    parameterFileStream.WriteLine("1");
                } else {
                    parameterFileStream.WriteLine("0");
                }

                parameterFileStream.WriteLine(";use adjustments by known relative risks file? (y/n)");
                // No relative risk adjustment file is used, so the file name key right after stays
                // empty.
                parameterFileStream.WriteLine("UseAdjustmentsByRRFile=n");
                parameterFileStream.WriteLine(";adjustments by known relative risks file name (with HA Randomization=1)");
                parameterFileStream.WriteLine("AdjustmentsByKnownRelativeRisksFilename=");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Inference]");
                parameterFileStream.WriteLine(";p-value reporting type (Default p-value=0, Standard Monte Carlo=1, Early Termination=2, Gumbel p-value=3) ");
                // ifRiskEstimates is set to true at the top and never changed, so this line is
                // always written.
                if (ifRiskEstimates) {
                    parameterFileStream.WriteLine("PValueReportType=0");
                }

                parameterFileStream.WriteLine(";early termination threshold");
                // 999 replications get an early-termination threshold of 50; every other count
                // gets 500. The threshold is always written, even though PValueReportType=0 here
                // does not select early termination.
                if (theNumberOfIterations == 999) {
                    // Only the exact value 999 takes this smaller threshold.
                    parameterFileStream.WriteLine("EarlyTerminationThreshold=50");
                } else {
                    // Worked case: 9999, 99 or 0 replications all reach this branch and write a
                    // threshold of 500.
                    parameterFileStream.WriteLine("EarlyTerminationThreshold=500");
                }

                parameterFileStream.WriteLine(";report Gumbel p-values (y/n)");
                parameterFileStream.WriteLine("ReportGumbel=n");
                parameterFileStream.WriteLine(";Monte Carlo replications (0, 9, 999, n999)");
                // The replication count is written unchanged. The key comment lists 0, 9, 999 or a
                // value ending in 999, so the argument must already be one of those forms. For
                // example, 999 writes MonteCarloReps=999 together with the threshold of 50 above.
                parameterFileStream.WriteLine("MonteCarloReps=" + theNumberOfIterations.ToString());

                parameterFileStream.WriteLine(";adjust for earlier analyses(prospective analyses only)? (y/n)");
                // The value is fixed at n for every analysis type, including Prospective and
                // SimulatedProspective.
                parameterFileStream.WriteLine("AdjustForEarlierAnalyses=n");
                parameterFileStream.WriteLine(";prospective surveillance start date (YYYY/MM/DD)");
                // The prospective surveillance start is set to the study end date, so for
                // prospective runs only clusters that are still active at the end of the period
                // are evaluated.
                parameterFileStream.WriteLine(string.Format("ProspectiveStartDate={0}", theEndDate.ToSaTScanString()));

                parameterFileStream.WriteLine(";perform iterative scans? (y/n)");
                // Iterative scanning is off. The iteration limit of 10 and the p-value cutoff of
                // 0.05 are written only as fixed values.
                parameterFileStream.WriteLine("IterativeScan=n");
                parameterFileStream.WriteLine(";maximum iterations for iterative scan (0-32000)");
                parameterFileStream.WriteLine("IterativeScanMaxIterations=10");
                parameterFileStream.WriteLine(";max p-value for iterative scan before cutoff (0.000-1.000)");
                parameterFileStream.WriteLine("IterativeScanMaxPValue=0.05");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Border Analysis]");
                parameterFileStream.WriteLine(";calculate Oliveira's F");
                // These keys, like the temporal graph keys and ResultsTitle further down, are
                // written with spaces around the equals sign, unlike most keys in this file.
                parameterFileStream.WriteLine("CalculateOliveira = n");
                parameterFileStream.WriteLine(";number of bootstrap replications for Oliveira calculation (minimum=100, multiple of 100)");
                parameterFileStream.WriteLine("NumBootstrapReplications = 1000");
                parameterFileStream.WriteLine(";p-value cutoff for cluster's in Oliveira calculation (0.000-1.000)");
                parameterFileStream.WriteLine("OliveiraPvalueCutoff = 0.05");

                parameterFileStream.WriteLine();
                parameterFileStream.WriteLine("[Power Evaluation]");
                parameterFileStream.WriteLine(";perform power evaluation - Poisson only (y/n)");
                // Power evaluation is off, so every other key in this section is a fixed number or
                // an empty file name.
                parameterFileStream.WriteLine("PerformPowerEvaluation=n");
                parameterFileStream.WriteLine(";power evaluation method (0=Analysis And Power Evaluation Together, 1=Only Power Evaluation With Case File, 2=Only Power Evaluation With Defined Total Cases)");
                parameterFileStream.WriteLine("PowerEvaluationsMethod=0");
                parameterFileStream.WriteLine(";total cases in power evaluation");
                parameterFileStream.WriteLine("PowerEvaluationTotalCases=600");
                parameterFileStream.WriteLine(";critical value type (0=Monte Carlo, 1=Gumbel, 2=User Specified Values)");
                parameterFileStream.WriteLine("CriticalValueType=0");
                parameterFileStream.WriteLine(";power evaluation critical value .05 (> 0)");
                parameterFileStream.WriteLine("CriticalValue05=0");
                parameterFileStream.WriteLine(";power evaluation critical value .001 (> 0)");
                parameterFileStream.WriteLine("CriticalValue01=0");
                parameterFileStream.WriteLine(";power evaluation critical value .001 (> 0)");
                parameterFileStream.WriteLine("CriticalValue001=0");
                parameterFileStream.WriteLine(";power estimation type (0=Monte Carlo, 1=Gumbel)");
                parameterFileStream.WriteLine("PowerEstimationType=0");
                parameterFileStream.WriteLine(";number of replications in power step");
                parameterFileStream.WriteLine("NumberPowerReplications=1000");
                parameterFileStream.WriteLine(";power evaluation alternative hypothesis filename");
                parameterFileStream.WriteLine("AlternativeHypothesisFilename=");
                parameterFileStream.WriteLine(";power evaluation simulation method for power step (0=Null Randomization, 1=N/A, 2=File Import)");
                parameterFileStream.WriteLine("PowerEvaluationsSimulationMethod=0");
                parameterFileStream.WriteLine(";power evaluation simulation data source filename");
                parameterFileStream.WriteLine("PowerEvaluationsSimulationSourceFilename=");
                parameterFileStream.WriteLine(";report power evaluation randomization data from power step (y/n)");
                parameterFileStream.WriteLine("ReportPowerEvaluationSimulationData=n");
                parameterFileStream.WriteLine(";power evaluation simulation data output filename");
                parameterFileStream.WriteLine("PowerEvaluationsSimulationOutputFilename=");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Spatial Output]");
                parameterFileStream.WriteLine(";automatically launch Google Earth - gui only (y/n)");
                // This is y for every run, but its own comment limits it to the GUI. A KML file is
                // produced only when the Output section sets OutputGoogleEarthKML to y, which
                // happens for localGeoFileType 1.
                parameterFileStream.WriteLine("LaunchKMLViewer=y");
                parameterFileStream.WriteLine(";create compressed KMZ file instead of KML file (y/n)");
                parameterFileStream.WriteLine("CompressKMLtoKMZ=n");
                parameterFileStream.WriteLine(";whether to include cluster locations kml output (y/n)");
                parameterFileStream.WriteLine("IncludeClusterLocationsKML=y");
                parameterFileStream.WriteLine(";threshold for generating separate kml files for cluster locations (positive integer)");
                parameterFileStream.WriteLine("ThresholdLocationsSeparateKML=1000");
                parameterFileStream.WriteLine(";report hierarchical clusters (y/n)");
                // Hierarchical secondary clusters are reported using criterion 0, under which
                // reported clusters may not overlap geographically.
                parameterFileStream.WriteLine("ReportHierarchicalClusters=y");
                parameterFileStream.WriteLine(";criteria for reporting secondary clusters(0=NoGeoOverlap, 1=NoCentersInOther, 2=NoCentersInMostLikely,  3=NoCentersInLessLikely, 4=NoPairsCentersEachOther, 5=NoRestrictions)");
                parameterFileStream.WriteLine("CriteriaForReportingSecondaryClusters=0");

                parameterFileStream.WriteLine(";report gini clusters (y/n)");
                // Gini cluster reporting is off, so the maxima stops, the p-value cutoff and the
                // coefficient flag below are fixed values.
                parameterFileStream.WriteLine("ReportGiniClusters=n");
                parameterFileStream.WriteLine(";gini index cluster reporting type (0=optimal index only, 1=all values)");
                parameterFileStream.WriteLine("GiniIndexClusterReportingType=0");
                parameterFileStream.WriteLine(";spatial window maxima stops (comma separated decimal values[<=50%] )");
                parameterFileStream.WriteLine("SpatialMaxima=1,2,3,4,5,6,8,10,12,15,20,25,30,40,50");
                parameterFileStream.WriteLine(";max p-value for clusters used in calculation of index based coefficients (0.000-1.000)");
                parameterFileStream.WriteLine("GiniIndexClustersPValueCutOff=0.05");
                parameterFileStream.WriteLine(";report gini index coefficents to results file (y/n)");
                parameterFileStream.WriteLine("ReportGiniIndexCoefficents=n");

                parameterFileStream.WriteLine(";restrict reported clusters to maximum geographical cluster size? (y/n)");
                // All restrictions on reported cluster size are off. Their _Reported values repeat
                // fixed defaults: 50 for population and 1 for distance.
                parameterFileStream.WriteLine("UseReportOnlySmallerClusters=n");
                parameterFileStream.WriteLine(";maximum reported spatial size in population at risk (<=50%)");
                parameterFileStream.WriteLine("MaxSpatialSizeInPopulationAtRisk_Reported=50");
                parameterFileStream.WriteLine(";restrict maximum reported spatial size - max circle file? (y/n)");
                parameterFileStream.WriteLine("UseMaxCirclePopulationFileOption_Reported=n");
                parameterFileStream.WriteLine(";maximum reported spatial size in max circle population file (<=50%)");
                parameterFileStream.WriteLine("MaxSizeInMaxCirclePopulationFile_Reported=50");
                parameterFileStream.WriteLine(";restrict maximum reported spatial size - distance? (y/n)");
                parameterFileStream.WriteLine("UseDistanceFromCenterOption_Reported=n");
                parameterFileStream.WriteLine(";maximum reported spatial size in distance from center (positive integer)");
                parameterFileStream.WriteLine("MaxSpatialSizeInDistanceFromCenter_Reported=1");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Temporal Output]");
                parameterFileStream.WriteLine(";output temporal graph HTML file (y/n)");
                // No HTML temporal graph is produced. The report type, cluster count and cutoff
                // keys keep fixed values.
                parameterFileStream.WriteLine("OutputTemporalGraphHTML=n");
                parameterFileStream.WriteLine(";temporal graph cluster reporting type (0=Only most likely cluster, 1=X most likely clusters, 2=Only significant clusters)");
                parameterFileStream.WriteLine("TemporalGraphReportType = 0");
                parameterFileStream.WriteLine(";number of most likely clusters to report in temporal graph (positive integer)");
                parameterFileStream.WriteLine("TemporalGraphMostMLC = 1");
                parameterFileStream.WriteLine(";significant clusters p-value cutoff to report in temporal graph (0.000-1.000)");
                parameterFileStream.WriteLine("TemporalGraphSignificanceCutoff = 0.05");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Other Output]");
                parameterFileStream.WriteLine(";report critical values for .01 and .05? (y/n)");
                parameterFileStream.WriteLine("CriticalValue=n");
                parameterFileStream.WriteLine(";report cluster rank (y/n)");
                parameterFileStream.WriteLine("ReportClusterRank=n");
                parameterFileStream.WriteLine(";print ascii headers in output files (y/n)");
                // Column headers are printed, so anything that reads the ASCII outputs must skip a
                // header row.
                parameterFileStream.WriteLine("PrintAsciiColumnHeaders=y");
                parameterFileStream.WriteLine(";user-defined title for results file");
                // The results title is left empty for every run.
                parameterFileStream.WriteLine("ResultsTitle =");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Elliptic Scan]");
                parameterFileStream.WriteLine(";elliptic shapes - one value for each ellipse (comma separated decimal values)");
                parameterFileStream.WriteLine("EllipseShapes=1.5,2,3,4,5");
                parameterFileStream.WriteLine(";elliptic angles - one value for each ellipse (comma separated integer values)");
                parameterFileStream.WriteLine("EllipseAngles=4,6,9,12,15");

                parameterFileStream.WriteLine("");
                parameterFileStream.WriteLine("[Power Simulations]");
                parameterFileStream.WriteLine(";simulation methods (0=Null Randomization, 1=N/A, 2=File Import)");
                // Null randomization is used with no simulation input or output files, and
                // printing of simulated data is off.
                parameterFileStream.WriteLine("SimulatedDataMethodType=0");
                parameterFileStream.WriteLine(";simulation data input file name (with File Import=2)");
                parameterFileStream.WriteLine("SimulatedDataInputFilename=");
                parameterFileStream.WriteLine(";print simulation data to file? (y/n)");
                parameterFileStream.WriteLine("PrintSimulatedDataToFile=n");
                parameterFileStream.WriteLine(";simulation data output filename");
                parameterFileStream.WriteLine("SimulatedDataOutputFilename=");

                parameterFileStream.WriteLine("");
            // ProcessorCount - 1 leaves one core free for the rest of the application while the
            // tool runs. On a single-core machine this gives 0, which the key's own comment reads
            // as "all processors", so the spare core is not kept there.
            numParallelProcesses  = Environment.ProcessorCount - 1;

            // The process count computed just above is written under this header. For example, an
            // 8-core machine writes NumberParallelProcesses=7.
            parameterFileStream.WriteLine("[Run Options]");

                // Determine the number of processors on the system
                parameterFileStream.WriteLine(";number of parallel processes to execute (0=All Processors, x=At Most X Processors)");
                // The invariant formatting keeps the number free of culture-specific digits or
                // grouping, so the tool can parse it.
                parameterFileStream.WriteLine( string.Format("NumberParallelProcesses={0}", numParallelProcesses.ToInvariant()));
                parameterFileStream.WriteLine(";suppressing warnings? (y/n)");
                // Warnings from the tool are kept, and no entry goes to its history file.
                parameterFileStream.WriteLine("SuppressWarnings=n");
                parameterFileStream.WriteLine(";log analysis run to history file? (y/n)");
                parameterFileStream.WriteLine("LogRunToHistoryFile=n");
                parameterFileStream.WriteLine(";analysis execution method  (0=Automatic, 1=Successively, 2=Centrically)");
                // Execution type 0 is written for every run.
                parameterFileStream.WriteLine("ExecutionType=0");
                parameterFileStream.WriteLine();

                parameterFileStream.WriteLine("[Cluster Restrictions]");
                // Only high-rate clusters are scanned, because ScanAreas=1 is fixed above, so this
                // minimum case count is the one that applies.
                parameterFileStream.WriteLine(";minimum cases in high clusters (positive integer)");
                // MinimumNumberOfCases is written unchanged through string.Format. For example, 3
                // writes MinimumCasesInHighRateClusters=3.
                parameterFileStream.WriteLine(string.Format("MinimumCasesInHighRateClusters={0}", Globals.s_analysisClusterDetectionOptions.MinimumNumberOfCases));
                parameterFileStream.WriteLine();

                parameterFileStream.WriteLine("[System]");
                parameterFileStream.WriteLine(";system setting - do not modify");
                // The version key tells the tool which parameter layout to expect, and it must
                // match the 9.7.0 layout written by this method.
                parameterFileStream.WriteLine("Version=9.7.0");
                // A final line terminator ends the System section, which is the last one in the
                // file.
                parameterFileStream.WriteLine();

            } finally {
                // Dispose flushes the writer's buffer and closes the file, so the parameter file
                // is complete on disk only after this runs. Start the external program only after
                // this method returns.
                if (parameterFileStream != null)
                    parameterFileStream.Dispose();
            }
        }
    }
}
