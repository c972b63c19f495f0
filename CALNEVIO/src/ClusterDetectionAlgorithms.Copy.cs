/*
 * Maps each ClusterAnalysisMethod value to one of two texts: display text from the translated
 * Resources, or fixed text from NonTranslatedResources. It also lists the display texts of
 * thirteen methods in a fixed order. Both mappers handle the same thirteen cases, and any other
 * value throws ArgumentException. Callers that show the list and later need the enum back must
 * rely on the position in the array, since the array holds only text.
 */
using TorroTec;
using TorroTec.TorroTec_Resources;
using NonTranslatedResources = TorroTec.Properties.Resources.NonTranslatedResources;

namespace CALNEVIO
{
    internal class ClusterDetectionAlgorithms
    {
        /// <summary>
        /// Builds a new array on each call by running the translated mapper once per method. Index
        /// 0 is SpaceTimePermutation and index 12 is ExponentialWeightedMovingAverage. If the enum
        /// gains a value, it appears here only when it is added both to this list and to the switch
        /// below.
        /// </summary>
        public static string[] GetClusterDetectionAlgorithms()
        {
            return new string[] { MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.SpaceTimePermutation),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.SpaceTimePoisson),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.TemporalPoisson),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.SpaceTimeUniform),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.TemporalUniform),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.SpatialMultinomial),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.TemporalMultinomial),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.SpaceTimeMultinomial),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.CusumMild),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.CusumMedium),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.CusumUltra),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.MovingAverage),
                                  MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.ExponentialWeightedMovingAverage)
            };
        }

        /// <summary>
        /// Returns the user-facing name, which depends on the translated resource text. This is
        /// suited to display, not to storing or comparing against saved settings.
        /// </summary>
        public static string MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod method)
        {
            switch (method)
            {
                case ClusterAnalysisMethod.SpaceTimePermutation:
                    return Resources.SpaceTimePermutation;
                case ClusterAnalysisMethod.SpaceTimePoisson:
                    return Resources.SpaceTimePoisson;
                case ClusterAnalysisMethod.TemporalPoisson:
                    return Resources.TemporalPoisson;
                case ClusterAnalysisMethod.SpaceTimeUniform:
                    return Resources.SpaceTimeUniform;
                case ClusterAnalysisMethod.TemporalUniform:
                    return Resources.TemporalUniform;
                case ClusterAnalysisMethod.SpatialMultinomial:
                    return Resources.SpatialMultinomial;
                case ClusterAnalysisMethod.TemporalMultinomial:
                    return Resources.TemporalMultinomial;
                case ClusterAnalysisMethod.SpaceTimeMultinomial:
                    return Resources.SpaceTimeMultinomial;
                case ClusterAnalysisMethod.CusumMild:
                    return Resources.CusumMild;
                case ClusterAnalysisMethod.CusumMedium:
                    return Resources.CusumMedium;
                case ClusterAnalysisMethod.CusumUltra:
                    return Resources.CusumUltra;
                case ClusterAnalysisMethod.MovingAverage:
                    return Resources.MovingAverage;
                case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                    return Resources.ExponentialWeightedMovingAverage;
                default:
                    // Reached for any enum value not listed above, including integers cast to the
                    // enum. The message joins the translated "unknown method" text with the value,
                    // for example "<text>: '99'".
                    throw new System.ArgumentException(string.Format("{0}: '{1}'", Resources.UnknownClusterAnalysisMethod, method));
            }
        }

        /// <summary>
        /// Returns the same method as fixed text from NonTranslatedResources. This text does not
        /// change with the display language, so it fits files or macros that must read the same in
        /// every language.
        /// </summary>
        public static string MapClusterAnalysisMethodToMacroText(ClusterAnalysisMethod method)
        {
            switch (method)
            {
                case ClusterAnalysisMethod.SpaceTimePermutation:
                    return NonTranslatedResources.SpaceTimePermutation;
                case ClusterAnalysisMethod.SpaceTimePoisson:
                    return NonTranslatedResources.SpaceTimePoisson;
                case ClusterAnalysisMethod.TemporalPoisson:
                    return NonTranslatedResources.TemporalPoisson;
                case ClusterAnalysisMethod.SpaceTimeUniform:
                    return NonTranslatedResources.SpaceTimeUniform;
                case ClusterAnalysisMethod.TemporalUniform:
                    return NonTranslatedResources.TemporalUniform;
                case ClusterAnalysisMethod.SpatialMultinomial:
                    return NonTranslatedResources.SpatialMultinomial;
                case ClusterAnalysisMethod.TemporalMultinomial:
                    return NonTranslatedResources.TemporalMultinomial;
                case ClusterAnalysisMethod.SpaceTimeMultinomial:
                    return NonTranslatedResources.SpaceTimeMultinomial;
                case ClusterAnalysisMethod.CusumMild:
                    return NonTranslatedResources.CusumMild;
                case ClusterAnalysisMethod.CusumMedium:
                    return NonTranslatedResources.CusumMedium;
                case ClusterAnalysisMethod.CusumUltra:
                    return NonTranslatedResources.CusumUltra;
                case ClusterAnalysisMethod.MovingAverage:
                    return NonTranslatedResources.MovingAverage;
                case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                    return NonTranslatedResources.ExponentialWeightedMovingAverage;
                default:
                    // Although the mapping itself is untranslated, the error message still uses
                    // the translated Resources text, the same as the display mapper.
                    throw new System.ArgumentException(string.Format("{0}: '{1}'", Resources.UnknownClusterAnalysisMethod, method));
            }
        }
    }
}
