Macro name = Organism by specimen category - Urine - Female
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = ur
Isolates: SEX = f
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Urine - Female.txt)
