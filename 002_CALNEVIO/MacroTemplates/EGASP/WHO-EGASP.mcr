Macro name = WHO-EGASP
Study = Isolate listing
Organisms = ALL
