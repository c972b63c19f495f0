Macro name = GLASS individual interpretations - STOOL
Study = Isolate listing
Organisms = sal, shi
Isolates: SPEC_CODE = 6
Options, Isolate listing: Test interpretations = True
Options, Overall: Use dynamic breakpoints = True
