using System.Collections.Generic;
using System.Linq;

namespace TorroTec
{
	/// <summary>
	/// The standard code lists of the data fields (departments, locations, patients, specimens, animals, food), with
	/// their English descriptions translated by DynamicTranslator.CodeList. Every list starts with the
	/// blank "no reply" entry. A list is built once per language; ResetLanguage drops it after the user
	/// interface language changed. Each call returns a new array, so callers may change it.
	/// </summary>
	internal static class StandardCodeList
	{
		internal static CodeText[] Build(params string[] codesAndTexts)
		{
			var list = new CodeText[codesAndTexts.Length / 2 + 1];
			list[0] = new CodeText(string.Empty, string.Empty);
			for (int i = 0; i < codesAndTexts.Length / 2; i++)
			{
				list[i + 1] = new CodeText(codesAndTexts[2 * i], DynamicTranslator.CodeList(codesAndTexts[2 * i + 1]));
			}
			return list;
		}

		/// <summary>
		/// The blank entry followed by the entries of the full list with the given codes, in the order of the full list.
		/// </summary>
		internal static CodeText[] Subset(CodeText[] fullList, params string[] codes)
		{
			return fullList.Take(1).Concat(fullList.Skip(1).Where(c => codes.Contains(c.Code))).ToArray();
		}
	}

	public static class DepartmentTypes
	{
		private static CodeText[] s_defaultList;

		/// <summary>
		/// The built-in default departments; codePath (the folder of the code files) is not needed for them.
		/// </summary>
		public static CodeText[] DefaultList(string codePath)
		{
			s_defaultList ??= StandardCodeList.Build(
				"med", "Medicine", "sur", "Surgery", "icu", "Intensive care unit", "obg", "Obstetrics/Gynecology",
				"ped", "Pediatrics", "neo", "Neonatology", "eme", "Emergency", "out", "Outpatient", "com", "Community",
				"mix", "Mixed", "oth", "Other", "pic", "Pediatric ICU");
			return (CodeText[])s_defaultList.Clone();
		}

		public static void ResetLanguage()
		{
			s_defaultList = null;
		}
	}

	public static class LocationTypes
	{
		private static CodeText[] s_defaultList;

		/// <summary>
		/// The built-in location types; codePath (the folder of the code files) is not needed for them.
		/// </summary>
		public static CodeText[] DefaultList(string codePath)
		{
			s_defaultList ??= StandardCodeList.Build(
				"out", "Outpatient", "in", "Inpatient", "inx", "Inpatient (non-ICU)", "icu", "Intensive care unit",
				"int", "Intermediate care unit", "eme", "Emergency", "nur", "Nursing home", "com", "Community",
				"hos", "Other hospital", "lab", "Laboratory", "aba", "Abattoir", "vet", "Veterinary clinic",
				"far", "Farm", "fie", "Field", "sto", "Store/Market", "res", "Restaurant", "zoo", "Zoo",
				"mix", "Mixed", "unk", "Unknown", "oth", "Other");
			return (CodeText[])s_defaultList.Clone();
		}

		/// <summary>
		/// Places where human patients are seen.
		/// </summary>
		public static CodeText[] Human(string codePath)
		{
			return StandardCodeList.Subset(DefaultList(codePath), "out", "in", "inx", "icu", "int", "eme", "nur", "com", "hos", "lab", "mix", "unk", "oth");
		}

		/// <summary>
		/// Places where animals are sampled.
		/// </summary>
		public static CodeText[] Animal(string codePath)
		{
			return StandardCodeList.Subset(DefaultList(codePath), "lab", "aba", "vet", "far", "fie", "zoo", "mix", "unk", "oth");
		}

		/// <summary>
		/// Places where food is sampled.
		/// </summary>
		public static CodeText[] Food(string codePath)
		{
			return StandardCodeList.Subset(DefaultList(codePath), "lab", "aba", "far", "sto", "res", "mix", "unk", "oth");
		}

		public static void ResetLanguage()
		{
			s_defaultList = null;
		}
	}

	public static class PatientTypes
	{
		private static CodeText[] s_defaultList;

		public static CodeText[] DefaultList => (CodeText[])(s_defaultList ??= StandardCodeList.Build(
			"adu", "Adult", "ped", "Pediatric", "new", "Newborn", "ger", "Geriatric", "mix", "Mixed", "unk", "Unknown", "oth", "Other")).Clone();

		public static CodeText Adult => DefaultList.First(c => c.Code == "adu");

		public static CodeText Pediatric => DefaultList.First(c => c.Code == "ped");

		public static CodeText Newborn => DefaultList.First(c => c.Code == "new");

		/// <summary>
		/// The age-based types, for human patients.
		/// </summary>
		public static CodeText[] Human => StandardCodeList.Subset(DefaultList, "adu", "ped", "new", "ger", "mix", "unk", "oth");

		/// <summary>
		/// Animals have no age-based patient type.
		/// </summary>
		public static CodeText[] Animal => StandardCodeList.Subset(DefaultList, "mix", "unk", "oth");

		public static void ResetLanguage()
		{
			s_defaultList = null;
		}
	}

	public static class SexCategories
	{
		private static CodeText[] s_defaultList;

		/// <summary>
		/// The built-in sex codes; codePath (the folder of the code files) is not needed for them.
		/// </summary>
		public static CodeText[] DefaultList(string codePath)
		{
			s_defaultList ??= StandardCodeList.Build("m", "Male", "f", "Female", "o", "Other", "u", "Unknown");
			return (CodeText[])s_defaultList.Clone();
		}

		public static void ResetLanguage()
		{
			s_defaultList = null;
		}
	}
	public static class SpecimenReasons
	{
		private static CodeText[] s_defaultList;

		/// <summary>
		/// The built-in reasons for taking a specimen; codePath (the folder of the code files) is not needed for them.
		/// </summary>
		public static CodeText[] DefaultList(string codePath)
		{
			s_defaultList ??= StandardCodeList.Build(
				"cli", "Clinical diagnosis", "scr", "Screening", "sur", "Surveillance", "mon", "Monitoring",
				"out", "Outbreak investigation", "inf", "Infection control", "res", "Research", "unk", "Unknown", "oth", "Other");
			return (CodeText[])s_defaultList.Clone();
		}

		public static void ResetLanguage()
		{
			s_defaultList = null;
		}
	}

	public static class AnimalSpecies
	{
		private static CodeText[] s_defaultList;

		private static readonly string[] s_terrestrial = { "bov", "buf", "she", "goa", "swi", "hor", "don", "cam", "dog", "fel", "rab", "rod", "unk", "oth" };
		private static readonly string[] s_aerial = { "chi", "tur", "duc", "goo", "pgn", "qua", "ost", "unk", "oth" };
		private static readonly string[] s_aquatic = { "sal", "tro", "til", "car", "cfi", "shr", "oys", "mus", "unk", "oth" };

		/// <summary>
		/// The built-in animal species: terrestrial, then aerial (birds), then aquatic. With sortByText the
		/// entries after the blank one are in the order of their (translated) texts.
		/// codePath (the folder of the code files) is not needed for them.
		/// </summary>
		public static CodeText[] DefaultList(string codePath, bool sortByText = false)
		{
			s_defaultList ??= StandardCodeList.Build(
				"bov", "Cattle", "buf", "Buffalo", "she", "Sheep", "goa", "Goat", "swi", "Pig", "hor", "Horse",
				"don", "Donkey", "cam", "Camel", "dog", "Dog", "fel", "Cat", "rab", "Rabbit", "rod", "Rodent",
				"chi", "Chicken", "tur", "Turkey", "duc", "Duck", "goo", "Goose", "pgn", "Pigeon", "qua", "Quail", "ost", "Ostrich",
				"sal", "Salmon", "tro", "Trout", "til", "Tilapia", "car", "Carp", "cfi", "Catfish", "shr", "Shrimp",
				"oys", "Oyster", "mus", "Mussel", "unk", "Unknown", "oth", "Other");
			var list = (CodeText[])s_defaultList.Clone();
			if (sortByText)
			{
				System.Array.Sort(list, 1, list.Length - 1, Comparer<CodeText>.Create((a, b) => string.Compare(a.Text, b.Text, System.StringComparison.CurrentCulture)));
			}
			return list;
		}

		/// <summary>
		/// Birds.
		/// </summary>
		public static CodeText[] AerialList(string codePath)
		{
			return StandardCodeList.Subset(DefaultList(codePath), s_aerial);
		}

		/// <summary>
		/// Fish, crustaceans and molluscs.
		/// </summary>
		public static CodeText[] AquaticList(string codePath)
		{
			return StandardCodeList.Subset(DefaultList(codePath), s_aquatic);
		}

		/// <summary>
		/// Land animals.
		/// </summary>
		public static CodeText[] TerrestrialList(string codePath)
		{
			return StandardCodeList.Subset(DefaultList(codePath), s_terrestrial);
		}

		public static void ResetLanguage()
		{
			s_defaultList = null;
		}
	}
	public static class AnimalSpeciesGroup
	{
		private static CodeText[] s_defaultList;

		/// <summary>
		/// The built-in groups of animal species; codePath (the folder of the code files) is not needed for them.
		/// </summary>
		public static CodeText[] DefaultList(string codePath)
		{
			s_defaultList ??= StandardCodeList.Build(
				"rum", "Ruminants", "por", "Pigs", "equ", "Equines", "com", "Companion animals", "pou", "Poultry",
				"fis", "Fish", "crs", "Crustaceans", "mol", "Molluscs", "wil", "Wild animals", "unk", "Unknown", "oth", "Other");
			return (CodeText[])s_defaultList.Clone();
		}

		public static void ResetLanguage()
		{
			s_defaultList = null;
		}
	}

	public static class AnimalTypes
	{
		private static CodeText[] s_defaultList;

		/// <summary>
		/// The built-in animal types (production types); codePath (the folder of the code files) is not needed for them.
		/// </summary>
		public static CodeText[] DefaultList(string codePath)
		{
			s_defaultList ??= StandardCodeList.Build(
				"dai", "Dairy", "bee", "Beef", "vea", "Veal calves", "fat", "Fattening", "bre", "Breeding",
				"bro", "Broilers", "lay", "Laying hens", "aqu", "Aquaculture", "com", "Companion animal", "wil", "Wild animal",
				"zoo", "Zoo animal", "mix", "Mixed", "unk", "Unknown", "oth", "Other");
			return (CodeText[])s_defaultList.Clone();
		}

		public static void ResetLanguage()
		{
			s_defaultList = null;
		}
	}

	public static class MarketCategories
	{
		private static CodeText[] s_defaultList;

		/// <summary>
		/// The built-in places in the food chain where a food sample is taken; codePath (the folder of the
		/// code files) is not needed for them.
		/// </summary>
		public static CodeText[] DefaultList(string codePath)
		{
			s_defaultList ??= StandardCodeList.Build(
				"far", "Farm", "sla", "Slaughterhouse", "pro", "Processing plant", "who", "Wholesale", "ret", "Retail",
				"res", "Restaurant/Catering", "bor", "Border control (import)", "unk", "Unknown", "oth", "Other");
			return (CodeText[])s_defaultList.Clone();
		}

		public static void ResetLanguage()
		{
			s_defaultList = null;
		}
	}
}
