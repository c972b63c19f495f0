Macro name = GLASS individual measurements - CSF
Study = Isolate listing
Organisms = ac-, eco, hin, kpn, nme, pae, sau, spn
Isolates: SPEC_CODE = 3
