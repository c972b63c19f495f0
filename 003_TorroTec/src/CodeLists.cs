using System.Linq;

namespace TorroTec
{
	/// <summary>
	/// The standard code lists of the data fields (departments, location types, patient types), with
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
}
