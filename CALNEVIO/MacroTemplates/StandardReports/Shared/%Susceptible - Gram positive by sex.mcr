Macro name = Gram positive by sex
Study = Susceptibility summary (Rows = SEX, Columns = {StatisticsVariables})
Organisms = GM+
Study antibiotics = ALL
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_%Susceptible - Gram positive by sex.txt)
