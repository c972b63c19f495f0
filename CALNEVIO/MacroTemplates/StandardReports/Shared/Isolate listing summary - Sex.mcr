Macro name = Sex
Study = Isolate listing summary (Rows = SEX)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Sex.txt)
