Macro name = GLASS individual measurements - BLOOD
Study = Isolate listing
Organisms = ac-, eco, hin, kpn, nme, pae, sal, sau, spn
Isolates: SPEC_CODE = 1
