Macro name = EARS-Vet
Study = Isolate listing
Organisms = ALL
//EARS-Vet DataYearFilter
