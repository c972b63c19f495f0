/*
 * Holds one specimen's code, name and type number, each code and name alongside an English
 * counterpart, plus a set of boolean flags.
 */
namespace TorroTec
{
    public struct Specimen
    {
        public string SpecimenCode;
        public string SpecimenName;
        public string SpecimenCodeEnglish;
        public string SpecimenNameEnglish;
        public string SpecimenTypeNumber;
        public bool ShortList;
        public bool Primary;
        public bool GLASS;
        public bool Human;
        public bool Animal;
        public bool Food;
        public bool AnimalFeed;
        public bool Plant;
        public bool Environment;
        /// <summary>
        /// Resets only the five strings and Primary; ShortList and the other flags keep their
        /// current values, which are false on a default-constructed instance.
        /// </summary>
        public void Initialize()
        {
            SpecimenCode = string.Empty;
            SpecimenName = string.Empty;
            SpecimenCodeEnglish = string.Empty;
            SpecimenNameEnglish = string.Empty;
            SpecimenTypeNumber = string.Empty;
            Primary = false;
        }
    }
}
