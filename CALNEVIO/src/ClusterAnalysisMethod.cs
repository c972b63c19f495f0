/*
 * Cluster detection methods. The first thirteen are in the order of
 * ClusterDetectionAlgorithms.GetClusterDetectionAlgorithms, as callers turn a list position into a
 * method and back.
 */
namespace CALNEVIO
{
    public enum ClusterAnalysisMethod
    {
        SpaceTimePermutation = 0,
        SpaceTimePoisson = 1,
        TemporalPoisson = 2,
        SpaceTimeUniform = 3,
        TemporalUniform = 4,
        SpatialMultinomial = 5,
        TemporalMultinomial = 6,
        SpaceTimeMultinomial = 7,
        CusumMild = 8,
        CusumMedium = 9,
        CusumUltra = 10,
        MovingAverage = 11,
        ExponentialWeightedMovingAverage = 12,
        Undefined,
        SaTScanBernoulli,
        SaTScanPoisson,
        TwoLevel,
        CUSUM,
        EWMA,
        FARRINGTON,
        ExactOBrienFleming,
        ExactOBrienFlemingIsolateOrderDependent,
        ExactOBrienFlemingIsolateOrderIndependent,
        ExactOBrienFlemingDateIsolateOrderDependentModel,
        ExactOBrienFlemingDateIsolateOrderIndependentModel,
    }
}
