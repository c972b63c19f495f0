Macro name = GLASS individual measurements
Study = Isolate listing
Organisms = ALL
