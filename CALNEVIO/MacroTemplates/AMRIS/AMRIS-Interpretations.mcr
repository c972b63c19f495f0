Macro name = AMRIS interpretations
Study = Isolate listing
Organisms = ALL
//AMRIS origin filter
Options, Isolate listing: Test interpretations = True
Options, Overall: Use dynamic breakpoints = True
