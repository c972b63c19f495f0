/*
 * Exposes three strings used by BacLink's conversion as static properties, each read from
 * ResourceManager by its own key in resourceCulture every time it is accessed.
 */
namespace TorroTec.TorroTec_Resources
{
    // The strings of Resources.resx that only BacLink's conversion uses.
    public partial class Resources
    {
        /// <summary>
        /// If the key is missing from the resources, GetString returns null.
        /// </summary>
        public static string ConversionInProgress => ResourceManager.GetString("ConversionInProgress", resourceCulture);

        public static string YouHaveNotDefinedAllOfTheAntibioticFields => ResourceManager.GetString("YouHaveNotDefinedAllOfTheAntibioticFields", resourceCulture);

        public static string YouShouldReturnToEditFormatFileStructureDataFields => ResourceManager.GetString("YouShouldReturnToEditFormatFileStructureDataFields", resourceCulture);
    }
}
