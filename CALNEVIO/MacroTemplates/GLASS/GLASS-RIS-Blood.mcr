Macro name = GLASS RIS - BLOOD
Laboratory = {GLASS laboratory file}
Study = RIS and test measurements (Rows = SEX {GLASS age} {GLASS date of admission})
Organisms = ac-, eco, hin, kpn, nme, pae, sal, sau, spn
One per patient, unit = By patient, First isolate
Options, %RIS and test measurements: Combine test methods = True
Isolates: SPEC_TYPE = bl
{GLASS data files}
Output = SQLite file ({GLASS SQLite file})
