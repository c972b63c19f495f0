Macro name = INFECT-AMR interpretations
Study = Isolate listing
Organisms = ALL
Options, Isolate listing: Test interpretations = True
Options, Overall: Use dynamic breakpoints = True
