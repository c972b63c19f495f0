Macro name = GLASS RIS - URINE
Laboratory = {GLASS laboratory file}
Study = RIS and test measurements (Rows = SEX {GLASS age} {GLASS date of admission})
Organisms = eco, kpn
One per patient, unit = By patient, First isolate
Options, %RIS and test measurements: Combine test methods = True
Isolates: SPEC_TYPE = ur
{GLASS data files}
Output = SQLite file ({GLASS SQLite file})
