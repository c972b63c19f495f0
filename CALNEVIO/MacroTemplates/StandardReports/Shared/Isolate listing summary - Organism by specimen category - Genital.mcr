Macro name = Organism by specimen category - Genital
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = ge
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Genital.txt)
