Macro name = Organism type
Study = Isolate listing summary (Rows = ORG_TYPE)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Organism type.txt)
