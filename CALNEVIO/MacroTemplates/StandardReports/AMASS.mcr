Macro name = AMASS
Study = Isolate listing
Organisms = ALL
