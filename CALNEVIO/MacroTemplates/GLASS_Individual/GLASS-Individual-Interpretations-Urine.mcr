Macro name = GLASS individual interpretations - URINE
Study = Isolate listing
Organisms = eco, kpn
Isolates: SPEC_CODE = 2
Options, Isolate listing: Test interpretations = True
Options, Overall: Use dynamic breakpoints = True
