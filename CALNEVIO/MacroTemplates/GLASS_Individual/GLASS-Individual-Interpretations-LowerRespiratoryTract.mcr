Macro name = GLASS individual interpretations - LOWRESP
Study = Isolate listing
Organisms = ac-, eco, hin, kpn, sau, spn
Isolates: SPEC_CODE = 4
Options, Isolate listing: Test interpretations = True
Options, Overall: Use dynamic breakpoints = True
