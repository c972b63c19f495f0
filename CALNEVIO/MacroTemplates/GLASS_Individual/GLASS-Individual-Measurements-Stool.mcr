Macro name = GLASS individual measurements - STOOL
Study = Isolate listing
Organisms = sal, shi
Isolates: SPEC_CODE = 6
