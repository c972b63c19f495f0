Macro name = GLASS individual measurements - URINE
Study = Isolate listing
Organisms = eco, kpn
Isolates: SPEC_CODE = 2
