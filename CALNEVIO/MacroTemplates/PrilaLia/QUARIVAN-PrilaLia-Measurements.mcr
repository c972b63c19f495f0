Macro name = PrilaLia measurements
Study = Isolate listing
Organisms = ALL
//PrilaLia_DataYearFilter
//PrilaLia_DataRepresentativenessFilter
//PrilaLia_SurveillanceProgramFilter
