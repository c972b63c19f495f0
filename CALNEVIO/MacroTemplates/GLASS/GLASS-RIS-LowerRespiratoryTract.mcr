Macro name = GLASS RIS - LOWRESP
Laboratory = {GLASS laboratory file}
Study = RIS and test measurements (Rows = SEX {GLASS age} {GLASS date of admission})
Organisms = ac-, eco, hin, kpn, sau, spn
One per patient, unit = By patient, First isolate
Options, %RIS and test measurements: Combine test methods = True
Isolates: SPEC_TYPE = sp
{GLASS data files}
Output = SQLite file ({GLASS SQLite file})
