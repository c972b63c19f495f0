Macro name = Location
Study = Isolate listing summary (Rows = WARD)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Location.txt)
