/*
 * Holds one isolate record for the study export. The record is filled from a data reader row and
 * read back through getters that turn stored values into export codes. The constructor walks the
 * class's own public properties by reflection and matches each by name to its export field maps in
 * DataFields.AllFields. It copies the first reader column that the caller says is present. Getters
 * map specimen, sex and organism codes through fixed tables or constants, cut free-text fields to
 * their export lengths, and pass susceptibility results through FormatMic. Reading anat fills
 * anatspc as a side effect, so anat must be read before anatspc.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Reflection;
using TorroTec;

namespace CALNEVIO.CALTELIO
{
	/// <summary>
	/// Isolate record in the study's export layout. Getters translate stored CALNEVIO codes into
	/// export codes and return empty strings rather than null.
	/// </summary>
	internal class Record
	{
		// ----------------------------------------------

		private static readonly Dictionary<string, string> s_specimenMap = new Dictionary<string, string>
		{
			{ "58", Constants.s_one },
			{ "34", Constants.s_two },
			{ "2",  Constants.s_three },
			{ "42", Constants.s_four }
		};

		/// <summary>
		/// Unlike the specimen map above, which matches keys exactly, this map ignores case, so "M"
		/// and "m" both give s_one.
		/// </summary>
		private static readonly Dictionary<string, string> s_sexMap = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase)
		{
			{ "m", Constants.s_one },
			{ "f", Constants.s_two },
			{ "u", Constants.s_nine }
		};

		// ----------------------------------------------

		public Record(IDataReader reader, Dictionary<string, int> readerDataFields)
		{
			List<string> coreProperties = new List<string>();

			// Only properties declared on Record itself that are public and per-instance are
			// considered, and each is filled at most once.
			foreach (PropertyInfo thisProperty in this.GetType().GetProperties(BindingFlags.DeclaredOnly | BindingFlags.Public | BindingFlags.Instance))
			{
				// A property takes part only if DataFields.AllFields has an entry under its exact
				// name; that entry lists one or more candidate source columns, tried in order.
				if (DataFields.AllFields.ContainsKey(thisProperty.Name))
				{
					foreach (ExportDataFieldMap ExportField in DataFields.AllFields[thisProperty.Name])
					{
						// readerDataFields says which CALNEVIO columns this reader returns; a map
						// whose column is absent is skipped so the next candidate can be tried.
						if (readerDataFields.ContainsKey(ExportField.CALNEVIO_Name))
						{
							object value = reader[ExportField.CALNEVIO_Name];

							// The first present column wins even when it holds DBNull: the loop
							// stops and the property keeps its default, so later candidates are
							// not consulted. Read-only properties such as anatspc are skipped the
							// same way.
							if (value == null || value == DBNull.Value || !thisProperty.CanWrite)
							{
								break;
							}
							else
							{
								// SetValue needs the column value to be assignable to the property
								// type, for example a DateTime column for date_c; a value of
								// another type makes it throw.
								thisProperty.SetValue(this, value);
								break;
							}
						}
					}
				}
				else
				{
					coreProperties.Add(thisProperty.Name);
				}
			}
		}

		// ----------------------------------------------

		private string _idCountry;

		public string id_country
		{
			get => _idCountry.NullSafeString();
			set => _idCountry = value;
		}

		private string _idLabo;

		public string id_labo
		{
			get => _idLabo.NullSafeString();
			set => _idLabo = value;
		}

		private string _idSite;

		public string id_site
		{
			get => _idSite.NullSafeString();
			set => _idSite = value;
		}

		private string _ptId;

		public string pt_id
		{
			get => _ptId.NullSafeString();
			set => _ptId = value;
		}

		private string _egaspId;

		public string egasp_id
		{
			get => _egaspId.NullSafeString();
			set => _egaspId = value;
		}

		private string _repeat;

		public string repeat
		{
			get => _repeat.NullSafeString();
			set => _repeat = value;
		}

		private DateTime _dateC;

		/// <summary>
		/// Date fields have no null form, so a date never filled by the constructor stays
		/// DateTime.MinValue.
		/// </summary>
		public DateTime date_c
		{
			get => _dateC;
			set => _dateC = value;
		}

		private string _anat;

		public string anat
		{
			get
			{
				// Blank or whitespace codes export as empty, and anatspc is left untouched.
				if (string.IsNullOrWhiteSpace(_anat)) return string.Empty;

				// Keys compare exactly, so "58" maps to s_one but " 58" or "058" falls through to
				// the numeric path below.
				if (s_specimenMap.ContainsKey(_anat)) return s_specimenMap[_anat];

				int specimenNumber = 0;
				// For an unmapped code such as "7", the number must index an existing entry of
				// Globals.s_specimens, from 1 up to Length - 1, with index 0 excluded. That
				// entry's English name then goes into anatspc. Codes that do not parse, or fall
				// outside that range, leave anatspc as it was.
				if (_anat.TryToInvariantInt(ref specimenNumber) && specimenNumber > 0 && specimenNumber < Globals.s_specimens.Length)
				{
					_anatspc = Globals.s_specimens[specimenNumber].SpecimenNameEnglish;
				}

				// Every non-blank code missing from the map returns s_five, whether or not anatspc
				// was set.
				return Constants.s_five; // Any other site of sample
			}
			set => _anat = value;
		}

		private string _anatspc;

		/// <summary>
		/// Has no setter, so the constructor never fills it; its only source is the anat getter.
		/// </summary>
		public string anatspc { get => _anatspc.NullSafeString(); }

		private string _sex;

		public string sex
		{
			// Values missing from the map, such as "x", are exported as stored rather than
			// converted.
			get => string.IsNullOrWhiteSpace(_sex) || !s_sexMap.ContainsKey(_sex) ? _sex.NullSafeString() : s_sexMap[_sex];
			set => _sex = value;
		}

		private string _giden;

		public string giden
		{
			get => _giden.NullSafeString();
			set => _giden = value;
		}

		private string _age;

		public string age
		{
			get => _age.NullSafeString();
			set => _age = value;
		}

		private string _ethnic;

		public string ethnic
		{
			get => _ethnic.NullSafeString();
			set => _ethnic = value;
		}

		private string _disur;

		public string disur
		{
			get => _disur.NullSafeString();
			set => _disur = value;
		}

		private string _disvg;

		public string disvg
		{
			get => _disvg.NullSafeString();
			set => _disvg = value;
		}

		private string _disan;

		public string disan
		{
			get => _disan.NullSafeString();
			set => _disan = value;
		}

		private string _disor;

		public string disor
		{
			get => _disor.NullSafeString();
			set => _disor = value;
		}

		private string _disns;

		public string disns
		{
			get => _disns.NullSafeString();
			set => _disns = value;
		}

		private string _painsex;

		public string painsex
		{
			get => _painsex.NullSafeString();
			set => _painsex = value;
		}

		private string _painabd;

		public string painabd
		{
			get => _painabd.NullSafeString();
			set => _painabd = value;
		}

		private string _paintest;

		public string paintest
		{
			get => _paintest.NullSafeString();
			set => _paintest = value;
		}

		private string _painur;

		public string painur
		{
			get => _painur.NullSafeString();
			set => _painur = value;
		}

		private string _painrec;

		public string painrec
		{
			get => _painrec.NullSafeString();
			set => _painrec = value;
		}

		private string _tenesmo;

		public string tenesmo
		{
			get => _tenesmo.NullSafeString();
			set => _tenesmo = value;
		}

		private string _arbleed;

		public string arbleed
		{
			get => _arbleed.NullSafeString();
			set => _arbleed = value;
		}

		private string _soart;

		public string soart
		{
			get => _soart.NullSafeString();
			set => _soart = value;
		}

		private string _sympoth;

		public string sympoth
		{
			get => _sympoth.NullSafeString();
			set => _sympoth = value;
		}

		private string _sympSpc;

		public string symp_spc
		{
			// Free-text fields are cut to the MaxLength of their matching DataFields entry, so the
			// export never carries more than that length.
			get => _sympSpc.NullSafeString().Truncate(DataFields.SymptomsOtherSpecified.MaxLength);
			set => _sympSpc = value;
		}

		private string _diag;

		public string diag
		{
			get => _diag.NullSafeString();
			set => _diag = value;
		}

		private string _othdiag;

		public string othdiag
		{
			get => _othdiag.NullSafeString().Truncate(DataFields.OtherDiagnosis.MaxLength);
			set => _othdiag = value;
		}

		private string _trmt1;

		public string trmt1
		{
			get => _trmt1.NullSafeString();
			set => _trmt1 = value;
		}

		private string _trmt1Oth;

		public string trmt1_oth
		{
			get => _trmt1Oth.NullSafeString().Truncate(DataFields.Treatment1_Other.MaxLength);
			set => _trmt1Oth = value;
		}

		private string _trmt2;

		public string trmt2
		{
			get => _trmt2.NullSafeString();
			set => _trmt2 = value;
		}

		private string _trmt2Oth;

		public string trmt2_oth
		{
			get => _trmt2Oth.NullSafeString().Truncate(DataFields.Treatment2_Other.MaxLength);
			set => _trmt2Oth = value;
		}

		private string _trmtout;

		public string trmtout
		{
			get => _trmtout.NullSafeString();
			set => _trmtout = value;
		}

		private string _fuvis;

		public string fuvis
		{
			get => _fuvis.NullSafeString();
			set => _fuvis = value;
		}

		private string _toc;

		public string toc
		{
			get => _toc.NullSafeString();
			set => _toc = value;
		}

		private string _toc2;

		public string toc2
		{
			get => _toc2.NullSafeString();
			set => _toc2 = value;
		}

		private string _antibiot;

		public string antibiot
		{
			get => _antibiot.NullSafeString();
			set => _antibiot = value;
		}

		private string _antibiotSpc;

		public string antibiot_spc
		{
			get => _antibiotSpc.NullSafeString().Truncate(DataFields.AbxUse2WeeksSpecified.MaxLength);
			set => _antibiotSpc = value;
		}

		private string _travel;

		public string travel
		{
			get => _travel.NullSafeString();
			set => _travel = value;
		}

		private string _sexwith;

		public string sexwith
		{
			get => _sexwith.NullSafeString();
			set => _sexwith = value;
		}

		private string _partN;

		public string part_n
		{
			get => _partN.NullSafeString();
			set => _partN = value;
		}

		private string _ethnic2;

		public string ethnic2
		{
			get => _ethnic2.NullSafeString();
			set => _ethnic2 = value;
		}

		private string _eth2spc;

		public string eth2spc
		{
			get => _eth2spc.NullSafeString();
			set => _eth2spc = value;
		}

		private string _vag;

		public string vag
		{
			get => _vag.NullSafeString();
			set => _vag = value;
		}

		private string _anal1;

		public string anal1
		{
			get => _anal1.NullSafeString();
			set => _anal1 = value;
		}

		private string _anal2;

		public string anal2
		{
			get => _anal2.NullSafeString();
			set => _anal2 = value;
		}

		private string _anal3;

		public string anal3
		{
			get => _anal3.NullSafeString();
			set => _anal3 = value;
		}

		private string _oral1;

		public string oral1
		{
			get => _oral1.NullSafeString();
			set => _oral1 = value;
		}

		private string _oral2;

		public string oral2
		{
			get => _oral2.NullSafeString();
			set => _oral2 = value;
		}

		private string _oral3;

		public string oral3
		{
			get => _oral3.NullSafeString();
			set => _oral3 = value;
		}

		private string _sti;

		public string sti
		{
			get => _sti.NullSafeString();
			set => _sti = value;
		}

		private string _guld;

		public string guld
		{
			get => _guld.NullSafeString();
			set => _guld = value;
		}

		private string _gwar;

		public string gwar
		{
			get => _gwar.NullSafeString();
			set => _gwar = value;
		}

		private string _chla;

		public string chla
		{
			get => _chla.NullSafeString();
			set => _chla = value;
		}

		private string _mgn;

		public string mgn
		{
			get => _mgn.NullSafeString();
			set => _mgn = value;
		}

		private string _hsv;

		public string hsv
		{
			get => _hsv.NullSafeString();
			set => _hsv = value;
		}

		private string _hiv;

		public string hiv
		{
			get => _hiv.NullSafeString();
			set => _hiv = value;
		}

		private string _lgv;

		public string lgv
		{
			get => _lgv.NullSafeString();
			set => _lgv = value;
		}

		private string _syph;

		public string syph
		{
			get => _syph.NullSafeString();
			set => _syph = value;
		}

		private string _trich;

		public string trich
		{
			get => _trich.NullSafeString();
			set => _trich = value;
		}

		private string _stioth;

		public string stioth
		{
			get => _stioth.NullSafeString();
			set => _stioth = value;
		}

		private string _stiothSpc;

		public string stioth_spc
		{
			get => _stiothSpc.NullSafeString();
			set => _stiothSpc = value;
		}

		private DateTime _dateR;

		public DateTime date_r
		{
			get => _dateR;
			set => _dateR = value;
		}

		private DateTime _dateGram;

		public DateTime date_gram
		{
			get => _dateGram;
			set => _dateGram = value;
		}

		private string _gram;

		public string gram
		{
			get => _gram.NullSafeString();
			set => _gram = value;
		}

		private string _specqual;

		public string specqual
		{
			get => _specqual.NullSafeString();
			set => _specqual = value;
		}

		private DateTime _dateCult;

		public DateTime date_cult
		{
			get => _dateCult;
			set => _dateCult = value;
		}

		private string _cult;

		public string cult
		{
			// Only the two organism codes in Constants map to export values; any other organism,
			// or none, exports as empty, so raw organism codes never pass through.
			get => _cult == Constants.s_ngoOrganismCode ? Constants.s_one :
				   _cult == Constants.s_xgoOrganismCode ? Constants.s_two :
				   string.Empty;
			set => _cult = value;
		}

		private string _specqual2;

		public string specqual2
		{
			get => _specqual2.NullSafeString();
			set => _specqual2 = value;
		}

		private DateTime _dateAst;

		public DateTime date_ast
		{
			get => _dateAst;
			set => _dateAst = value;
		}

		private string _retest;

		public string retest
		{
			get => _retest.NullSafeString();
			set => _retest = value;
		}

		private DateTime _dateConf;

		public DateTime date_conf
		{
			// The confirmation date is exported only when specqual2 reads as s_one; otherwise
			// MinValue is returned even if a date was stored.
			get => specqual2 == Constants.s_one ? _dateConf : DateTime.MinValue;
			set => _dateConf = value;
		}

		private string _naatNg;

		public string naat_ng
		{
			get => _naatNg.NullSafeString();
			set => _naatNg = value;
		}

		private string _cfm;

		public string cfm
		{
			// Each susceptibility result, including the _1 variants, is normalized by FormatMic on
			// every read, while the stored string itself stays unchanged.
			get => FormatMic(_cfm);
			set => _cfm = value;
		}

		private string _cfm1;

		public string cfm_1
		{
			get => FormatMic(_cfm1);
			set => _cfm1 = value;
		}

		private string _cro;

		public string cro
		{
			get => FormatMic(_cro);
			set => _cro = value;
		}

		private string _cro1;

		public string cro_1
		{
			get => FormatMic(_cro1);
			set => _cro1 = value;
		}

		private string _azm;

		public string azm
		{
			get => FormatMic(_azm);
			set => _azm = value;
		}

		private string _azm1;

		public string azm_1
		{
			get => FormatMic(_azm1);
			set => _azm1 = value;
		}

		private string _gen;

		public string gen
		{
			get => FormatMic(_gen);
			set => _gen = value;
		}

		private string _gen1;

		public string gen_1
		{
			get => FormatMic(_gen1);
			set => _gen1 = value;
		}

		private string _cip;

		public string cip
		{
			get => FormatMic(_cip);
			set => _cip = value;
		}

		private string _atbOth;

		public string atb_oth
		{
			// Antibiotic name fields are cut to their DataFields lengths, while their paired _mic
			// fields go through FormatMic.
			get => _atbOth.Truncate(DataFields.OtherAntibioticName.MaxLength);
			set => _atbOth = value;
		}

		private string _atbOthMic;

		public string atb_oth_mic
		{
			get => FormatMic(_atbOthMic);
			set => _atbOthMic = value;
		}

		private string _atbOth1;

		public string atb_oth1
		{
			get => _atbOth1.Truncate(DataFields.OtherAntibioticName1.MaxLength);
			set => _atbOth1 = value;
		}

		private string _atbOth1Mic;

		public string atb_oth1_mic
		{
			get => FormatMic(_atbOth1Mic);
			set => _atbOth1Mic = value;
		}

		// ----------------------------------------------

		/// <summary>
		/// Converts a MIC result into a standardized value based on EGASP regulations (Up/Down Leveling)
		/// </summary>
		private static string FormatMic(string inputValue)
		{
			// Blank or whitespace input exports as empty.
			if (string.IsNullOrWhiteSpace(inputValue)) return string.Empty;

			inputValue = inputValue.Trim();
			// The greater-than flag is taken before qualifiers are stripped, because only the
			// numeric part survives. "<" and "<=" results simply lose their qualifier; for
			// example, "<=0.25" goes on as 0.25 with no flag.
			bool reportAsGreaterThan = inputValue.StartsWith(">");

			// Parsing uses the invariant culture, so "0.5" is read the same on any locale. Text
			// that fails to parse, or that equals s_nineNineNineNineInt, is returned trimmed but
			// otherwise unchanged.
			if (decimal.TryParse(inputValue.NullSafeString().Replace("<", string.Empty).Replace("=", string.Empty).Replace(">", string.Empty), NumberStyles.Number, CultureInfo.InvariantCulture, out decimal numericValue) && numericValue != Constants.s_nineNineNineNineInt)
			{
				// Positive values are raised to the first entry of Constants.s_micValues that is
				// not below them. Values above every entry, and zero or negative values, keep
				// their parsed number.
				if (numericValue > 0 && Constants.s_micValues.Any(v => v.ToInvariantDecimal() >= numericValue))
				{
					// Find the smallest CALNEVIO MIC value that is >= the provided MIC
					numericValue = Constants.s_micValues.First(v => v.ToInvariantDecimal() >= numericValue).ToInvariantDecimal();
				}

				// Up-leveling happens after snapping: ">" results double the snapped value, so a
				// snapped 4 becomes 8. 0.064 is special-cased to 0.125 instead of 0.128.
				if (reportAsGreaterThan)
				{
					// Perform the EGASP rules where greater than but not interpretable results are up leveled
					if (numericValue == 0.064m) numericValue = 0.125m;
					else numericValue = numericValue * 2;
				}

				// The result is the number alone, without any <, = or > qualifier.
				return numericValue.ToInvariant();
			}

			return inputValue;
		}

		// ----------------------------------------------

		public delegate void MandatoryFieldMissingEventHandler(string fieldName, string patientID, string specimenNumber);

		/// <summary>
		/// Handlers receive the missing field's name together with the patient ID and specimen
		/// number of the record.
		/// </summary>
		public event MandatoryFieldMissingEventHandler MandatoryFieldMissing;
	}
}
