Macro name = GLASS individual interpretations
Study = Isolate listing
Organisms = ALL
Options, Isolate listing: Test interpretations = True
