Macro name = Location type
Study = Isolate listing summary (Rows = WARD_TYPE)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Location type.txt)
