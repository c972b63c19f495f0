Macro name = WHO-EGASP
Study = Isolate listing
Organisms = ngo, xgo
