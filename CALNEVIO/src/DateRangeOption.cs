/*
 * Where a cluster detection period starts or ends (ClusterAlertOptions.StartDateType and
 * EndDateType): at the first or last isolate of the data, or at the user's date.
 */
namespace CALNEVIO
{
    internal enum DateRangeOption
    {
        FromData = 0,
        UserDefined = 1,
    }
}
