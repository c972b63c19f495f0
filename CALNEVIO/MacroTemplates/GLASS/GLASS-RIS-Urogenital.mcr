Macro name = GLASS RIS - UROGENITAL
Laboratory = {GLASS laboratory file}
Study = RIS and test measurements (Rows = SEX {GLASS age} {GLASS date of admission})
Organisms = ngo
One per patient, unit = By patient, First isolate
Options, %RIS and test measurements: Combine test methods = True
Isolates: SPEC_TYPE = ug
{GLASS data files}
Output = SQLite file ({GLASS SQLite file})
