Macro name = GLASS individual interpretations - BLOOD
Study = Isolate listing
Organisms = ac-, eco, hin, kpn, nme, pae, sal, sau, spn
Isolates: SPEC_CODE = 1
Options, Isolate listing: Test interpretations = True
Options, Overall: Use dynamic breakpoints = True
