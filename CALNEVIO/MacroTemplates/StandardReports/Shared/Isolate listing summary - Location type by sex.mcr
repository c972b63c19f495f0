Macro name = Location type by sex
Study = Isolate listing summary (Rows = WARD_TYPE, Columns = SEX)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Location type by sex.txt)
