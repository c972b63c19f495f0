Macro name = Location by sex
Study = Isolate listing summary (Rows = WARD, Columns = SEX)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Location by sex.txt)
