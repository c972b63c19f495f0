/*
 * Lists the cluster detection methods as display text and maps each ClusterAnalysisMethod value to
 * either a translated label or a fixed untranslated one. The list is built from the translated
 * mapping, so the two stay in step only through the enum cases both switches name. Adding a method
 * means a case in each switch and an entry in the list; a value missing from a switch throws at
 * runtime rather than failing to compile.
 */
using System;

namespace CALNEVIO
{
    internal class ClusterDetectionAlgorithms
    {

        /// <summary>
        /// Thirteen labels in the order written, so position 0 is the space-time permutation text
        /// and position 12 the exponentially weighted moving average text; a caller that turns a
        /// position back into a method depends on this order, not on the enum's numeric values.
        /// </summary>
        public static string[] GetClusterDetectionAlgorithms()
        {
            string[] algorithms = { MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.SpaceTimePermutation),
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
                                    MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod.ExponentialWeightedMovingAverage),
            };
            // A new array is built and every label looked up on each call, so changing the
            // returned array does not affect later calls.
            return algorithms;
        }

        /// <summary>
        /// Reads each label from the translated resources, so the result depends on the UI culture
        /// at the time of the call and two calls under different cultures can differ.
        /// </summary>
        public static string MapClusterAnalysisMethodToTranslatedText(ClusterAnalysisMethod method)
        {
            // No cases fall through; each returns at once, so the order of the cases has no
            // effect.
            switch (method)
            {
                case ClusterAnalysisMethod.SpaceTimePermutation:
                    return TorroTec.TorroTec_Resources.Resources.SpaceTimePermutation;
                case ClusterAnalysisMethod.SpaceTimePoisson:
                    return TorroTec.TorroTec_Resources.Resources.SpaceTimePoisson;
                case ClusterAnalysisMethod.TemporalPoisson:
                    return TorroTec.TorroTec_Resources.Resources.TemporalPoisson;

                case ClusterAnalysisMethod.SpaceTimeUniform:
                    return TorroTec.TorroTec_Resources.Resources.SpaceTimeUniform;
                case ClusterAnalysisMethod.TemporalUniform:
                    return TorroTec.TorroTec_Resources.Resources.TemporalUniform;

                case ClusterAnalysisMethod.SpatialMultinomial:
                    return TorroTec.TorroTec_Resources.Resources.SpatialMultinomial;
                case ClusterAnalysisMethod.TemporalMultinomial:
                    return TorroTec.TorroTec_Resources.Resources.TemporalMultinomial;
                case ClusterAnalysisMethod.SpaceTimeMultinomial:
                    return TorroTec.TorroTec_Resources.Resources.SpaceTimeMultinomial;

                case ClusterAnalysisMethod.CusumMild:
                    return TorroTec.TorroTec_Resources.Resources.CusumMild;
                case ClusterAnalysisMethod.CusumMedium:
                    return TorroTec.TorroTec_Resources.Resources.CusumMedium;
                case ClusterAnalysisMethod.CusumUltra:
                    return TorroTec.TorroTec_Resources.Resources.CusumUltra;

                case ClusterAnalysisMethod.MovingAverage:
                    return TorroTec.TorroTec_Resources.Resources.MovingAverage;
                case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                    return TorroTec.TorroTec_Resources.Resources.ExponentialWeightedMovingAverage;
                // Any value without a case, such as (ClusterAnalysisMethod)99, lands here; enum
                // formatting puts its name or, for an unnamed value, its number in the message,
                // giving "...: '99'".
                default:
                    throw new ArgumentException(TorroTec.TorroTec_Resources.Resources.UnknownClusterAnalysisMethod + ": '" + method + "'");
            }
        }

        /// <summary>
        /// Same cases as the translated mapping, but from the non-translated resources, so the
        /// result is the same under every UI culture; use it where the text must not vary with the
        /// user's language.
        /// </summary>
        public static string MapClusterAnalysisMethodToMacroText(ClusterAnalysisMethod method)
        {
            // Keep the case list identical to the one above; a method added to one switch but not
            // the other works in one place and throws in the other.
            switch (method)
            {
                case ClusterAnalysisMethod.SpaceTimePermutation:
                    return TorroTec.Properties.Resources.NonTranslatedResources.SpaceTimePermutation;
                case ClusterAnalysisMethod.SpaceTimePoisson:
                    return TorroTec.Properties.Resources.NonTranslatedResources.SpaceTimePoisson;
                case ClusterAnalysisMethod.TemporalPoisson:
                    return TorroTec.Properties.Resources.NonTranslatedResources.TemporalPoisson;

                case ClusterAnalysisMethod.SpaceTimeUniform:
                    return TorroTec.Properties.Resources.NonTranslatedResources.SpaceTimeUniform;
                case ClusterAnalysisMethod.TemporalUniform:
                    return TorroTec.Properties.Resources.NonTranslatedResources.TemporalUniform;

                case ClusterAnalysisMethod.SpatialMultinomial:
                    return TorroTec.Properties.Resources.NonTranslatedResources.SpatialMultinomial;
                case ClusterAnalysisMethod.TemporalMultinomial:
                    return TorroTec.Properties.Resources.NonTranslatedResources.TemporalMultinomial;
                case ClusterAnalysisMethod.SpaceTimeMultinomial:
                    return TorroTec.Properties.Resources.NonTranslatedResources.SpaceTimeMultinomial;

                case ClusterAnalysisMethod.CusumMild:
                    return TorroTec.Properties.Resources.NonTranslatedResources.CusumMild;
                case ClusterAnalysisMethod.CusumMedium:
                    return TorroTec.Properties.Resources.NonTranslatedResources.CusumMedium;
                case ClusterAnalysisMethod.CusumUltra:
                    return TorroTec.Properties.Resources.NonTranslatedResources.CusumUltra;

                case ClusterAnalysisMethod.MovingAverage:
                    return TorroTec.Properties.Resources.NonTranslatedResources.MovingAverage;
                case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                    return TorroTec.Properties.Resources.NonTranslatedResources.ExponentialWeightedMovingAverage;
                default:
                    // The error message itself still comes from the translated resources, so only
                    // the method text, not the message, is culture-independent.
                    throw new ArgumentException(TorroTec.TorroTec_Resources.Resources.UnknownClusterAnalysisMethod + ": '" + method + "'");
            }
        }
    }
}
