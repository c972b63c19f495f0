Macro name = AMRIS measurements
Study = Isolate listing
Organisms = ALL
//AMRIS origin filter
