Macro name = GLASS-Fungi measurements
Study = Isolate listing
Organisms = cal, can, cgl, cgu, ckr, cpa, ctr, cdu
