Macro name = GLASS individual measurements - LOWRESP
Study = Isolate listing
Organisms = ac-, eco, hin, kpn, sau, spn
Isolates: SPEC_CODE = 4
