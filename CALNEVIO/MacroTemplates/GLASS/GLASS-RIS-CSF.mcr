Macro name = GLASS RIS - CSF
Laboratory = {GLASS laboratory file}
Study = RIS and test measurements (Rows = SEX {GLASS age} {GLASS date of admission})
Organisms = ac-, eco, hin, kpn, nme, pae, sau, spn
One per patient, unit = By patient, First isolate
Options, %RIS and test measurements: Combine test methods = True
Isolates: SPEC_TYPE = sf
{GLASS data files}
Output = SQLite file ({GLASS SQLite file})
