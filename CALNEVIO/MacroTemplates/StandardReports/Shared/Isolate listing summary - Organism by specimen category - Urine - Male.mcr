Macro name = Organism by specimen category - Urine - Male
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = ur
Isolates: SEX = m
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Urine - Male.txt)
