Macro name = GLASS RIS - STOOL
Laboratory = {GLASS laboratory file}
Study = RIS and test measurements (Rows = SEX {GLASS age} {GLASS date of admission})
Organisms = sal, shi
One per patient, unit = By patient, First isolate
Options, %RIS and test measurements: Combine test methods = True
Isolates: SPEC_TYPE = st
{GLASS data files}
Output = SQLite file ({GLASS SQLite file})
