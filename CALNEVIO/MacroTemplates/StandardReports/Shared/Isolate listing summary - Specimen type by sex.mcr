Macro name = Specimen type by sex
Study = Isolate listing summary (Rows = SPEC_TYPE, Columns = SEX)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Specimen type by sex.txt)
