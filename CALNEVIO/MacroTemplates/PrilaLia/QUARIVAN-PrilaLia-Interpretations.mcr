Macro name = PrilaLia interpretations
Study = Isolate listing
Organisms = ALL
//PrilaLia_DataYearFilter
//PrilaLia_DataRepresentativenessFilter
//PrilaLia_SurveillanceProgramFilter
Options, Isolate listing: Test interpretations = True
Options, Overall: Use dynamic breakpoints = True
