Macro name = GARRARIX interpretations
Study = Isolate listing
Organisms = ALL
//GARRARIX origin filter
//GARRARIX specimen date filter
Options, Isolate listing: Test interpretations = True
Options, Overall: Use dynamic breakpoints = True
