Macro name = GLASS individual interpretations - CSF
Study = Isolate listing
Organisms = ac-, eco, hin, kpn, nme, pae, sau, spn
Isolates: SPEC_CODE = 3
Options, Isolate listing: Test interpretations = True
Options, Overall: Use dynamic breakpoints = True
