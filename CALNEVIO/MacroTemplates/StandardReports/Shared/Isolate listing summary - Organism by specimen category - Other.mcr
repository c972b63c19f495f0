Macro name = Organism by specimen category - Other
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = eq, iq, qc
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Other.txt)
