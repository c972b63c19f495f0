Macro name = Organism by specimen category - Urine
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = ur
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Urine.txt)
