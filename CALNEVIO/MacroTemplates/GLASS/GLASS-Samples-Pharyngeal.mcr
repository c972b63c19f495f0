Macro name = GLASS Samples - PHARYNGEAL
Laboratory = {GLASS laboratory file}
Study = Isolate listing summary (Rows = SEX {GLASS age} {GLASS date of admission})
Organisms = ALL
One per patient, unit = By patient, First isolate
Isolates: SPEC_TYPE = th
{GLASS data files}
Output = SQLite file ({GLASS SQLite file})
