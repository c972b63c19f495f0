Macro name = GLASS-Fungi interpretations
Study = Isolate listing
Organisms = cal, can, cgl, cgu, ckr, cpa, ctr, cdu
Options, Isolate listing: Test interpretations = True
Options, Overall: Use dynamic breakpoints = True
