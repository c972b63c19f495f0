Macro name = GLASS RIS - GENITAL
Laboratory = {GLASS laboratory file}
Study = RIS and test measurements (Rows = SEX {GLASS age} {GLASS date of admission})
Organisms = ngo
One per patient, unit = By patient, First isolate
Isolates: SPEC_TYPE = ge
{GLASS data files}
Output = SQLite file ({GLASS SQLite file})
